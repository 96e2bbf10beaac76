''' <summary>
''' Wraps one source control, chosen by which constructor runs, and renders its content into a new
''' RichTextBox through the Text property. Text first adds the optional header via AddHeaderText. It
''' then appends the source's content: text built by ListboxText, ExtendedListboxText or
''' TreeviewText, the textbox text, or the rich text joined by a toolkit call. AddHeaderText records
''' the header's length in shared state so that Text can select and center just that span
''' afterwards. The output font follows _rtb, which is set from the source control or passed in
''' explicitly.
''' </summary>
Public Class C_Print_Source

#Region "Public Enums"
    Public Enum SrcType
        None = 0
        ExtendedListbox = 1
        Treeview = 2
        Richtextbox = 3
        Textbox = 4
        Listbox = 5
    End Enum
#End Region '/Public Enums

#Region "Private Variables"
    Private _el As belneza_extended_listbox.C_Extended_Listbox
    Private _lb As ListBox
    ''' <summary>
    ''' Starts as a fresh box that only carries the font for the other sources. The RichTextBox
    ''' constructor replaces it with the caller's box, so for that source it also holds the content.
    ''' </summary>
    Private _rtb As New RichTextBox
    Private _tb As TextBox
    Private _tv As TreeView
#End Region 'Private Variables

#Region "Private Properties"
    Private _centerHeaderText As Boolean = True
    Private _doubleSpaceRootNodes As Boolean = False
    ''' <summary>
    ''' Set by AddHeaderText on each Text call and read right after to center the header span; zero
    ''' means no header was written.
    ''' </summary>
    Private _headerLength As Integer = 0
    Private _headerText As String = ""
    Private _sourceType As SrcType
    Private _treeviewIndent As Integer = 4
#End Region 'Private Properties

#Region "Constructors"
    Public Sub New()
        ' With no source control, a fixed monospace font is used, and Text returns an empty box in
        ' that font.
        _rtb.Font = New Font("Courier New", 8.25F)
        _sourceType = SrcType.None
    End Sub

    Public Sub New(ByVal inListbox As ListBox)
        _lb = inListbox
        _rtb.Font = inListbox.Font
        _sourceType = SrcType.Listbox
    End Sub

    Public Sub New(ByVal inExtListbox As belneza_extended_listbox.C_Extended_Listbox, ByVal inFont As Font)
        _el = inExtListbox
        _rtb.Font = inFont
        _sourceType = SrcType.ExtendedListbox
    End Sub

    Public Sub New(ByVal inTreeview As TreeView)
        _tv = inTreeview
        _rtb.Font = inTreeview.Font
        _sourceType = SrcType.Treeview
    End Sub

    Public Sub New(ByVal inRichtextbox As RichTextBox)
        ' This box is both the source and the font holder, so ControlFont and Richtext_Box return
        ' the caller's own control.
        _rtb = inRichtextbox
        _sourceType = SrcType.Richtextbox
    End Sub

    Public Sub New(ByVal inTextbox As TextBox)
        _tb = inTextbox
        _rtb.Font = inTextbox.Font
        _sourceType = SrcType.Textbox
    End Sub
#End Region '/New

#Region "Public Properties"
    Public Property CenterHeaderText() As Boolean
        Get
            Return _centerHeaderText
        End Get
        Set(ByVal value As Boolean)
            _centerHeaderText = value
        End Set
    End Property

    Public ReadOnly Property ControlFont() As Font
        Get
            Return _rtb.Font
        End Get
    End Property

    Public Property DoubleSpaceRootNodes() As Boolean
        Get
            Return _doubleSpaceRootNodes
        End Get
        Set(ByVal value As Boolean)
            _doubleSpaceRootNodes = value
        End Set
    End Property

    Public Property HeaderText() As String
        Get
            Return _headerText
        End Get
        Set(ByVal value As String)
            ' Both Nothing and an empty string end as "", so AddHeaderText can test Length without
            ' a null check.
            If value = Nothing OrElse value.Length <= 0 Then
                _headerText = ""
            Else
                _headerText = value
            End If

        End Set
    End Property

    Public ReadOnly Property Richtext_Box As RichTextBox
        Get
            Return _rtb
        End Get
    End Property

    Public ReadOnly Property SourceType() As SrcType
        Get
            Return _sourceType
        End Get
    End Property


    Public Property TreeviewIndent() As Integer
        Get
            Return _treeviewIndent
        End Get
        Set(ByVal value As Integer)
            ' Values outside 1 to 12, such as 0 or 20, are not rejected but reset to the default
            ' of 4 spaces per level.
            Select Case value
                Case 1 To 12
                    _treeviewIndent = value
                Case Else
                    _treeviewIndent = 4
            End Select
        End Set
    End Property

    Public ReadOnly Property Text() As RichTextBox
        Get
            ' Each read builds a new box, so every call returns a separate control reflecting the
            ' source and settings at that moment.
            Dim outRTB As New RichTextBox
            outRTB.Font = _rtb.Font
            Select Case _sourceType
                Case SrcType.None
                    ' intentionally left blank
                Case SrcType.Richtextbox
                    outRTB = AddHeaderText(outRTB)
                    With New belneza_toolkit.C_Toolkit
                        outRTB = .AppendRTF(outRTB, _rtb)
                    End With
                Case SrcType.Listbox
                    outRTB = AddHeaderText(outRTB)
                    outRTB.AppendText(ListboxText)
                Case SrcType.ExtendedListbox
                    outRTB = AddHeaderText(outRTB)
                    outRTB.AppendText(ExtendedListboxText)
                Case SrcType.Treeview
                    outRTB = AddHeaderText(outRTB)
                    outRTB.AppendText(TreeviewText.Text)
                Case SrcType.Textbox
                    outRTB = AddHeaderText(outRTB)
                    outRTB.AppendText(_tb.Text)
            End Select
            ' The header is always written first, so selecting from 0 for _headerLength characters
            ' covers exactly the header and its line break, leaving the body's alignment
            ' untouched.
            If _centerHeaderText AndAlso _headerLength > 0 Then
                With outRTB
                    .SelectionStart = 0
                    .SelectionLength = _headerLength
                    .SelectionAlignment = HorizontalAlignment.Center
                    .DeselectAll()
                End With
            End If
            Return outRTB
        End Get
    End Property
#End Region 'Public Properties

#Region "Private Methods"
    ''' <summary>
    ''' Must receive the still-empty output box, because _headerLength is taken as the box's total
    ''' length after appending. It resets first so that a header cleared since the last call leaves
    ''' no stale span to center.
    ''' </summary>
    Private Function AddHeaderText(ByVal rtbText As RichTextBox) As RichTextBox
        _headerLength = 0
        With rtbText
            If _headerText.Length > 0 Then
                .AppendText(_headerText)
                .AppendText(vbCrLf)
                _headerLength = .TextLength
            End If
        End With
        Return rtbText
    End Function

    Private Function ExtendedListboxText() As String
        Dim sbReturnval As New System.Text.StringBuilder("")
        With sbReturnval
            ' VisibleCount sets how many lines are written, reading each by index through
            ' _el.Text.
            For x As Integer = 0 To _el.VisibleCount() - 1
                .Append(_el.Text(x))
                .Append(vbCrLf)
            Next
            ' Removes the break after the last item so the output does not end with an empty line.
            .Remove(Len(.ToString) - vbCrLf.Length, vbCrLf.Length)
        End With
        Return sbReturnval.ToString()
    End Function


    Private Function ListboxText() As String
        Dim sbOutval As New System.Text.StringBuilder("")
        With sbOutval
            For x = 0 To _lb.Items.Count - 1
                .Append(_lb.Items.Item(x))
                .Append(vbCrLf)
            Next
            ' The guard lets an empty listbox return "" rather than removing characters from an
            ' empty builder.
            If .Length >= vbCrLf.Length Then
                .Remove(.Length - vbCrLf.Length, vbCrLf.Length)
            End If
        End With
        Return sbOutval.ToString
    End Function

    ''' <summary>
    ''' Returns a box, although Text only reads its Text string.
    ''' </summary>
    Private Function TreeviewText() As RichTextBox
        Dim rtbOut As New RichTextBox
        rtbOut.Font = _rtb.Font
        rtbOut.Text = ""
        ' An empty tree returns here, before the final trim, which would otherwise get a negative
        ' length.
        If _tv.Nodes.Count <= 0 Then Return rtbOut
        Dim tnCurrent As TreeNode
        tnCurrent = _tv.Nodes(0)
        Dim tnWritten As Boolean = False
        Dim nodeLevel As Integer = 0
        Dim propoagate As String
        Dim first As Boolean = True
        Dim didCatch As Boolean = False
        ' Iterative depth-first walk. tnWritten is True once tnCurrent's line is written.
        ' didCatch is True right after climbing back to a parent, so its children, already
        ' written, are not entered again.
        Do
            If Not tnWritten Then
                If nodeLevel > 0 Then
                    ' Children are indented by level times the indent; with the default 4, a node
                    ' at level 2 gets 8 spaces. Root nodes get none.
                    rtbOut.AppendText(Space(_treeviewIndent * nodeLevel))
                Else
                    If _doubleSpaceRootNodes Then
                        ' Each root after the first is preceded by an empty line, so roots are
                        ' separated but the output does not start blank.
                        If first Then first = False Else rtbOut.AppendText(vbCrLf)
                    End If
                End If
                rtbOut.AppendText(tnCurrent.Text)
                rtbOut.AppendText(vbCrLf)
                tnWritten = True
            End If
            If tnCurrent.GetNodeCount(False) > 0 AndAlso Not didCatch Then
                tnCurrent = tnCurrent.Nodes(0)
                nodeLevel += 1
                tnWritten = False
            Else
                didCatch = False
                Try
                    ' Reading NextNode.Text throws when there is no next sibling, and that
                    ' exception is the end-of-siblings signal that sends control to the parent.
                    propoagate = tnCurrent.NextNode.Text
                    tnCurrent = tnCurrent.NextNode
                    tnWritten = False
                Catch ex As System.Exception
                    ' A root with no next sibling means the whole tree has been written.
                    If nodeLevel <= 0 Then Exit Do
                    tnCurrent = tnCurrent.Parent
                    nodeLevel -= 1
                    ' The parent is already written, and didCatch stops the next pass from
                    ' entering its children again, so the next step tries the parent's next
                    ' sibling.
                    tnWritten = True
                    didCatch = True
                End Try
            End If
        Loop
        ' Every node line ends with a break, and trimming the last one leaves no trailing empty
        ' line.
        rtbOut.Text = rtbOut.Text.Substring(0, rtbOut.TextLength - vbCrLf.Length)
        tnCurrent = Nothing
        Return rtbOut
    End Function
#End Region  '/Private Methods
End Class

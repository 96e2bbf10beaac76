''' <summary>
''' Checks how C_Print_Source turns each kind of control into the rich text box it exposes through
''' Text. List items and text box lines come out one per line, rich text keeps its character
''' formatting, and tree nodes are written depth first with spaces for each level. An optional
''' header goes on the first line, centred unless CenterHeaderText is off. Two helpers build shared
''' inputs: Tree makes a fixed three-level tree with a chosen indent and root spacing, and PlainBold
''' makes a two-word rich text box whose second word is bold, which Print_WindowTests also uses.
''' </summary>
Public Class C_Print_SourceTests

    Private Shared Function Tree(ByVal indent As Integer, ByVal doubleSpace As Boolean) As C_Print_Source
        Dim tv As New TreeView
        ' The chain puts A1 under A and A1a under A1, giving depths 0, 1 and 2, and B is a second
        ' root at depth 0.
        tv.Nodes.Add("A").Nodes.Add("A1").Nodes.Add("A1a")
        tv.Nodes.Add("B")
        Dim source As New C_Print_Source(tv)
        source.TreeviewIndent = indent
        source.DoubleSpaceRootNodes = doubleSpace
        Return source
    End Function

    ''' <summary>
    ''' A rich text box holding "plain bold", its last word in bold.
    ''' </summary>
    Friend Shared Function PlainBold() As RichTextBox
        Dim rtb As New RichTextBox With {.Text = "plain bold"}
        ' Characters 6 to 9 are "bold", the word after the space at index 5.
        rtb.Select(6, 4)
        rtb.SelectionFont = New Font(rtb.Font, FontStyle.Bold)
        Return rtb
    End Function

    <Fact>
    Public Sub ListboxGivesItsItemsOneALine()
        Dim lb As New ListBox
        lb.Items.AddRange(New Object() {"one", "two", "three"})
        Assert.Equal(New String() {"one", "two", "three"}, New C_Print_Source(lb).Text.Lines)
    End Sub

    <Fact>
    Public Sub EmptyListboxGivesEmptyText()
        ' An empty list must give an empty string, not a single blank line.
        Assert.Equal("", New C_Print_Source(New ListBox).Text.Text)
    End Sub

    <Fact>
    Public Sub TextboxGivesItsText()
        Dim tb As New TextBox With {.Multiline = True, .Text = "first" & vbCrLf & "second"}
        Assert.Equal(New String() {"first", "second"}, New C_Print_Source(tb).Text.Lines)
    End Sub

    <Fact>
    Public Sub RichtextboxKeepsFormattingAfterHeader()
        ' The With initializer sets HeaderText before Text is read, so the header is in place when
        ' the text is built.
        Dim result As RichTextBox = New C_Print_Source(PlainBold()) With {.HeaderText = "Head"}.Text
        Assert.Equal(New String() {"Head", "plain bold"}, result.Lines)
        ' Selecting each word separately checks that the formatting came through per run and did
        ' not spread over the whole body.
        result.Select(result.Text.IndexOf("plain"), 5)
        Assert.False(result.SelectionFont.Bold)
        result.Select(result.Text.IndexOf("bold"), 4)
        Assert.True(result.SelectionFont.Bold)
    End Sub

    <Fact>
    Public Sub TreeviewGoesDepthFirstWithIndent()
        Assert.Equal(New String() {"A", "    A1", "        A1a", "B"}, Tree(4, False).Text.Lines)
    End Sub

    <Fact>
    Public Sub TreeviewIndentWithinOneToTwelveIsKept()
        Assert.Equal(New String() {"A", " A1", "  A1a", "B"}, Tree(1, False).Text.Lines)
        ' At 12 each level adds twelve spaces, so depth 2 gets 24.
        Assert.Equal(New String() {"A", Space(12) & "A1", Space(24) & "A1a", "B"}, Tree(12, False).Text.Lines)
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(13)>
    Public Sub TreeviewIndentOutsideOneToTwelveGivesFour(ByVal indent As Integer)
        ' The source starts from a valid indent of 2, so the four spaces expected afterwards can
        ' only come from the fallback for the bad value.
        Dim source As C_Print_Source = Tree(2, False)
        source.TreeviewIndent = indent
        Assert.Equal(New String() {"A", "    A1", "        A1a", "B"}, source.Text.Lines)
    End Sub

    <Fact>
    Public Sub DoubleSpaceRootNodesPutsBlankLineBetweenRoots()
        ' The blank line falls only between root A, with its subtree, and root B; none follows the
        ' last root.
        Assert.Equal(New String() {"A", "    A1", "        A1a", "", "B"}, Tree(4, True).Text.Lines)
    End Sub

    <Fact>
    Public Sub ExtendedListboxGivesItsItemsInCallersFont()
        Dim el As New belneza_extended_listbox.C_Extended_Listbox
        el.Items.AddRange(New Object() {"x", "y"})
        Dim callersFont As New Font("Courier New", 12.0F)
        Dim result As RichTextBox = New C_Print_Source(el, callersFont).Text
        Assert.Equal(New String() {"x", "y"}, result.Lines)
        ' The result takes the font passed to the constructor, not the list's own font.
        Assert.Equal(callersFont, result.Font)
    End Sub

    <Fact>
    Public Sub NoSourceGivesEmptyText()
        Dim source As New C_Print_Source With {.HeaderText = "Head"}
        ' With no control given, the header alone is not printed either.
        Assert.Equal("", source.Text.Text)
    End Sub

    <Fact>
    Public Sub HeaderStandsOnTopCentred()
        Dim lb As New ListBox
        lb.Items.AddRange(New Object() {"one", "two"})
        Dim result As RichTextBox = New C_Print_Source(lb) With {.HeaderText = "Head"}.Text
        Assert.Equal(New String() {"Head", "one", "two"}, result.Lines)
        ' A caret at 0 lies in the header line and a caret inside "two" lies in the body, so the
        ' centring is shown to stop at the header.
        result.Select(0, 0)
        Assert.Equal(HorizontalAlignment.Center, result.SelectionAlignment)
        result.Select(result.Text.IndexOf("two"), 0)
        Assert.Equal(HorizontalAlignment.Left, result.SelectionAlignment)
    End Sub

    <Fact>
    Public Sub HeaderNotCentredWhenCenterHeaderTextIsOff()
        Dim tb As New TextBox With {.Text = "body"}
        Dim result As RichTextBox = New C_Print_Source(tb) With {.HeaderText = "Head", .CenterHeaderText = False}.Text
        Assert.Equal(New String() {"Head", "body"}, result.Lines)
        result.Select(0, 0)
        Assert.Equal(HorizontalAlignment.Left, result.SelectionAlignment)
    End Sub
End Class

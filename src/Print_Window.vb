Public Class Print_Window

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private _checkPrint As Integer
	Private _lastSavePath As String = ""
	Private _loadingForm As Boolean = True
	Private _printSource As New C_Print_Source
	Friend WithEvents _printDocument As System.Drawing.Printing.PrintDocument
	Friend WithEvents _printSetupDialog As System.Windows.Forms.PageSetupDialog
	Friend WithEvents _printPreviewDialog As System.Windows.Forms.PrintPreviewDialog
	Friend WithEvents _printDialog As System.Windows.Forms.PrintDialog
	Friend WithEvents _saveFileDialog As System.Windows.Forms.SaveFileDialog

	' Properties which may be set by the calling program
	Private _allowMargins As Boolean = True
	Private _allowOrientation As Boolean = True
	Private _allowPaper As Boolean = True
	Private _allowPrinter As Boolean = True			' Set to False to disable printer dialog button
	Private _allowPrintToFile As Boolean = True		' Set to False to disable Print-to-File checkbox
	Private _allowSelection As Boolean = True		' Set to False to disable Selection button
	Private _allowSomePages As Boolean = True		' Set to False to disable Pages button
	Private _documentName As String = "Print Window Document"	' Sets the DocumentName value in the _printDocument property
	Private _hideSelection As Boolean = False		' Set to True to Hide the Selection
	Private _landscape As Boolean = False			' Set to True for Landscape Orientation, False for Portrait
	Private _marginBottom As Integer = 100
	Private _marginLeft As Integer = 100
	Private _marginRight As Integer = 100
	Private _marginTop As Integer = 100
	Private _showHelp As Boolean = False			' Set to True to see Help Button in Page/Printer Dialogs
	Private _showNetwork As Boolean = False			' Set to True to see Network Button in Printer Dialog
	Private _showSave As Boolean = True				' Set to True to see Save Button
	Private _titleText As String = "Print Window"	' Set to Window Title String


	''' <summary>
	''' Setup runs once, on the first activation rather than in Load, so the window and its "please
	''' wait" label are already on screen while the text loads. Caller settings are read here, so
	''' they must be set before Go; later changes have no effect.
	''' </summary>
	Private Sub Print_Window_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		' DESC: Display controls

		If _loadingForm Then
			' Paints the form before the slow setup begins, or the label would never be drawn.
			Me.Refresh()
			InitializeWindow()
			_loadingForm = False
		End If
	End Sub

	Private Sub Print_Window_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' ShowSave has to be set before the form loads to take effect.
		btnSave.Visible = _showSave
	End Sub

	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
		' DESC: Save text in display to file

		_saveFileDialog = New SaveFileDialog()

		With _saveFileDialog
			.AddExtension = True
			.CheckFileExists = False
			.CheckPathExists = True
			.Filter = "Richtext (*.rtf)|*.rtf|Text (*.txt)|*.txt"
			.FilterIndex = 0
			.InitialDirectory = _lastSavePath
			.OverwritePrompt = True
			.RestoreDirectory = True
			.ShowHelp = False
			.SupportMultiDottedExtensions = True
			.Title = "Save Print Document"
			.ValidateNames = True

			If .ShowDialog() = DialogResult.OK Then

				' Only a name ending in lowercase ".rtf" is saved as rich text. Any other name,
				' including ".RTF", is saved as plain text.
				If .FileName.EndsWith(".rtf") Then
					rtbText.SaveFile(.FileName, RichTextBoxStreamType.RichText)
				Else
					rtbText.SaveFile(.FileName, RichTextBoxStreamType.PlainText)
				End If

				_lastSavePath = System.IO.Path.GetDirectoryName(.FileName)
			End If
		End With

		rtbText.Focus()
	End Sub

	Private Sub btnPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPageSetup.Click
		' DESC: Allow user to set Page Setup information

		With _printSetupDialog
			If .ShowDialog() = DialogResult.OK Then
				' Copies the confirmed choices back to the document so that later previews and
				' prints use them. Cancelling leaves the document unchanged.
				_printDocument.DefaultPageSettings = .PageSettings
				_printDocument.PrinterSettings = .PrinterSettings
			End If
		End With

		rtbText.Focus()
	End Sub

	Private Sub Preview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Preview.Click
		' DESC: Preview Print Job

		_printDocument.DocumentName = _documentName

		With _printPreviewDialog
			.WindowState = FormWindowState.Maximized
			.ShowDialog()
		End With

		rtbText.Focus()
	End Sub

	Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
		If _printDialog.ShowDialog() = DialogResult.OK Then
			_printDocument.DocumentName = _documentName
			' Mono's preview leaves its own controller on the document; print through the standard one.
			_printDocument.PrintController = New System.Drawing.Printing.StandardPrintController
			_printDocument.Print()
		End If

		rtbText.Focus()
	End Sub

	Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
		Me.Close()
	End Sub

	Private Sub rtbText_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtbText.KeyDown
		' DESC: Disable user input in this field

		e.Handled = True
	End Sub

	Private Sub rtbText_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbText.KeyPress
		' DESC: Disable user input in this field

		e.Handled = True
	End Sub

	''' <summary>
	''' Each print or preview pass starts at the first character. Without this reset, a print after
	''' a preview would start at the end of the text.
	''' </summary>
	Private Sub _printDocument_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles _printDocument.BeginPrint
		' DESC: Set print start position (to beginning)
		_checkPrint = 0
	End Sub

	Private Sub _printDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles _printDocument.PrintPage
		' DESC: Send text to printer

		' Print next page and set next print position
		_checkPrint = rtbText.Print(_checkPrint, rtbText.TextLength, e)

		' More pages are requested until every character has been printed.
		If _checkPrint < rtbText.TextLength Then
			e.HasMorePages = True
		Else
			e.HasMorePages = False
		End If
	End Sub

	Public Sub Go(ByVal prtSource As C_Print_Source)
		' DESC: Populate the PrintSource class

		_printSource = prtSource
		' Modal, so this call does not return until the window is closed. The source is assigned
		' first because the first activation reads it.
		Me.ShowDialog()
	End Sub

	Public Property DocumentName() As String
		Get
			Return _documentName
		End Get
		Set(ByVal Value As String)
			' A null or empty value is stored as an empty string.
			If Value = Nothing OrElse Value.Length <= 0 Then
				_documentName = ""
			Else
				_documentName = Value
			End If
		End Set
	End Property

	Public Property HideSelection() As Boolean
		Get
			Return _hideSelection
		End Get
		Set(ByVal Value As Boolean)
			_hideSelection = Value
		End Set
	End Property

	Public Property ShowSave() As Boolean
		Get
			Return _showSave
		End Get
		Set(ByVal Value As Boolean)
			_showSave = Value
		End Set
	End Property

	Public Property TitleText() As String
		Get
			Return _titleText
		End Get
		Set(ByVal Value As String)
			' DESC: Set print window title

			If Value = Nothing OrElse Value.Length <= 0 Then
				_titleText = ""
			Else
				_titleText = Value
			End If
		End Set
	End Property

	Public Property AllowMargins() As Boolean
		Get
			Return _allowMargins
		End Get
		Set(ByVal Value As Boolean)
			_allowMargins = Value
		End Set
	End Property

	Public Property AllowOrientation() As Boolean
		Get
			Return _allowOrientation
		End Get
		Set(ByVal Value As Boolean)
			_allowOrientation = Value
		End Set
	End Property

	Public Property AllowPaper() As Boolean
		Get
			Return _allowPaper
		End Get
		Set(ByVal Value As Boolean)
			_allowPaper = Value
		End Set
	End Property

	Public Property AllowPrinter() As Boolean
		Get
			Return _allowPrinter
		End Get
		Set(ByVal Value As Boolean)
			_allowPrinter = Value
		End Set
	End Property

	Public Property Landscape() As Boolean
		Get
			Return _landscape
		End Get
		Set(ByVal Value As Boolean)
			' DESC: Expects boolean value
			'			True = Landscape
			'			False = Portrait 

			_landscape = Value
		End Set
	End Property

	Public Property BottomMargin() As Single
		Get
			' Converts back to inches, so 75 returns 0.75.
			Return _marginBottom / 100
		End Get
		Set(ByVal Value As Single)
			' DESC "Bottom margin of page in inches. For example, 0.25, 0.5, or 0.75"

			If Value < 0.0! Then
				Value = 0.0!
			ElseIf Value > 22.0! Then
				Value = 22.0!
			End If

			' Stored in hundredths of an inch after clamping to 0-22 inches. For example, 0.75
			' becomes 75, and 30 is stored as 2200.
			_marginBottom = Value * 100
		End Set
	End Property

	Public Property LeftMargin() As Single
		Get
			Return _marginLeft / 100
		End Get
		Set(ByVal Value As Single)
			' DESC "Left margin of page in inches. For example, 0.25, 0.5, or 0.75"

			If Value < 0.0! Then
				Value = 0.0!
			ElseIf Value > 22.0! Then
				Value = 22.0!
			End If

			_marginLeft = Value * 100
		End Set
	End Property

	Public Property RightMargin() As Single
		Get
			Return _marginRight / 100
		End Get
		Set(ByVal Value As Single)
			' DESC "Right margin of page in inches. For example, 0.25, 0.5, or 0.75"

			If Value < 0.0! Then
				Value = 0.0!
			ElseIf Value > 22.0! Then
				Value = 22.0!
			End If

			_marginRight = Value * 100
		End Set
	End Property

	Public Property TopMargin() As Single
		Get
			Return _marginTop / 100
		End Get
		Set(ByVal Value As Single)
			' DESC "Top margin of page in inches. For example, 0.25, 0.5, or 0.75"

			If Value < 0.0! Then
				Value = 0.0!
			ElseIf Value > 22.0! Then
				Value = 22.0!
			End If

			_marginTop = Value * 100
		End Set
	End Property

	Public Property AllowPrintToFile() As Boolean
		Get
			Return _allowPrintToFile
		End Get
		Set(ByVal Value As Boolean)
			_allowPrintToFile = Value
		End Set
	End Property

	Public Property AllowSelection() As Boolean
		Get
			Return _allowSelection
		End Get
		Set(ByVal Value As Boolean)
			_allowSelection = Value
		End Set
	End Property

	Public Property AllowSomePages() As Boolean
		Get
			Return _allowSomePages
		End Get
		Set(ByVal Value As Boolean)
			_allowSomePages = Value
		End Set
	End Property

	Public Property ShowHelp() As Boolean
		Get
			Return _showHelp
		End Get
		Set(ByVal Value As Boolean)
			_showHelp = Value
		End Set
	End Property

	Public Property ShowNetwork() As Boolean
		Get
			Return _showNetwork
		End Get
		Set(ByVal Value As Boolean)
			_showNetwork = Value
		End Set
	End Property

	''' <summary>
	''' Builds fresh print objects from the caller's settings. Assigning the WithEvents fields
	''' attaches the BeginPrint and PrintPage handlers to the new document.
	''' </summary>
	Private Sub InitializeWindow()
		' DESC: Setup and configure window and data settings

		_printDocument = New System.Drawing.Printing.PrintDocument
		_printSetupDialog = New System.Windows.Forms.PageSetupDialog
		_printDialog = New System.Windows.Forms.PrintDialog
		_printPreviewDialog = New System.Windows.Forms.PrintPreviewDialog

		With _printSetupDialog
			.AllowMargins = _allowMargins
			.AllowOrientation = _allowOrientation
			.AllowPaper = _allowPaper
			.AllowPrinter = _allowPrinter
			.ShowHelp = _showHelp
			.ShowNetwork = _showNetwork
			.Document = _printDocument
		End With

		' This is the same object as _printDocument, so these margins become the document
		' defaults. Margins are in hundredths of an inch.
		With _printSetupDialog.Document.DefaultPageSettings
			.Margins.Top = _marginTop
			.Margins.Left = _marginLeft
			.Margins.Right = _marginRight
			.Margins.Bottom = _marginBottom
			.Landscape = _landscape
		End With

		_printPreviewDialog.Document = _printDocument

		With _printDialog
			.AllowPrintToFile = _allowPrintToFile
			.AllowSelection = _allowSelection
			.AllowSomePages = _allowSomePages
			.ShowHelp = _showHelp
			.ShowNetwork = _showNetwork
			.Document = _printDocument
		End With

		Me.Text = _titleText

		With rtbText
			.HideSelection = _hideSelection
			.DetectUrls = False

			' None and any unknown type show an empty box. Richtextbox keeps the box's own font and
			' turns link detection on. The other types apply the source font before loading the
			' RTF.
			Select Case _printSource.SourceType
				Case C_Print_Source.SrcType.None
					.Text = ""
				Case C_Print_Source.SrcType.Richtextbox
					.DetectUrls = True
					.Rtf = _printSource.Text.Rtf
				Case C_Print_Source.SrcType.ExtendedListbox
					.Font = _printSource.ControlFont
					.Rtf = _printSource.Text.Rtf
				Case C_Print_Source.SrcType.Treeview
					.Font = _printSource.ControlFont
					.Rtf = _printSource.Text.Rtf
				Case C_Print_Source.SrcType.Textbox
					.Font = _printSource.ControlFont
					.Rtf = _printSource.Text.Rtf
				Case C_Print_Source.SrcType.Listbox
					.Font = _printSource.ControlFont
					.Rtf = _printSource.Text.Rtf
				Case Else
					' source = Nothing

					.Text = ""
			End Select
		End With

		' Hidden only after the text has been loaded.
		lblPleaseWait.Visible = False
	End Sub
End Class

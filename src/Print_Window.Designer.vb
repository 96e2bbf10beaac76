<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Print_Window
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents Preview As System.Windows.Forms.Button
    Friend WithEvents btnPageSetup As System.Windows.Forms.Button
    Friend WithEvents prtPreviewControl As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents rtbText As ExtendedRichTextBox.RichTextBoxPrintCtrl
    Friend WithEvents lblPleaseWait As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.Preview = New System.Windows.Forms.Button()
        Me.btnPageSetup = New System.Windows.Forms.Button()
        Me.prtPreviewControl = New System.Windows.Forms.PrintPreviewControl()
        Me.rtbText = New ExtendedRichTextBox.RichTextBoxPrintCtrl()
        Me.lblPleaseWait = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrint.Location = New System.Drawing.Point(475, 350)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 24)
        Me.btnPrint.TabIndex = 4
        Me.btnPrint.Text = "Print"
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDone.Location = New System.Drawing.Point(557, 350)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 24)
        Me.btnDone.TabIndex = 5
        Me.btnDone.Text = "Done"
        '
        'Preview
        '
        Me.Preview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Preview.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Preview.Location = New System.Drawing.Point(393, 350)
        Me.Preview.Name = "Preview"
        Me.Preview.Size = New System.Drawing.Size(75, 24)
        Me.Preview.TabIndex = 3
        Me.Preview.Text = "Preview"
        '
        'btnPageSetup
        '
        Me.btnPageSetup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPageSetup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPageSetup.Location = New System.Drawing.Point(311, 350)
        Me.btnPageSetup.Name = "btnPageSetup"
        Me.btnPageSetup.Size = New System.Drawing.Size(75, 24)
        Me.btnPageSetup.TabIndex = 2
        Me.btnPageSetup.Text = "Page Setup"
        '
        'prtPreviewControl
        '
        Me.prtPreviewControl.AutoZoom = False
        Me.prtPreviewControl.Location = New System.Drawing.Point(18, 444)
        Me.prtPreviewControl.Name = "prtPreviewControl"
        Me.prtPreviewControl.Size = New System.Drawing.Size(100, 100)
        Me.prtPreviewControl.TabIndex = 5
        Me.prtPreviewControl.TabStop = False
        Me.prtPreviewControl.Visible = False
        Me.prtPreviewControl.Zoom = 1
        '
        'rtbText
        '
        Me.rtbText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbText.Location = New System.Drawing.Point(12, 12)
        Me.rtbText.Name = "rtbText"
        Me.rtbText.Size = New System.Drawing.Size(620, 327)
        Me.rtbText.TabIndex = 0
        Me.rtbText.Text = ""
        '
        'lblPleaseWait
        '
        Me.lblPleaseWait.AutoSize = True
        Me.lblPleaseWait.ForeColor = System.Drawing.Color.Red
        Me.lblPleaseWait.Location = New System.Drawing.Point(108, 356)
        Me.lblPleaseWait.Name = "lblPleaseWait"
        Me.lblPleaseWait.Size = New System.Drawing.Size(187, 13)
        Me.lblPleaseWait.TabIndex = 6
        Me.lblPleaseWait.Text = "Please wait ... populating print window"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(12, 350)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 24)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save"
        '
        'Print_Window
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnDone
        Me.ClientSize = New System.Drawing.Size(644, 386)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblPleaseWait)
        Me.Controls.Add(Me.rtbText)
        Me.Controls.Add(Me.prtPreviewControl)
        Me.Controls.Add(Me.btnPageSetup)
        Me.Controls.Add(Me.Preview)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnDone)
        Me.MinimumSize = New System.Drawing.Size(652, 420)
        Me.Name = "Print_Window"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Window"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Print_WindowTests

    ''' <summary>
    ''' Calls Go as a caller does; on the window's first activation, once its text is loaded, runs
    ''' act, then closes the window, or, when closesItself, leaves it five seconds to close. A
    ''' failure inside act is thrown again once Go returns.
    ''' </summary>
    Private Shared Sub GoAndRun(ByVal pw As Print_Window, ByVal source As C_Print_Source, ByVal act As Action, Optional ByVal closesItself As Boolean = False)
        Dim started As Boolean = False
        Dim failure As Exception = Nothing
        Dim lastResort As New Timer With {.Interval = 5000}
        AddHandler lastResort.Tick, Sub()
                                        lastResort.Stop()
                                        failure = New Exception("The window did not close.")
                                        pw.Close()
                                    End Sub
        AddHandler pw.Activated, Sub()
                                     If started Then Return
                                     started = True
                                     Try
                                         act()
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                     If closesItself Then lastResort.Start() Else pw.Close()
                                 End Sub
        pw.Go(source)
        lastResort.Stop()
        If failure IsNot Nothing Then Throw failure
    End Sub

    ''' <summary>
    ''' Answers the next dialog that opens over the window.
    ''' </summary>
    Private Shared Sub WhenDialogOpens(ByVal pw As Print_Window, ByVal answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f IsNot pw AndAlso f.Visible Then
                                           timer.Stop()
                                           answer(f)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Presses keys on the desktop as a user does, through xdotool.
    ''' </summary>
    Private Shared Sub PressKeys(ByVal xdotoolArguments As String)
        Process.Start("xdotool", xdotoolArguments).WaitForExit()
        Wait(500)
    End Sub

    Private Shared Sub Wait(ByVal milliseconds As Integer)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Function Lines(ByVal count As Integer) As C_Print_Source
        Dim lb As New ListBox
        For x As Integer = 1 To count
            lb.Items.Add("line " & x)
        Next
        Return New C_Print_Source(lb)
    End Function

    <Fact>
    Public Sub GoShowsSourceUnderTitleInItsFont()
        Dim lb As New ListBox With {.Font = New Font("Courier New", 12.0F)}
        lb.Items.AddRange(New Object() {"one", "two"})
        Dim pw As New Print_Window With {.TitleText = "My Title", .ShowSave = False}
        GoAndRun(pw, New C_Print_Source(lb),
                 Sub()
                     Assert.Equal("My Title", pw.Text)
                     Assert.Equal("one" & vbLf & "two", pw.rtbText.Text.TrimEnd())
                     Assert.Equal(lb.Font, pw.rtbText.Font)
                     Assert.False(pw.rtbText.DetectUrls)
                     Assert.False(pw.lblPleaseWait.Visible)
                     Assert.False(pw.btnSave.Visible)
                 End Sub)
    End Sub

    <Fact>
    Public Sub RichtextSourceKeepsItsFontsAndDetectsUrls()
        Dim rtb As New RichTextBox With {.Text = "plain bold"}
        rtb.Select(6, 4)
        rtb.SelectionFont = New Font(rtb.Font, FontStyle.Bold)
        Dim pw As New Print_Window
        GoAndRun(pw, New C_Print_Source(rtb),
                 Sub()
                     Assert.True(pw.rtbText.DetectUrls)
                     pw.rtbText.Select(0, 5)
                     Assert.False(pw.rtbText.SelectionFont.Bold)
                     pw.rtbText.Select(6, 4)
                     Assert.True(pw.rtbText.SelectionFont.Bold)
                     Assert.True(pw.btnSave.Visible)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NoSourceShowsEmptyBox()
        Dim pw As New Print_Window
        GoAndRun(pw, New C_Print_Source, Sub() Assert.Equal("", pw.rtbText.Text))
    End Sub

    <Fact>
    Public Sub TypingChangesNothing()
        Dim pw As New Print_Window
        GoAndRun(pw, Lines(2),
                 Sub()
                     Dim before As String = pw.rtbText.Text
                     pw.rtbText.Focus()
                     PressKeys("type xyz")
                     PressKeys("key BackSpace Delete Return")
                     Assert.Equal(before, pw.rtbText.Text)
                 End Sub)
    End Sub

    <Theory>
    <InlineData(".rtf", True)>
    <InlineData(".txt", False)>
    <InlineData(".RTF", False)>
    Public Sub SaveWritesRichTextOnlyForRtfName(ByVal extension As String, ByVal rich As Boolean)
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
        Dim pw As New Print_Window
        GoAndRun(pw, Lines(2),
                 Sub()
                     WhenDialogOpens(pw, Sub(f)
                                             f.ActiveControl.Text = path
                                             f.AcceptButton.PerformClick()
                                         End Sub)
                     pw.btnSave.PerformClick()
                 End Sub)
        Dim saved As String = IO.File.ReadAllText(path)
        IO.File.Delete(path)
        Assert.Equal(rich, saved.StartsWith("{\rtf"))
        If Not rich Then Assert.Equal("line 1" & vbLf & "line 2", saved.TrimEnd())
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub PageSetupOkCopiesSettingsCancelLeavesThem(ByVal ok As Boolean)
        Dim chosenPage As New Drawing.Printing.PageSettings With {.Landscape = True}
        Dim chosenPrinter As New Drawing.Printing.PrinterSettings
        Dim pw As New Print_Window
        GoAndRun(pw, Lines(2),
                 Sub()
                     pw._printSetupDialog.PageSettings = chosenPage
                     pw._printSetupDialog.PrinterSettings = chosenPrinter
                     WhenDialogOpens(pw, Sub(f) f.DialogResult = If(ok, DialogResult.OK, DialogResult.Cancel))
                     pw.btnPageSetup.PerformClick()
                     Assert.Equal(ok, pw._printDocument.DefaultPageSettings Is chosenPage)
                     Assert.Equal(ok, pw._printDocument.PrinterSettings Is chosenPrinter)
                 End Sub)
    End Sub

    <Fact>
    Public Sub PreviewShowsEveryPageFromTheStartEachTime()
        Dim pw As New Print_Window With {.DocumentName = "Doc"}
        Dim pages As New List(Of Integer)
        GoAndRun(pw, Lines(200),
                 Sub()
                     Dim count As Integer = 0
                     AddHandler pw._printDocument.PrintPage, Sub() count += 1
                     For x As Integer = 1 To 2
                         count = 0
                         WhenDialogOpens(pw, Sub(f) f.Close())
                         pw.Preview.PerformClick()
                         pages.Add(count)
                     Next
                     Assert.Equal("Doc", pw._printDocument.DocumentName)
                 End Sub)
        Assert.True(pages(0) > 1)
        Assert.Equal(pages(0), pages(1))
    End Sub

    <Fact>
    Public Sub PrintAfterPreviewMakesOnePdfWithAllTheText()
        Dim pdfFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim started As Date = Now.AddSeconds(-1)
        Dim pw As New Print_Window
        GoAndRun(pw, Lines(200),
                 Sub()
                     WhenDialogOpens(pw, Sub(f) f.Close())
                     pw.Preview.PerformClick()
                     WhenDialogOpens(pw, Sub(f) f.DialogResult = DialogResult.OK)
                     pw.btnPrint.PerformClick()
                 End Sub)
        Dim pdf As IO.FileInfo = Nothing
        For x As Integer = 1 To 120
            If IO.Directory.Exists(pdfFolder) Then
                pdf = New IO.DirectoryInfo(pdfFolder).GetFiles("*.pdf").Where(Function(p) p.LastWriteTime >= started).FirstOrDefault()
            End If
            If pdf IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(pdf)
        Threading.Thread.Sleep(1000)
        Dim pdftotext As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & pdf.FullName & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim printed As String() = pdftotext.StandardOutput.ReadToEnd().Split(New Char() {ChrW(10), ChrW(12)}, StringSplitOptions.RemoveEmptyEntries)
        pdftotext.WaitForExit()
        pdf.Delete()
        Assert.Equal(Enumerable.Range(1, 200).Select(Function(x) "line " & x), printed.Select(Function(l) l.Trim()))
    End Sub

    <Fact>
    Public Sub CallersPageSettingsBecomeDocumentDefaults()
        Dim pw As New Print_Window With {.LeftMargin = 0.5F, .RightMargin = 0.75F, .TopMargin = 1.0F, .BottomMargin = 1.25F, .Landscape = True}
        GoAndRun(pw, Lines(2),
                 Sub()
                     With pw._printDocument.DefaultPageSettings
                         Assert.Equal(New Drawing.Printing.Margins(50, 75, 100, 125), .Margins)
                         Assert.True(.Landscape)
                     End With
                 End Sub)
    End Sub

    <Theory>
    <InlineData(-1.0F, 0)>
    <InlineData(30.0F, 2200)>
    Public Sub MarginsAreKeptWithinZeroAndTwentyTwoInches(ByVal inches As Single, ByVal hundredths As Integer)
        Dim pw As New Print_Window With {.LeftMargin = inches, .RightMargin = inches, .TopMargin = inches, .BottomMargin = inches}
        GoAndRun(pw, Lines(2),
                 Sub() Assert.Equal(New Drawing.Printing.Margins(hundredths, hundredths, hundredths, hundredths), pw._printDocument.DefaultPageSettings.Margins))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub DoneOrEscClosesTheWindow(ByVal esc As Boolean)
        Dim pw As New Print_Window
        GoAndRun(pw, Lines(2),
                 Sub()
                     If esc Then Process.Start("xdotool", "key Escape").WaitForExit() Else pw.btnDone.PerformClick()
                 End Sub, closesItself:=True)
    End Sub
End Class

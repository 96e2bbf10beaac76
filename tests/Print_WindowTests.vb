<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives a real Print_Window on the desktop: each test shows it through Go and acts from inside
''' its Activated event. Tests run one at a time because they share the desktop, the keyboard and
''' Application.OpenForms.
''' </summary>
Public Class Print_WindowTests

    ''' <summary>
    ''' Calls Go as a caller does; on the window's first activation, once its text is loaded, runs
    ''' act, then closes the window, or, when closesItself, gives it five seconds to close. A
    ''' failure inside act is thrown again once Go returns.
    ''' </summary>
    Private Shared Sub GoAndRun(ByVal pw As Print_Window, ByVal source As C_Print_Source, ByVal act As Action, Optional ByVal closesItself As Boolean = False)
        ' Activated fires again whenever the window regains focus, for instance after a dialog
        ' closes, so this flag keeps act to a single run.
        Dim started As Boolean = False
        ' Exceptions thrown inside the event handler are kept here and thrown again after Go
        ' returns, so they fail the test.
        Dim failure As Exception = Nothing
        ' A Windows Forms timer ticks on the UI thread, so it can close the window from inside the
        ' loop that Go runs.
        Dim lastResort As New Timer With {.Interval = 5000}
        AddHandler lastResort.Tick, Sub()
                                        lastResort.Stop()
                                        ' This failure replaces any earlier one and fails the test
                                        ' even when act passed.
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
        ' Stopping the timer keeps a late tick from firing after Go has returned.
        lastResort.Stop()
        If failure IsNot Nothing Then Throw failure
    End Sub

    ''' <summary>
    ''' Answers the next dialog that opens over the window.
    ''' </summary>
    Private Shared Sub WhenDialogOpens(ByVal pw As Print_Window, ByVal answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' The click that follows opens the dialog modally and blocks
                                   ' until it closes, so the timer polls every 100 ms from within
                                   ' that modal loop and takes the first visible form other than
                                   ' the window.
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot pw AndAlso f.Visible)
                                   If dialog Is Nothing Then Return
                                   ' The timer stops before answering, so each call answers
                                   ' exactly one dialog.
                                   timer.Stop()
                                   answer(dialog)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Presses keys on the desktop as a user does, through xdotool, and lets the window take them.
    ''' </summary>
    Private Shared Sub PressKeys(ByVal xdotoolArguments As String)
        ' Waiting for xdotool to exit makes sure the keys are queued before the window is pumped.
        Process.Start("xdotool", xdotoolArguments).WaitForExit()
        ' Pumping messages for half a second lets the window handle the keystrokes before the
        ' caller asserts.
        Dim until As Date = Now.AddMilliseconds(500)
        Do While Now < until
            Application.DoEvents()
        Loop
    End Sub

    Private Shared Function Lines(ByVal count As Integer) As C_Print_Source
        Dim lb As New ListBox
        lb.Items.AddRange(Enumerable.Range(1, count).Select(Function(x) "line " & x).ToArray())
        Return New C_Print_Source(lb)
    End Function

    <Fact>
    Public Sub GoShowsSourceUnderTitleInItsFontAndIgnoresTyping()
        Dim lb As New ListBox With {.Font = New Font("Courier New", 12.0F)}
        lb.Items.AddRange(New Object() {"one", "two"})
        Dim pw As New Print_Window With {.TitleText = "My Title", .ShowSave = False}
        GoAndRun(pw, New C_Print_Source(lb),
                 Sub()
                     Assert.Equal("My Title", pw.Text)
                     ' The window's box must take the list's font, here Courier New at 12 points.
                     Assert.Equal(lb.Font, pw.rtbText.Font)
                     Assert.False(pw.rtbText.DetectUrls)
                     Assert.False(pw.lblPleaseWait.Visible)
                     Assert.False(pw.btnSave.Visible)
                     pw.rtbText.Focus()
                     PressKeys("type xyz")
                     PressKeys("key BackSpace Delete Return")
                     ' Typing and editing keys must leave the text as it was; TrimEnd drops any
                     ' trailing newline the box adds.
                     Assert.Equal("one" & vbLf & "two", pw.rtbText.Text.TrimEnd())
                 End Sub)
    End Sub

    <Fact>
    Public Sub RichtextSourceKeepsItsFontsAndDetectsUrls()
        Dim pw As New Print_Window
        GoAndRun(pw, New C_Print_Source(C_Print_SourceTests.PlainBold()),
                 Sub()
                     ' A rich text source turns on URL detection, while the list source in the
                     ' test above leaves it off.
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

    <Theory>
    <InlineData(".rtf", True)>
    <InlineData(".RTF", False)>
    Public Sub SaveWritesRichTextOnlyForRtfName(ByVal extension As String, ByVal rich As Boolean)
        ' A GUID name in the temp folder keeps runs from colliding; only the extension's case
        ' differs between the two cases.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
        Dim pw As New Print_Window
        GoAndRun(pw, Lines(2),
                 Sub()
                     WhenDialogOpens(pw, Sub(f)
                                             ' The dialog's active control is taken to be its file
                                             ' name box.
                                             f.ActiveControl.Text = path
                                             f.AcceptButton.PerformClick()
                                         End Sub)
                     pw.btnSave.PerformClick()
                 End Sub)
        Dim saved As String = IO.File.ReadAllText(path)
        IO.File.Delete(path)
        ' "{\rtf" opens every RTF stream, so its presence separates rich from plain output.
        Assert.Equal(rich, saved.StartsWith("{\rtf"))
        If Not rich Then Assert.Equal("line 1" & vbLf & "line 2", saved.TrimEnd())
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub PageSetupOkCopiesSettingsCancelLeavesThem(ByVal ok As Boolean)
        ' Landscape is set so these settings differ from a fresh document's defaults.
        Dim chosenPage As New Drawing.Printing.PageSettings With {.Landscape = True}
        Dim chosenPrinter As New Drawing.Printing.PrinterSettings
        Dim pw As New Print_Window
        GoAndRun(pw, Lines(2),
                 Sub()
                     ' The settings go on the dialog before the click, because the click blocks
                     ' until WhenDialogOpens answers.
                     pw._printSetupDialog.PageSettings = chosenPage
                     pw._printSetupDialog.PrinterSettings = chosenPrinter
                     WhenDialogOpens(pw, Sub(f) f.DialogResult = If(ok, DialogResult.OK, DialogResult.Cancel))
                     pw.btnPageSetup.PerformClick()
                     ' Is compares references: with OK the document must hold these very objects,
                     ' and with Cancel it keeps its own.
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
                     ' Each pass appends a zero counter first, and this handler adds to the newest
                     ' one for every page drawn.
                     AddHandler pw._printDocument.PrintPage, Sub() pages(pages.Count - 1) += 1
                     For x As Integer = 1 To 2
                         pages.Add(0)
                         WhenDialogOpens(pw, Sub(f) f.Close())
                         pw.Preview.PerformClick()
                     Next
                     Assert.Equal("Doc", pw._printDocument.DocumentName)
                 End Sub)
        ' More than one page, and the same count on the second pass, show that each preview starts
        ' again from the first character.
        Assert.True(pages(0) > 1)
        Assert.Equal(pages(0), pages(1))
    End Sub

    <Fact>
    Public Sub PrintAfterPreviewMakesOnePdfWithAllTheText()
        ' cups-pdf writes its jobs into a PDF folder under the user's profile.
        Dim pdfFolder As New IO.DirectoryInfo(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"))
        ' Starting one second early lets a file written within the same second still count.
        Dim started As Date = Now.AddSeconds(-1)
        Dim pw As New Print_Window
        GoAndRun(pw, Lines(200),
                 Sub()
                     WhenDialogOpens(pw, Sub(f) f.Close())
                     pw.Preview.PerformClick()
                     WhenDialogOpens(pw, Sub(f) f.DialogResult = DialogResult.OK)
                     pw.btnPrint.PerformClick()
                 End Sub)
        ' cups-pdf writes the job a moment later.
        Dim pdf As IO.FileInfo = Nothing
        ' Polls for up to a minute, once a second.
        For x As Integer = 1 To 60
            Threading.Thread.Sleep(1000)
            pdfFolder.Refresh()
            If pdfFolder.Exists Then pdf = pdfFolder.GetFiles("*.pdf").FirstOrDefault(Function(p) p.LastWriteTime >= started)
            If pdf IsNot Nothing Then Exit For
        Next
        Assert.NotNull(pdf)
        ' A further second lets cups-pdf finish writing before the file is read.
        Threading.Thread.Sleep(1000)
        Dim pdftotext As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & pdf.FullName & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Splitting on line feeds and form feeds, and dropping empty entries, leaves one entry per
        ' printed line across page breaks.
        Dim printed As String() = pdftotext.StandardOutput.ReadToEnd().Split(New Char() {ChrW(10), ChrW(12)}, StringSplitOptions.RemoveEmptyEntries)
        pdf.Delete()
        ' All 200 lines in order prove that printing after a preview loses and repeats nothing
        ' across pages.
        Assert.Equal(Enumerable.Range(1, 200).Select(Function(x) "line " & x), printed.Select(Function(l) l.Trim()))
    End Sub

    <Theory>
    <InlineData(0.25F, 25, 50, 75, 100)>
    <InlineData(-1.0F, 0, 0, 0, 0)>
    <InlineData(30.0F, 2200, 2200, 2200, 2200)>
    Public Sub CallersPageSettingsWithinZeroAndTwentyTwoInchesBecomeDocumentDefaults(ByVal inches As Single, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer)
        ' Margins in inches become hundredths of an inch, clamped to 0 to 22 inches: 0.25 gives
        ' 25, 50, 75 and 100, -1 gives 0 and 30 gives 2200.
        Dim pw As New Print_Window With {.LeftMargin = inches, .RightMargin = 2 * inches, .TopMargin = 3 * inches, .BottomMargin = 4 * inches, .Landscape = True}
        GoAndRun(pw, Lines(2),
                 Sub()
                     With pw._printDocument.DefaultPageSettings
                         Assert.Equal(New Drawing.Printing.Margins(left, right, top, bottom), .Margins)
                         Assert.True(.Landscape)
                     End With
                 End Sub)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub DoneOrEscClosesTheWindow(ByVal esc As Boolean)
        Dim pw As New Print_Window
        GoAndRun(pw, Lines(2),
                 Sub()
                     ' Escape is sent through xdotool without pumping; the window must close
                     ' itself within the five seconds GoAndRun allows, or the test fails.
                     If esc Then Process.Start("xdotool", "key Escape").WaitForExit() Else pw.btnDone.PerformClick()
                 End Sub, closesItself:=True)
    End Sub
End Class

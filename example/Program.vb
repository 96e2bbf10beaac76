''' <summary>
''' A caller of the print window: fills a control of the kind given from FILE, builds its
''' C_Print_Source and opens the window on it.
''' Usage: example.exe listbox|textbox|richtextbox|treeview|extlistbox|none FILE [HEADER]
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim source As C_Print_Source
        Select Case If(args.Length > 0, args(0), "")
            Case "listbox"
                Dim lb As New ListBox
                lb.Items.AddRange(IO.File.ReadAllLines(args(1)))
                source = New C_Print_Source(lb)
            Case "extlistbox"
                Dim el As New belneza_extended_listbox.C_Extended_Listbox
                el.Items.AddRange(IO.File.ReadAllLines(args(1)))
                source = New C_Print_Source(el, el.Font)
            Case "textbox"
                source = New C_Print_Source(New TextBox With {.Multiline = True, .Text = IO.File.ReadAllText(args(1))})
            Case "richtextbox"
                Dim rtb As New RichTextBox
                rtb.LoadFile(args(1), RichTextBoxStreamType.RichText)
                source = New C_Print_Source(rtb)
            Case "treeview"
                ' Each line is a node; its leading tabs give its depth under the lines above.
                Dim tv As New TreeView
                Dim levels As New List(Of TreeNodeCollection) From {tv.Nodes}
                For Each line As String In IO.File.ReadAllLines(args(1))
                    Dim depth As Integer = Math.Min(line.Length - line.TrimStart(ControlChars.Tab).Length, levels.Count - 1)
                    levels.RemoveRange(depth + 1, levels.Count - depth - 1)
                    levels.Add(levels(depth).Add(line.TrimStart(ControlChars.Tab)).Nodes)
                Next
                source = New C_Print_Source(tv)
            Case "none"
                source = New C_Print_Source
            Case Else
                Console.Error.WriteLine("usage: example.exe listbox|textbox|richtextbox|treeview|extlistbox|none FILE [HEADER]")
                Environment.Exit(2)
                Return
        End Select
        If args.Length > 2 Then source.HeaderText = args(2)
        Dim window As New Print_Window
        window.Go(source)
    End Sub
End Module

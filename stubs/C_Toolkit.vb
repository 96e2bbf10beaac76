' Stand-in for the maker's toolkit, which is not to be had here: only AppendRTF, which
' C_Print_Source calls.
Namespace belneza_toolkit
    Public Class C_Toolkit
        ''' <summary>
        ''' Appends the source box's rich text, formatting kept, at the end of target and returns target.
        ''' </summary>
        Public Function AppendRTF(ByVal target As RichTextBox, ByVal source As RichTextBox) As RichTextBox
            With target
                .Select(.TextLength, 0)
                .SelectedRtf = source.Rtf
            End With
            Return target
        End Function
    End Class
End Namespace

' Stand-in for the maker's extended listbox, which is not to be had here. It is a plain ListBox,
' filled through Items, with the two members that C_Print_Source calls.
Namespace belneza_extended_listbox
    Public Class C_Extended_Listbox
        Inherits ListBox

        ''' <summary>
        ''' How many items the box shows.
        ''' </summary>
        Public Function VisibleCount() As Integer
            Return Items.Count
        End Function

        ''' <summary>
        ''' The text of the item at that index.
        ''' </summary>
        Public Overloads ReadOnly Property Text(ByVal index As Integer) As String
            Get
                Return GetItemText(Items(index))
            End Get
        End Property
    End Class
End Namespace

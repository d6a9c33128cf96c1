' Stand-in for the Office programs behind the AxEDOffice control: just the Word and Excel
' objects that the host's automation reaches, working on the control's text box.
Namespace EDOfficeLib
    Public Class WordApplication
        Public Selection As WordSelection
    End Class

    Public Class WordSelection
        Friend Box As TextBox

        Public Sub TypeText(ByVal text As String)
            Box.SelectedText = text
        End Sub
    End Class

    ''' <summary>A workbook of one sheet, kept as the text box's tab-separated rows.</summary>
    Public Class Workbook
        Friend Box As TextBox

        Public Function Worksheets(ByVal index As Integer) As Worksheet
            Return New Worksheet With {.Box = Box}
        End Function
    End Class

    Public Class Worksheet
        Friend Box As TextBox

        Public Function Range(ByVal address As String) As Range
            Return New Range With {.Box = Box, .Address = address}
        End Function
    End Class

    Public Class Range
        Friend Box As TextBox, Address As String

        Public WriteOnly Property Value As Object
            Set(ByVal value As Object)
                Dim letters = Address.TrimEnd("0123456789".ToCharArray())
                Dim row = CInt(Address.Substring(letters.Length)) - 1, column = -1
                For Each letter In letters.ToUpperInvariant()
                    column = (column + 1) * 26 + AscW(letter) - 65
                Next
                Dim lines As New List(Of String)(Box.Lines)
                Do While lines.Count <= row : lines.Add("") : Loop
                Dim cells As New List(Of String)(lines(row).Split(ControlChars.Tab))
                Do While cells.Count <= column : cells.Add("") : Loop
                cells(column) = CStr(value)
                lines(row) = String.Join(ControlChars.Tab, cells)
                Box.Lines = lines.ToArray()
            End Set
        End Property
    End Class
End Namespace

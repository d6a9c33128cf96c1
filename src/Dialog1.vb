''' <summary>
''' Asks for the type of a new document, numbered as Form1 reads it.
''' </summary>
Public Class Dialog1

    ''' <summary>The chosen type, 1 to 5; 0 when the dialog was cancelled or no type was chosen.</summary>
    Public Function GetChooseType() As Integer
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            Return lstType.SelectedIndex + 1
        End If
        Return 0
    End Function
End Class

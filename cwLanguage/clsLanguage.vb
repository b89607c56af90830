''' <summary>
''' The program's string table, by number.
''' </summary>
Public Class clsLanguage
    Private Shared ReadOnly Strings As New Dictionary(Of Integer, String) From {
        {939, "Board"},
        {956, "Filled Area"},
        {1501, "Layer"}
    }

    Public Shared Function langStr(ByVal Number As Integer) As String
        Return Strings(Number)
    End Function
End Class

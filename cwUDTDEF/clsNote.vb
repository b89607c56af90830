''' <summary>
''' A text note on the board.
''' </summary>
Public Class clsNote
    Public Text As String
    Public Xpos As Double
    Public Ypos As Double
    Public Height As Double
End Class

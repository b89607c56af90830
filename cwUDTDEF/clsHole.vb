''' <summary>
''' A plated or non-plated hole in the board.
''' </summary>
Public Class clsHole
    Inherits clsBaseComponent

    Public Xpos As Double
    Public Ypos As Double
    Public customName As String
End Class

''' <summary>
''' An electrical or mechanical part on the board, with the pins of an electrical part.
''' </summary>
Public Class clsComponent
    Inherits clsBaseComponent

    Public Pins() As clsPin
    Public nPins As Integer

    Public Function AddPin() As clsPin
        Return Append(Pins, nPins, New clsPin)
    End Function
End Class

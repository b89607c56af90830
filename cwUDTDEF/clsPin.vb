''' <summary>
''' A pin of an electrical component.
''' </summary>
Public Class clsPin
    Inherits clsBaseComponent

    Public Enum enmPinType
        NotSpecified
        Blind
        Surface
        Thru
    End Enum

    Public PinType As enmPinType
End Class

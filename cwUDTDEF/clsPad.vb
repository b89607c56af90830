''' <summary>
''' A copper pad; its position is on its one instance.
''' </summary>
Public Class clsPad
    Inherits clsBaseComponent

    Public Enum enmPadType
        NotSpecified
        Bondwire
        Connector
        Pin
        Test
        Via
    End Enum

    Public PadType As enmPadType
    Public AssPinID As String
    Public IsTestpoint As Boolean
End Class

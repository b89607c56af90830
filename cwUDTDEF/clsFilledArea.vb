''' <summary>
''' A copper filled area; its shape holds the outline and its voids.
''' </summary>
Public Class clsFilledArea
    Inherits clsBaseComponent
End Class

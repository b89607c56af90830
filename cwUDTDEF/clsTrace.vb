''' <summary>
''' A copper trace; its shape holds open profiles.
''' </summary>
Public Class clsTrace
    Inherits clsBaseComponent
End Class

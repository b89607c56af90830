''' <summary>
''' A keepout or keepin; its Type says which. RoutingLayerType is All unless the keepout holds on
''' one side alone.
''' </summary>
Public Class clsKeepout
    Inherits clsBaseComponent

    Public Enum RoutingLayers
        All
        Top
        Bottom
    End Enum

    Public RoutingLayerType As RoutingLayers
End Class

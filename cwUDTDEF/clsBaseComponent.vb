''' <summary>
''' What every part of a board shares: its names, its kind, its shape and where it is placed.
''' </summary>
Public Class clsBaseComponent
    Public Enum ComponentType
        PlaceKeepout
        RouteKeepout
        TraceKeepout
        ViaKeepout
        TestpointKeepout
        SilkscreenKeepout
        SoldermaskKeepout
        GenericKeepout
        PlaceKeepin
        RouteKeepin
    End Enum

    Public ID As String
    Public Name As String
    Public PartNumber As String
    Public Type As ComponentType
    Public Shape As New clsShape
    Public Instances() As clsInstance
    Public nInstances As Integer

    Public Function AddInstance() As clsInstance
        Return AddExistingInstance(New clsInstance)
    End Function

    Public Function AddExistingInstance(ByVal Instance As clsInstance) As clsInstance
        Return Append(Instances, nInstances, Instance)
    End Function
End Class

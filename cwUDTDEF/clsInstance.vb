''' <summary>
''' One placement of a part. AssociatedCADFeature holds the part name until the instance is matched.
''' </summary>
Public Class clsInstance
    Public ID As String
    Public AssociatedCADFeature As String
    Public PartNumber As String
    Public RefDes As String
    Public Xpos As Double
    Public Ypos As Double
    Public Zpos As Double
    Public Rotation As Double
    Public OnTop As Boolean
    Public Layer As Integer
End Class

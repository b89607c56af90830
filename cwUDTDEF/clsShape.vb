''' <summary>
''' The geometry of a part: its extrusions, with the position and rotation that move them.
''' </summary>
Public Class clsShape
    Public Xpos As Double
    Public Ypos As Double
    Public Rotation As Double
    Public OnTop As Boolean
    Public Extrusions() As clsExtrusion
    Public nExtrusions As Integer

    Public Function AddExtrusion() As clsExtrusion
        Return Append(Extrusions, nExtrusions, New clsExtrusion)
    End Function
End Class

''' <summary>
''' One edge of a profile: a line or an arc from x1,y1 to x2,y2, or a circle of Diameter centred
''' on x1,y1.
''' </summary>
Public Class clsLineSegment
    Public Enum enumsegType
        eNormal
        eArc
        eCircle
    End Enum

    Public segType As enumsegType
    Public x1 As Double
    Public y1 As Double
    Public x2 As Double
    Public y2 As Double
    Public Diameter As Double
    Public IncludeAngle As Double
End Class

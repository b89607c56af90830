''' <summary>
''' A profile of line segments extruded from zMin to zMax. Each end is a plain value unless its
''' definition binds it to the bottom or top of the layer with that index.
''' </summary>
Public Class clsExtrusion
    Public Enum enmZdefinition
        Value
        LayerBottom
        LayerTop
    End Enum

    Public Enum enmExtrudeType
        Solid
        Void
        RefEntity
    End Enum

    Public Name As String
    Public Identifier As String
    Public zMin As Double
    Public zMax As Double
    Public zMinDef As enmZdefinition
    Public zMaxDef As enmZdefinition
    Public zMinLayer As Integer
    Public zMaxLayer As Integer
    Public ExtrudeType As enmExtrudeType
    Public ClosedProfile As Boolean = True
    Public LineWidth As Double
    Public LineSegments() As clsLineSegment
    Private LineSegmentCount As Integer

    Public ReadOnly Property nLineSegments() As Integer
        Get
            Return LineSegmentCount
        End Get
    End Property

    Public Function AddLineSegment(Optional ByVal IncludeAngle As Double = 0) As clsLineSegment
        Return Append(LineSegments, LineSegmentCount, New clsLineSegment With {.IncludeAngle = IncludeAngle})
    End Function
End Class

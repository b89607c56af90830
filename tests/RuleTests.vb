''' <summary>
''' The rules, branches and error paths that the jobs rest on, each through the public call.
''' </summary>
Public Class RuleTests
    <Fact>
    Public Sub PartNumbersUnitTextAndInchLengths_AreReadWhereTheyBelong()
        Dim r As New IdfImport("IDF_HEADER ( DEFAULT_UNITS (INCH) MIN_RES (5THOU) )
PARTS ( BOARD_PART ( PART_NAME (BRD) PROPERTIES ( PART_NUMBER (BRD-77) )
    PHY_LAYERS ( PHYSICAL_LAYER ( LAYER_NAME (CORE) TYPE (DIELECTRIC) THICKNESS (0.0625) ) )
    SHAPE ( EXTRUSION ( OUTLINE ( POLYGON ( XY_PTS (0.0, 0.0, 4.0, 0.0, 4.0, 3.0, 0.0, 0.0) ) ) ) ) )
  ELECTRICAL_PART ( PART_NAME (U) ) )
ASSEMBLIES ( BOARD_ASSEMBLY ( COMP_INSTS ( ELECTRICAL_PART_INSTANCE ( PART_NAME (U) XY_LOC (1.0, 1.0) MNT_OFFSET (0.01) ) ) ) )")
        Assert.Empty(r.Messages())
        Assert.Equal(5.0, r.Model.objECAD.MinRes)
        Assert.Equal("BRD-77", r.Board.PartNumber)
        Assert.Equal(1.5875, r.Model.objECAD.Layers(0).height, 9)
        Assert.Equal(0.254, r.Board.Components(0).Instances(0).Zpos, 9)

        r = New IdfImport("PARTS ( ELECTRICAL_PART ( PART_NAME (U) ) BOARD_PART ( PART_NAME (BRD) ) )")
        Assert.Equal({"BoardImportError Error "}, r.Messages())
        Assert.Equal(0, r.Model.objECAD.nBoards)
    End Sub
End Class

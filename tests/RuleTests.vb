''' <summary>
''' The rules, branches and error paths that the jobs rest on, each through the public call.
''' </summary>
Public Class RuleTests
    <Fact>
    Public Sub PartNumbersUnitTextAndInchLengths_AreReadWhereTheyBelong()
        ' MIN_RES keeps the leading number of 5THOU, unscaled, while the inch thickness and
        ' MNT_OFFSET are multiplied by 25.4.
        Dim r As New IdfImport("IDF_HEADER ( DEFAULT_UNITS (INCH) MIN_RES (5THOU) )
PARTS ( BOARD_PART ( PART_NAME (BRD) PROPERTIES ( PART_NUMBER (BRD-77) )
    PHY_LAYERS ( PHYSICAL_LAYER ( LAYER_NAME (CORE) TYPE (DIELECTRIC) THICKNESS (0.0625) ) )
    SHAPE ( EXTRUSION ( OUTLINE ( POLYGON ( XY_PTS (0.0, 0.0, 4.0, 0.0, 4.0, 3.0, 0.0, 0.0) ) ) ) ) )
  ELECTRICAL_PART ( PART_NAME (U) ) )
ASSEMBLIES ( BOARD_ASSEMBLY ( COMP_INSTS ( ELECTRICAL_PART_INSTANCE ( PART_NAME (U) XY_LOC (1.0, 1.0) MNT_OFFSET (0.01) ) ) ) )")
        Assert.Empty(r.Messages())
        Assert.Equal(5.0, r.Model.objECAD.MinRes)
        Assert.Equal("BRD-77", r.Board.PartNumber)
        ' 0.0625 × 25.4 = 1.5875 mm, and below, 0.01 × 25.4 = 0.254 mm.
        Assert.Equal(1.5875, r.Model.objECAD.Layers(0).height, 9)
        Assert.Equal(0.254, r.Board.Components(0).Instances(0).Zpos, 9)

        ' With an electrical part placed ahead of the board part, the import reports a board
        ' import error and keeps no board.
        r = New IdfImport("PARTS ( ELECTRICAL_PART ( PART_NAME (U) ) BOARD_PART ( PART_NAME (BRD) ) )")
        Assert.Equal({"BoardImportError Error "}, r.Messages())
        Assert.Equal(0, r.Model.objECAD.nBoards)
    End Sub
    <Fact>
    Public Sub SectionSplitter_CleansNames_SkipsComments_AndKeepsNestedBodiesWhole()
        ' Block comments are skipped, quotes around a name are dropped, commas between entries are
        ' ignored and lower-case names are read. A quoted value may hold brackets without ending
        ' its section.
        Dim r As New IdfImport("/* written by hand */ IDF_HEADER ( ""OWNER_NAME"" (""A B""), owner_phone (1) /* units next */ , DEFAULT_UNITS (INCH) )
PARTS ( BOARD_PART ( PART_NAME (BRD) SHAPE ( EXTRUSION ( OUTLINE ( POLYGON ( XY_PTS (0.0, 0.0, 1.0, 0.0, 1.0, 1.0, 0.0, 0.0) ) ) ) )
  FEATURES ( ANNOTATION ( ENTITIES ( TEXT ( TEXT_STRING (""Rev (A)"") ) ) ) ) ) )")
        Assert.Equal({"A B", "1"}, {r.Model.objECAD.OwnerName, r.Model.objECAD.OwnerPhone})
        Assert.Equal(clsECADRevisions.IDFUnits.Inch, r.Model.Units)
        Assert.Equal("Rev (A)", r.Board.Notes(0).Text)
        Assert.Empty(r.Messages())

        ' Text with no bracketed section gives nothing but the no-extrusions error.
        Assert.Equal({"NoExtrusions Error "}, New IdfImport("no brackets at all").Messages())
    End Sub

    <Theory>
    <InlineData("0.0, 0.0", 0.0, 0.0)>
    <InlineData("1.5, 2.0", 1.5, 2.0)>
    <InlineData(".5, 1.", 0.5, 1.0)>
    <InlineData("3, , 4", 3.0, 4.0)>
    <InlineData("1.5,, 2.5", 1.5, 2.5)>
    <InlineData("5MM, 6MM", 5.0, 6.0)>
    <InlineData("abc, 7.5", 0.0, 7.5)>
    Public Sub NumberLists_ReadEachValue(ByVal Record As String, ByVal X As Double, ByVal Y As Double)
        ' A number list is split on commas and empty fields are skipped. A trailing unit such as
        ' MM is dropped, and text that is not a number reads as 0: abc, 7.5 gives 0 and 7.5.
        Dim note = New IdfImport(IdfImport.BoardFile("ANNOTATION ( ENTITIES ( TEXT ( XY_LOC (" & Record & ") ) ) )")).Board.Notes(0)
        Assert.Equal({X, Y}, {note.Xpos, note.Ypos})
    End Sub

    <Fact>
    Public Sub Outlines_BuildTheirSegments_AndInchScalesLengthsButNotAngles()
        ' In an inch file, lengths are multiplied by 25.4 but the arc's 45 degrees is kept as
        ' read.
        Dim r As New IdfImport(IdfImport.BoardFile("
  CUTOUT ( OUTLINE ( POLYCURVE_AREA ( VERTICES (0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 1.0, 1.0, 45.0, 0.0, 1.0, 0.0, 9.0, 9.0, 0.0) ) ) )
  HOLE ( TYPE (PTH) OUTLINE ( CIRCLE ( XY_LOC (1.0, 1.0) RADIUS (0.05) ) ) XY_LOC (2.0, 2.0) )
  TRACE ( CURVE ( POLYLINE ( WIDTH (0.01) XY_PTS (0.0, 0.0, 1.0, 0.0, 1.0, 1.0, 0.0, 1.0) ) ) )", Units:="INCH"))
        Dim trace = r.Board.Traces(0).Shape.Extrusions(0)
        ' Four polyline points give three segments, and the last point (0, 1) becomes (0, 25.4).
        Assert.Equal(3, trace.nLineSegments)
        Assert.Equal({0.0, 25.4}, {trace.LineSegments(2).x2, trace.LineSegments(2).y2})
        ' A WIDTH of 0.01 inch becomes 0.254 mm.
        Assert.Equal(0.254, trace.LineWidth, 9)
        Dim cutout = r.Board.Shape.Extrusions(1)
        ' Five vertices give four segments. Only the one ending on the vertex with 45 is an arc,
        ' and the last segment ends back on the first point (0, 0), not on the listed 9, 9.
        Assert.Equal(4, cutout.nLineSegments)
        Assert.Equal({clsLineSegment.enumsegType.eNormal, clsLineSegment.enumsegType.eArc, clsLineSegment.enumsegType.eNormal, clsLineSegment.enumsegType.eNormal}, cutout.LineSegments.Select(Function(s) s.segType))
        Assert.Equal(45.0, cutout.LineSegments(1).IncludeAngle)
        Assert.Equal({0.0, 0.0}, {cutout.LineSegments(3).x2, cutout.LineSegments(3).y2})
        Dim circle = r.Board.PlatedHoles(0).Shape.Extrusions(0).LineSegments(0)
        ' A RADIUS of 0.05 inch doubles to 0.1 and scales to 2.54 mm, and the circle's centre (1,
        ' 1) becomes (25.4, 25.4).
        Assert.Equal(2.54, circle.Diameter, 9)
        Assert.Equal({25.4, 25.4}, {circle.x1, circle.y1})
    End Sub

    <Theory>
    <InlineData("MOUNTING", False)>
    <InlineData("TOOLING", False)>
    <InlineData("UNSPECIFIED", False)>
    <InlineData("PTH", True)>
    <InlineData("OTHER", True)>
    Public Sub Holes_ArePlatedUnlessTheirTypeSaysNot(ByVal HoleType As String, ByVal Plated As Boolean)
        ' Only MOUNTING, TOOLING and UNSPECIFIED make a non-plated hole; any other type, even an
        ' unknown one, is plated.
        Dim r As New IdfImport(IdfImport.BoardFile("HOLE ( TYPE (" & HoleType & ") OUTLINE ( CIRCLE ( RADIUS (1.0) ) ) )"))
        Assert.Equal(If(Plated, 1, 0), r.Board.nPlatedHoles)
        Assert.Equal(If(Plated, 0, 1), r.Board.nNonPlatedHoles)
    End Sub

    <Fact>
    Public Sub OneImporter_CarriesHoleNumbersAndMessagesIntoItsNextImport()
        ' One importer used twice keeps its hole counter, so unnamed holes in the next import are
        ' numbered on from the last one.
        Dim importer As New clsIDF4UDT
        Dim r As New IdfImport(IdfImport.BoardFile("HOLE ( FEATURE_ID (UNASSIGNED) TYPE (PTH) OUTLINE ( CIRCLE ( RADIUS (1.0) ) ) )
  HOLE ( FEATURE_ID (MH1) TYPE (PTH) OUTLINE ( CIRCLE ( RADIUS (1.0) ) ) ) HOLE ( TYPE (PTH) OUTLINE ( CIRCLE ( RADIUS (1.0) ) ) )",
            Parts:="ELECTRICAL_PART ( PART_NAME (U) BOGUS (1) )"), importer)
        ' A hole with no FEATURE_ID is numbered just as an UNASSIGNED one is, while a named hole
        ' takes no number.
        Assert.Equal({"Hole 1", "MH1", "Hole 2"}, r.Board.PlatedHoles.Select(Function(h) h.Name))

        r = New IdfImport(IdfImport.BoardFile("HOLE ( FEATURE_ID (UNASSIGNED) TYPE (PTH) OUTLINE ( CIRCLE ( RADIUS (1.0) ) ) )"), importer)
        ' The first import used Hole 1 and Hole 2, so this hole is Hole 3.
        Assert.Equal("Hole 3", r.Board.PlatedHoles(0).Name)
        ' The messages also carry over: the warning comes from the first file's unknown entry, and
        ' ErrorEncountered is False on this import.
        Assert.Equal({"SpecificTextSection Warning ELECTRICAL_PART"}, r.Messages())
        Assert.False(r.ErrorEncountered)
    End Sub
    <Theory>
    <InlineData("KEEPOUT", "COMP_BY_HEIGHT", clsBaseComponent.ComponentType.PlaceKeepout, clsKeepout.RoutingLayers.All, True)>
    <InlineData("KEEPOUT", "ROUTE_ALL", clsBaseComponent.ComponentType.RouteKeepout, clsKeepout.RoutingLayers.All, True)>
    <InlineData("KEEPOUT", "TRACE_ALL", clsBaseComponent.ComponentType.TraceKeepout, clsKeepout.RoutingLayers.All, True)>
    <InlineData("KEEPOUT", "VIA_ALL", clsBaseComponent.ComponentType.ViaKeepout, clsKeepout.RoutingLayers.All, True)>
    <InlineData("KEEPOUT", "TESTPOINT_ALL", clsBaseComponent.ComponentType.TestpointKeepout, clsKeepout.RoutingLayers.All, True)>
    <InlineData("KEEPOUT", "SILKSCREEN_ALL", clsBaseComponent.ComponentType.SilkscreenKeepout, clsKeepout.RoutingLayers.All, True)>
    <InlineData("KEEPOUT", "SILKSCREEN_TOP", clsBaseComponent.ComponentType.SilkscreenKeepout, clsKeepout.RoutingLayers.Top, True)>
    <InlineData("KEEPOUT", "SILKSCREEN_BOTTOM", clsBaseComponent.ComponentType.SilkscreenKeepout, clsKeepout.RoutingLayers.Bottom, False)>
    <InlineData("KEEPOUT", "SOLDERMASK_ALL", clsBaseComponent.ComponentType.SoldermaskKeepout, clsKeepout.RoutingLayers.All, True)>
    <InlineData("KEEPOUT", "SOLDERMASK_TOP", clsBaseComponent.ComponentType.SoldermaskKeepout, clsKeepout.RoutingLayers.Top, True)>
    <InlineData("KEEPOUT", "SOLDERMASK_BOTTOM", clsBaseComponent.ComponentType.SoldermaskKeepout, clsKeepout.RoutingLayers.Bottom, False)>
    <InlineData("KEEPOUT", "OTHER", clsBaseComponent.ComponentType.GenericKeepout, clsKeepout.RoutingLayers.All, True)>
    <InlineData("KEEPIN", "COMP_ALL", clsBaseComponent.ComponentType.PlaceKeepin, clsKeepout.RoutingLayers.All, False)>
    <InlineData("KEEPIN", "COMP_GROUP", clsBaseComponent.ComponentType.PlaceKeepin, clsKeepout.RoutingLayers.All, False)>
    <InlineData("KEEPIN", "COMP_ROTATION", clsBaseComponent.ComponentType.PlaceKeepin, clsKeepout.RoutingLayers.All, False)>
    <InlineData("KEEPIN", "ROUTE", clsBaseComponent.ComponentType.RouteKeepin, clsKeepout.RoutingLayers.All, False)>
    Public Sub KeepoutTypes_GiveTheirKindAndSide(ByVal Section As String, ByVal KeepType As String, ByVal Kind As clsBaseComponent.ComponentType, ByVal Side As clsKeepout.RoutingLayers, ByVal OnTop As Boolean)
        ' Each keepout TYPE maps to a kind and a side. Only the _TOP and _BOTTOM types give a side
        ' other than All, and every keepin gets All.
        Dim board = New IdfImport(IdfImport.BoardFile(Section & " ( TYPE (" & KeepType & ") )")).Board
        Assert.Equal(1, board.nKeepouts)
        Dim keepout = board.Keepouts(0)
        Assert.Equal(Kind, keepout.Type)
        Assert.Equal(Side, keepout.RoutingLayerType)
        Assert.Equal(1, keepout.nInstances)
        ' OnTop on the one instance is False only for the bottom-side types and for every keepin.
        Assert.Equal(OnTop, keepout.Instances(0).OnTop)
    End Sub

    <Theory>
    <InlineData("BONDWIRE", "FALSE", clsPad.enmPadType.Bondwire, False)>
    <InlineData("CONNECTOR", "TRUE", clsPad.enmPadType.Connector, True)>
    <InlineData("PIN", "", clsPad.enmPadType.Pin, True)>
    <InlineData("TEST", "false", clsPad.enmPadType.Test, False)>
    <InlineData("VIA", "NO", clsPad.enmPadType.Via, True)>
    <InlineData("SMD", "TRUE", clsPad.enmPadType.NotSpecified, True)>
    Public Sub PadTypes_AndTestpointsOtherThanFalse(ByVal PadType As String, ByVal Testpoint As String, ByVal Kind As clsPad.enmPadType, ByVal IsTestpoint As Boolean)
        ' A PAD TYPE outside the known list, such as SMD, gives NotSpecified. TESTPOINT counts as
        ' true unless it reads FALSE in any case, so empty text and NO both give True.
        Dim pad = New IdfImport(IdfImport.BoardFile("PAD ( TYPE (" & PadType & ") TESTPOINT (" & Testpoint & ") )")).Board.Pads(0)
        Assert.Equal(Kind, pad.PadType)
        Assert.Equal(IsTestpoint, pad.IsTestpoint)
    End Sub

    <Theory>
    <InlineData("BLIND", clsPin.enmPinType.Blind)>
    <InlineData("SURFACE", clsPin.enmPinType.Surface)>
    <InlineData("THRU", clsPin.enmPinType.Thru)>
    <InlineData("SMD", clsPin.enmPinType.NotSpecified)>
    Public Sub PinTypes(ByVal PinType As String, ByVal Kind As clsPin.enmPinType)
        Dim r As New IdfImport(IdfImport.BoardFile("", Parts:="ELECTRICAL_PART ( PART_NAME (U) PINS ( PIN ( TYPE (" & PinType & ") ) ) )"))
        ' An unknown pin TYPE such as SMD gives NotSpecified.
        Assert.Equal(Kind, r.Board.Components(0).Pins(0).PinType)
    End Sub

    <Theory>
    <InlineData("CONDUCTIVE", clsLayer.layerType.eMounting)>
    <InlineData("DIELECTRIC", clsLayer.layerType.ePhysical)>
    <InlineData("PLANE", clsLayer.layerType.eNull)>
    Public Sub LayerTypes_AndTheNameOfALayerWithoutOne(ByVal LayerType As String, ByVal Kind As clsLayer.layerType)
        Dim layer = New IdfImport("PARTS ( BOARD_PART ( PART_NAME (B) PHY_LAYERS ( PHYSICAL_LAYER ( TYPE (" & LayerType & ") ) ) ) )").Model.objECAD.Layers(0)
        ' CONDUCTIVE gives eMounting, DIELECTRIC gives ePhysical, and any other type gives eNull.
        Assert.Equal(Kind, layer.type)
        ' A layer with no LAYER_NAME gets a made-up name, here Layer 1.
        Assert.Equal("Layer 1", layer.name)
    End Sub

    <Fact>
    Public Sub Instances_GoToTheBoardFirst_ThenToEveryInstanceOfAComponent()
        ' Matching tries the board first, so BRD reaches the board even though a component is
        ' named brd.
        Dim r As New IdfImport(IdfImport.BoardFile("", Parts:="ELECTRICAL_PART ( PART_NAME (brd) ) ELECTRICAL_PART ( PART_NAME (Q) )",
            Sections:="ASSEMBLIES ( BOARD_ASSEMBLY ( COMP_INSTS ( ELECTRICAL_PART_INSTANCE ( ENTITY_ID (#10) PART_NAME (BRD) REFDES (U1) )
  ELECTRICAL_PART_INSTANCE ( PART_NAME (q) REFDES (Q1) ) MECHANICAL_PART_INSTANCE ( PART_NAME (Q) REFDES (UNASSIGNED) ) ) ) )"))
        ' The board takes the instance's ID #10, and the component named brd gets no instance.
        Assert.Equal("#10", r.Board.ID)
        Assert.Equal(0, r.Board.Components(0).nInstances)
        ' Both instances of Q match it regardless of case, and REFDES (UNASSIGNED) comes out as an
        ' empty RefDes.
        Assert.Equal({"Q1", ""}, r.Board.Components(1).Instances.Select(Function(i) i.RefDes))
        Assert.Empty(r.Messages())
    End Sub

    <Fact>
    Public Sub ReferenceShapes_ReplaceEveryOutlineWithTheSameCasedID()
        ' Reference IDs are matched with their case. Both #R outlines share one circle extrusion
        ' object, while #r finds nothing and stays an empty RefEntity extrusion, with no warning.
        Dim r As New IdfImport(IdfImport.BoardFile("HOLE ( TYPE (MOUNTING) OUTLINE (#R) ) HOLE ( TYPE (TOOLING) OUTLINE (#R) ) HOLE ( TYPE (PTH) OUTLINE (#r) )",
            Sections:="REF_ENTITIES ( CIRCLE ( ENTITY_ID (#R) RADIUS (2.0) ) )"))
        Dim shape = r.Board.NonPlatedHoles(0).Shape.Extrusions(0)
        ' A RADIUS of 2.0 gives a Diameter of 4.0.
        Assert.Equal(4.0, shape.LineSegments(0).Diameter)
        Assert.Same(shape, r.Board.NonPlatedHoles(1).Shape.Extrusions(0))
        Assert.Equal(clsExtrusion.enmExtrudeType.RefEntity, r.Board.PlatedHoles(0).Shape.Extrusions(0).ExtrudeType)
        Assert.Equal(0, r.Board.PlatedHoles(0).Shape.Extrusions(0).nLineSegments)
        Assert.Empty(r.Messages())
    End Sub

    <Theory>
    <InlineData("ANNOTATION ( ENTITIES ( TEXT ( BOGUS (1) ) ) )", "", "", "TEXT")>
    <InlineData("PAD ( BOGUS (1) )", "", "", "PAD")>
    <InlineData("TRACE ( BOGUS (1) )", "", "", "TRACE")>
    <InlineData("FILLED_AREA ( BOGUS (1) )", "", "", "FILLED_AREA")>
    <InlineData("CUTOUT ( OUTLINE ( POLYCURVE_AREA ( BOGUS (1) ) ) )", "", "", "POLYCURVE_AREA")>
    <InlineData("", "ELECTRICAL_PART ( PART_NAME (U) PINS ( PIN ( BOGUS (1) ) ) )", "", "PIN")>
    <InlineData("", "MECHANICAL_PART ( PART_NAME (M) BOGUS (1) )", "", "MECHANICAL_PART")>
    <InlineData("", "", "REF_ENTITIES ( BOGUS (1) )", "REF_ENTITIES")>
    <InlineData("", "", "ASSEMBLIES ( BOARD_ASSEMBLY ( COMP_INSTS ( ELECTRICAL_PART_INSTANCE ( PART_NAME (BRD) BOGUS (1) ) ) ) )", "ELECTRICAL/MECHANICAL_PART_INSTANCE")>
    Public Sub UnknownEntries_WarnWithTheirSection_AndTheImportGoesOn(ByVal Features As String, ByVal Parts As String, ByVal Sections As String, ByVal Section As String)
        ' An unknown entry in any of these sections gives a warning naming that section and sets
        ' ErrorEncountered, but the import goes on: the board outline's five XY_PTS pairs still
        ' give four segments.
        Dim r As New IdfImport(IdfImport.BoardFile(Features, Parts, Sections))
        Assert.Equal({"SpecificTextSection Warning " & Section}, r.Messages())
        Assert.True(r.ErrorEncountered)
        Assert.Equal(4, r.Board.Shape.Extrusions(0).nLineSegments)
    End Sub
End Class

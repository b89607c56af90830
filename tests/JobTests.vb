''' <summary>
''' One test for each job of the library's one public call.
''' </summary>
Public Class JobTests
    <Fact>
    Public Sub Header_FillsTheModel_AndInchScalesTheLengthsAfterIt()
        ' Every header field lands in the model or its wrapper, and DEFAULT_UNITS (INCH) scales
        ' the lengths read after it: the outline's x of 2.5 becomes 2.5 × 25.4 = 63.5 mm.
        Dim r As New IdfImport("IDF_HEADER ( VERSION (4.0) CREATION_DATE_TIME (""2026/12/15.10:00:00"") OWNER_NAME (""Jane Smith"")
  OWNER_PHONE (555-0100) OWNER_EMAIL (jane@example.com) SOURCE_APP_TYPE (MCAD) SOURCE_APP_VENDOR (Acme)
  SOURCE_APP_NAME (Designer) SOURCE_APP_VERSION (2.1) IDF_TX_NAME (Writer) IDF_TX_VERSION (1.0)
  DEFAULT_UNITS (INCH) MIN_RES (0.001) NOTES (""First board"") )
PARTS ( BOARD_PART ( PART_NAME (BRD) SHAPE ( EXTRUSION ( OUTLINE ( POLYGON ( XY_PTS (0.0, 0.0, 2.5, 0.0, 2.5, 2.0, 0.0, 0.0) ) ) ) ) ) )")
        Dim m = r.Model
        Assert.Equal("2026/12/15.10:00:00", m.objECAD.CreationDate)
        Assert.Equal("Jane Smith", m.objECAD.OwnerName)
        Assert.Equal("555-0100", m.objECAD.OwnerPhone)
        Assert.Equal("jane@example.com", m.objECAD.OwnerEmail)
        Assert.Equal(clsECADRevisions.AppType.eMCAD, m.SourceAppType)
        Assert.Equal({"Acme", "Designer", "2.1", "Writer", "1.0"}, {m.SourceAppVendor, m.SourceAppName, m.SourceAppVersion, m.IDF_Tx_Name, m.IDF_Tx_Version})
        Assert.Equal(clsECADRevisions.IDFUnits.Inch, m.Units)
        ' MIN_RES is stored as read and is not scaled by the inch units, so it stays 0.001.
        Assert.Equal(0.001, m.objECAD.MinRes, 9)
        Assert.Equal("First board", m.Comment)
        ' BoardName is the file path with its last four characters cut off, which here removes the
        ' .idf that IdfImport adds.
        Assert.Equal(r.Path.Substring(0, r.Path.Length - 4), m.BoardName)
        Assert.Equal(r.Path, m.ECADFilePath)
        Assert.Equal(63.5, r.Board.Shape.Extrusions(0).LineSegments(0).x2, 9)
        Assert.False(r.ErrorEncountered)
    End Sub

    <Fact>
    Public Sub BoardPart_GivesTheBoardItsOutline_OnALayerStack()
        ' A board part with one TOP_HEIGHT and no PHY_LAYERS gets a three-layer stack: a mounting
        ' layer, a physical layer as thick as the board, and another mounting layer.
        Dim r As New IdfImport("PARTS ( BOARD_PART ( ENTITY_ID (#7) PART_NAME (""MAIN"")
  SHAPE ( EXTRUSION ( TOP_HEIGHT (1.6) OUTLINE ( POLYCURVE_AREA ( VERTICES (0.0, 0.0, 0.0, 50.0, 0.0, 0.0, 50.0, 40.0, 90.0, 0.0, 0.0, 0.0) ) ) ) ) ) )")
        Dim ecad = r.Model.objECAD
        Assert.Equal({"#7", "MAIN", "MAIN"}, {r.Board.ID, r.Board.Name, r.Board.PartNumber})
        Assert.Equal({clsLayer.layerType.eMounting, clsLayer.layerType.ePhysical, clsLayer.layerType.eMounting}, ecad.Layers.Select(Function(l) l.type))
        Assert.Equal(1.6, ecad.Layers(1).height, 9)
        Dim ext = r.Board.Shape.Extrusions(0)
        ' The outline is bound to the bottom and top of the middle layer rather than to fixed z
        ' values, so its height follows layer 1.
        Assert.Equal({ext.zMinLayer, ext.zMaxLayer}, {1, 1})
        Assert.Equal(clsExtrusion.enmZdefinition.LayerBottom, ext.zMinDef)
        Assert.Equal(clsExtrusion.enmZdefinition.LayerTop, ext.zMaxDef)
        ' VERTICES are x, y, angle triples. Four of them give three segments, and the 90 on the
        ' third vertex makes the segment ending there, index 1, an arc.
        Assert.Equal(3, ext.nLineSegments)
        Assert.Equal(clsLineSegment.enumsegType.eArc, ext.LineSegments(1).segType)

        ' With PHY_LAYERS given, the stack comes from them instead. The outline binds to the
        ' second layer, the dielectric CORE, and takes that layer's name.
        r = New IdfImport("PARTS ( BOARD_PART ( PART_NAME (B)
  PHY_LAYERS ( PHYSICAL_LAYER ( LAYER_NAME (TOP) TYPE (CONDUCTIVE) POSITION (1) THICKNESS (0.035) MATERIAL (COPPER) )
    PHYSICAL_LAYER ( LAYER_NAME (CORE) TYPE (DIELECTRIC) POSITION (2) THICKNESS (1.5) MATERIAL (FR4) ) )
  SHAPE ( EXTRUSION ( OUTLINE ( POLYGON ( XY_PTS (0.0, 0.0, 10.0, 0.0, 10.0, 10.0, 0.0, 0.0) ) ) ) ) ) )")
        Dim core = r.Model.objECAD.Layers(1)
        Assert.Equal({"CORE", "FR4"}, {core.name, core.material})
        Assert.Equal(clsLayer.layerType.ePhysical, core.type)
        ' number holds the file's POSITION of 2, while the layer's place in Layers is 1.
        Assert.Equal(2, core.number)
        Assert.Equal(1.5, core.height, 9)
        ' There is no TOP_HEIGHT here, yet the one extrusion is still built; four XY_PTS pairs
        ' give three segments.
        Assert.Equal(1, r.Board.Shape.nExtrusions)
        ext = r.Board.Shape.Extrusions(0)
        Assert.Equal({"CORE", "1", "1"}, {ext.Name, ext.zMinLayer.ToString, ext.zMaxLayer.ToString})
        Assert.Equal(3, ext.nLineSegments)
    End Sub

    <Fact>
    Public Sub ComponentParts_BecomeComponentsWithShapesAndPins()
        ' An electrical part and a mechanical part each become a component, in file order.
        ' TOP_HEIGHT and BOT_HEIGHT set zMax and zMin directly.
        Dim r As New IdfImport(IdfImport.BoardFile("", Parts:="ELECTRICAL_PART ( ENTITY_ID (#20) PART_NAME (SOIC8)
    SHAPE ( EXTRUSION ( TOP_HEIGHT (1.75) BOT_HEIGHT (0.1) OUTLINE ( POLYGON ( XY_PTS (-2.5, -2.0, 2.5, -2.0, 2.5, 2.0, -2.5, -2.0) ) ) ) )
    PINS ( PIN ( PIN_ID (1) TYPE (SURFACE) XY_LOC (-1.9, -2.7) ) PIN ( PIN_ID (2) TYPE (THRU) XY_LOC (1.9, -2.7) ) )
    PROPERTIES ( PART_NUMBER (IC-0001) ) )
  MECHANICAL_PART ( ENTITY_ID (#25) PART_NAME (STANDOFF) SHAPE ( EXTRUSION ( TOP_HEIGHT (8.0) OUTLINE ( POLYGON ( XY_PTS (0.0, 0.0, 3.0, 0.0, 3.0, 3.0, 0.0, 0.0) ) ) ) ) )"))
        Assert.Equal(2, r.Board.nComponents)
        Dim ic = r.Board.Components(0)
        ' Name comes from PART_NAME, and PartNumber comes from PROPERTIES ( PART_NUMBER ).
        Assert.Equal({"SOIC8", "#20", "IC-0001"}, {ic.Name, ic.ID, ic.PartNumber})
        Assert.Equal({1.75, 0.1}, {ic.Shape.Extrusions(0).zMax, ic.Shape.Extrusions(0).zMin})
        Assert.Equal(3, ic.Shape.Extrusions(0).nLineSegments)
        Assert.Equal(2, ic.nPins)
        Assert.Equal({"1", "2"}, {ic.Pins(0).Name, ic.Pins(1).Name})
        Assert.Equal({clsPin.enmPinType.Surface, clsPin.enmPinType.Thru}, {ic.Pins(0).PinType, ic.Pins(1).PinType})
        ' A pin's XY_LOC is stored as the first point of the first segment of its shape.
        Dim pinAt = ic.Pins(0).Shape.Extrusions(0).LineSegments(0)
        Assert.Equal({-1.9, -2.7}, {pinAt.x1, pinAt.y1})
        Dim standoff = r.Board.Components(1)
        ' With no PART_NUMBER, the part name is used as the part number.
        Assert.Equal({"STANDOFF", "#25", "STANDOFF"}, {standoff.Name, standoff.ID, standoff.PartNumber})
        Assert.Equal(8.0, standoff.Shape.Extrusions(0).zMax)
        Assert.Equal(0, standoff.nPins)
    End Sub

    <Fact>
    Public Sub Instances_ArePlacedOnTheirPartsByName_AfterTheWholeFile()
        ' Instances are matched to parts by name, ignoring case: brd reaches the board part BRD,
        ' and soic8 reaches the SOIC8 component.
        Dim r As New IdfImport(IdfImport.BoardFile("", Parts:="ELECTRICAL_PART ( PART_NAME (SOIC8) )", Sections:="ASSEMBLIES ( BOARD_ASSEMBLY (
  BOARD_INST ( BOARD_PART_INSTANCE ( ENTITY_ID (#101) PART_NAME (brd) PART_NUMBER (BRD-100) XY_LOC (10.0, 20.0) ROTATION (90.0) ) )
  COMP_INSTS ( ELECTRICAL_PART_INSTANCE ( ENTITY_ID (#102) PART_NAME (soic8) REFDES (u1) XY_LOC (30.0, 40.0) SIDE (BOTTOM) ROTATION (180.0) MNT_OFFSET (0.5) )
    MECHANICAL_PART_INSTANCE ( PART_NAME (NOPART) REFDES (H9) XY_LOC (1.0, 1.0) ) ) ) )"))
        ' The board instance sets the board's ID and PartNumber, and places the board's shape at
        ' XY_LOC with ROTATION.
        Assert.Equal({"#101", "BRD-100"}, {r.Board.ID, r.Board.PartNumber})
        Assert.Equal({10.0, 20.0, 90.0}, {r.Board.Shape.Xpos, r.Board.Shape.Ypos, r.Board.Shape.Rotation})
        Dim ic = r.Board.Components(0)
        Assert.Equal(1, ic.nInstances)
        Dim inst = ic.Instances(0)
        ' AssociatedCADFeature is emptied once the instance is matched, and RefDes comes out
        ' upper-cased, u1 becoming U1.
        Assert.Equal({"#102", "U1", ""}, {inst.ID, inst.RefDes, inst.AssociatedCADFeature})
        ' MNT_OFFSET becomes Zpos, and SIDE (BOTTOM) clears OnTop.
        Assert.Equal({30.0, 40.0, 180.0, 0.5}, {inst.Xpos, inst.Ypos, inst.Rotation, inst.Zpos})
        Assert.False(inst.OnTop)
        ' An instance whose part name matches no part gives only a warning that names that part,
        ' here NOPART.
        Assert.Equal({"MissingComponent Warning NOPART"}, r.Messages())
    End Sub

    <Fact>
    Public Sub HolesAndCutouts_GoOntoTheBoard()
        ' TYPE (PTH) makes a plated hole and MOUNTING a non-plated one; a CUTOUT adds a void
        ' extrusion to the board's own shape.
        Dim r As New IdfImport(IdfImport.BoardFile("
  HOLE ( ENTITY_ID (#30) FEATURE_ID (UNASSIGNED) TYPE (PTH) OUTLINE ( CIRCLE ( XY_LOC (5.0, 5.0) RADIUS (0.8) ) ) XY_LOC (5.0, 5.0) PROPERTIES ( CUSTOM_NAME (H1) ) )
  HOLE ( FEATURE_ID (MH1) TYPE (MOUNTING) OUTLINE ( CIRCLE ( XY_LOC (0.0, 0.0) RADIUS (1.5) ) ) XY_LOC (95.0, 75.0) )
  CUTOUT ( FEATURE_ID (C1) OUTLINE ( POLYGON ( XY_PTS (40.0, 40.0, 50.0, 40.0, 50.0, 50.0, 40.0, 40.0) ) ) )"))
        Assert.Equal({1, 1}, {r.Board.nPlatedHoles, r.Board.nNonPlatedHoles})
        Dim plated = r.Board.PlatedHoles(0)
        ' FEATURE_ID (UNASSIGNED) gets a numbered name, Hole 1, while CUSTOM_NAME goes to
        ' customName.
        Assert.Equal({"#30", "Hole 1", "H1"}, {plated.ID, plated.Name, plated.customName})
        Assert.Equal({5.0, 5.0}, {plated.Xpos, plated.Ypos})
        Dim ext = plated.Shape.Extrusions(0)
        Assert.Equal(clsExtrusion.enmExtrudeType.Void, ext.ExtrudeType)
        ' The hole is a void, and its RADIUS of 0.8 is stored doubled as a Diameter of 1.6.
        Assert.Equal({0.0, 0.0, 1.6}, {ext.LineSegments(0).x1, ext.LineSegments(0).y1, ext.LineSegments(0).Diameter})
        Dim mounting = r.Board.NonPlatedHoles(0)
        ' A hole with a real FEATURE_ID takes that ID as its name.
        Assert.Equal("MH1", mounting.Name)
        Assert.Equal({95.0, 75.0}, {mounting.Xpos, mounting.Ypos})
        ' Extrusion 0 is the board outline, so the cutout sits at index 1 and gets a numbered
        ' name.
        Dim cutout = r.Board.Shape.Extrusions(1)
        Assert.Equal("Cutout 1", cutout.Name)
        Assert.Equal(clsExtrusion.enmExtrudeType.Void, cutout.ExtrudeType)
        Assert.Equal(3, cutout.nLineSegments)
    End Sub

    <Fact>
    Public Sub KeepoutsAndKeepins_TakeTheirTypeSideOutlineAndHeight()
        ' SILKSCREEN_BOTTOM gives a silkscreen keepout on the bottom side. KO_COMP_HEIGHT and
        ' KI_COMP_HEIGHT become the zMax of each shape.
        Dim r As New IdfImport(IdfImport.BoardFile("
  KEEPOUT ( FEATURE_ID (KO1) TYPE (SILKSCREEN_BOTTOM) OUTLINE ( POLYGON ( XY_PTS (10.0, 10.0, 20.0, 10.0, 20.0, 20.0, 10.0, 10.0) ) ) PROPERTIES ( KO_COMP_HEIGHT (2.5) ) )
  KEEPIN ( FEATURE_ID (KI1) TYPE (COMP_ALL) OUTLINE ( CIRCLE ( XY_LOC (50.0, 40.0) RADIUS (10.0) ) ) PROPERTIES ( KI_COMP_HEIGHT (12.0) ) )"))
        Assert.Equal(2, r.Board.nKeepouts)
        Dim ko = r.Board.Keepouts(0)
        Assert.Equal("KO1", ko.Name)
        Assert.Equal(clsBaseComponent.ComponentType.SilkscreenKeepout, ko.Type)
        Assert.Equal(clsKeepout.RoutingLayers.Bottom, ko.RoutingLayerType)
        ' The bottom side is also kept on the one instance the keepout gets.
        Assert.False(ko.Instances(0).OnTop)
        Assert.Equal(3, ko.Shape.Extrusions(0).nLineSegments)
        Assert.Equal(2.5, ko.Shape.Extrusions(0).zMax)
        Dim ki = r.Board.Keepouts(1)
        Assert.Equal("KI1", ki.Name)
        ' A KEEPIN of COMP_ALL becomes a placement keepin, and its CIRCLE outline becomes a single
        ' circle segment.
        Assert.Equal(clsBaseComponent.ComponentType.PlaceKeepin, ki.Type)
        Assert.Equal(clsLineSegment.enumsegType.eCircle, ki.Shape.Extrusions(0).LineSegments(0).segType)
        Assert.Equal(12.0, ki.Shape.Extrusions(0).zMax)
    End Sub

    <Fact>
    Public Sub Copper_GoesOntoTheBoardAndTheLayerItNames()
        ' A pad, trace and filled area that name a LAYER are put both on the board and on the
        ' stack layer with that name, as the same object.
        Dim r As New IdfImport("PARTS ( BOARD_PART ( PART_NAME (BRD)
  PHY_LAYERS ( PHYSICAL_LAYER ( LAYER_NAME (TOP) TYPE (CONDUCTIVE) ) PHYSICAL_LAYER ( LAYER_NAME (CORE) TYPE (DIELECTRIC) )
    PHYSICAL_LAYER ( LAYER_NAME (BOTTOM) TYPE (CONDUCTIVE) ) )
  SHAPE ( EXTRUSION ( OUTLINE ( POLYGON ( XY_PTS (0.0, 0.0, 100.0, 0.0, 100.0, 80.0, 0.0, 0.0) ) ) ) )
  FEATURES (
    PAD ( ENTITY_ID (#40) TYPE (TEST) TESTPOINT (TRUE) LAYER (TOP) XY_LOC (60.0, 10.0) ROTATION (45.0) GEOMETRY ( CIRCLE ( XY_LOC (0.0, 0.0) RADIUS (0.5) ) ) NET_NAME (GND) )
    TRACE ( LAYER (TOP) CURVE ( POLYLINE ( WIDTH (0.25) XY_PTS (60.0, 10.0, 70.0, 10.0, 70.0, 20.0) ) ) NET_NAME (GND) )
    FILLED_AREA ( FEATURE_ID (POUR) LAYER (BOTTOM) OUTLINE ( POLYGON ( XY_PTS (5.0, 5.0, 30.0, 5.0, 30.0, 30.0, 5.0, 5.0) ) )
      VOIDS ( POLYGON ( XY_PTS (10.0, 10.0, 15.0, 10.0, 15.0, 15.0, 10.0, 10.0) ) ) ) ) ) )")
        Dim layers = r.Model.objECAD.Layers
        Dim pad = r.Board.Pads(0)
        Assert.Equal({"#40", "GND"}, {pad.ID, pad.Name})
        Assert.Equal(clsPad.enmPadType.Test, pad.PadType)
        Assert.True(pad.IsTestpoint)
        ' A pad's position and rotation are kept on its one instance, not on its shape.
        Assert.Equal({60.0, 10.0, 45.0}, {pad.Instances(0).Xpos, pad.Instances(0).Ypos, pad.Instances(0).Rotation})
        ' TOP is the first layer of the stack, index 0, so both ends of the pad's extrusion bind
        ' there.
        Assert.Equal({0, 0}, {pad.Shape.Extrusions(0).zMinLayer, pad.Shape.Extrusions(0).zMaxLayer})
        ' A RADIUS of 0.5 becomes a Diameter of 1.0.
        Assert.Equal(1.0, pad.Shape.Extrusions(0).LineSegments(0).Diameter)
        Assert.Same(pad, layers(0).Pads(0))
        Dim trace = r.Board.Traces(0)
        Assert.Equal("GND", trace.Name)
        ' A trace keeps an open profile with the polyline's WIDTH; its three points give two
        ' segments.
        Assert.Equal(0.25, trace.Shape.Extrusions(0).LineWidth)
        Assert.False(trace.Shape.Extrusions(0).ClosedProfile)
        Assert.Equal(2, trace.Shape.Extrusions(0).nLineSegments)
        Assert.Same(trace, layers(0).Traces(0))
        Dim area = r.Board.FilledAreas(0)
        Assert.Equal("POUR", area.Name)
        ' A filled area's outline becomes a solid extrusion, and each VOIDS polygon becomes a void
        ' extrusion after it.
        Assert.Equal({clsExtrusion.enmExtrudeType.Solid, clsExtrusion.enmExtrudeType.Void}, area.Shape.Extrusions.Select(Function(e) e.ExtrudeType))
        ' BOTTOM is index 2, after TOP and CORE.
        Assert.Equal(2, area.Shape.Extrusions(0).zMinLayer)
        Assert.Same(area, layers(2).FilledAreas(0))
        Assert.False(r.ErrorEncountered)

        ' A LAYER that the stack does not hold, and the entities after it that name none, stay on
        ' the board.
        r = New IdfImport(IdfImport.BoardFile("PAD ( LAYER (INNER9) GEOMETRY ( CIRCLE ( RADIUS (0.5) ) ) )
    FILLED_AREA ( OUTLINE ( POLYGON ( XY_PTS (5.0, 5.0, 30.0, 5.0, 30.0, 30.0, 5.0, 5.0) ) ) )
    TRACE ( CURVE ( POLYLINE ( XY_PTS (0.0, 0.0, 1.0, 0.0) ) ) )"))
        ' A layer name the stack does not hold raises no warning at all.
        Assert.Empty(r.Messages())
        Assert.Equal({1, 1, 1}, {r.Board.nPads, r.Board.nFilledAreas, r.Board.nTraces})
    End Sub

    <Fact>
    Public Sub Text_BecomesANoteOnTheBoard()
        ' ANNOTATION TEXT becomes a note that keeps its string, its XY_LOC and its HEIGHT.
        Dim r As New IdfImport(IdfImport.BoardFile("ANNOTATION ( ENTITIES ( TEXT ( TEXT_STRING (""Rev A"") XY_LOC (10.0, 70.0) HEIGHT (2.0) ) ) )"))
        Assert.Equal(1, r.Board.nNotes)
        Dim note = r.Board.Notes(0)
        Assert.Equal("Rev A", note.Text)
        Assert.Equal({10.0, 70.0, 2.0}, {note.Xpos, note.Ypos, note.Height})
    End Sub

    <Fact>
    Public Sub ReferenceShapes_ReplaceTheOutlinesThatReferToThem()
        ' An OUTLINE or GEOMETRY that holds only an entity ID takes the REF_ENTITIES shape with
        ' that ID. An entity that no outline refers to, here #52, gives a warning naming its ID.
        Dim r As New IdfImport(IdfImport.BoardFile("HOLE ( TYPE (PTH) OUTLINE (#50) XY_LOC (20.0, 20.0) ) PAD ( GEOMETRY ( REF_ENTITY (#51) ) )",
            Sections:="REF_ENTITIES ( CIRCLE ( ENTITY_ID (#50) XY_LOC (0.0, 0.0) RADIUS (1.0) )
  POLYGON ( ENTITY_ID (#51) XY_PTS (-1.0, -1.0, 1.0, -1.0, 1.0, 1.0, -1.0, -1.0) ) CIRCLE ( ENTITY_ID (#52) RADIUS (3.0) ) )"))
        Dim holeShape = r.Board.PlatedHoles(0).Shape.Extrusions(0)
        Assert.Equal("#50", holeShape.Identifier)
        ' The RADIUS of 1.0 on #50 gives a Diameter of 2.0, and the extrusion keeps #50 as its
        ' Identifier.
        Assert.Equal(2.0, holeShape.LineSegments(0).Diameter)
        Dim padShape = r.Board.Pads(0).Shape.Extrusions(0)
        Assert.Equal("#51", padShape.Identifier)
        Assert.Equal(3, padShape.nLineSegments)
        Assert.Equal({"MissingRefExtrusion Warning #52"}, r.Messages())
    End Sub

    <Fact>
    Public Sub Messages_TellWhatWentWrong()
        ' The import is called directly, without the IdfImport helper, because there is no file to
        ' write.
        Dim ErrorEncountered As Boolean
        Dim Errors As clsImportError() = Nothing
        Dim model = New clsIDF4UDT().IDF4FiletoUDT(IO.Path.Combine(IO.Path.GetTempPath(), "no-such-board.idf"), ErrorEncountered, Errors)
        Assert.True(ErrorEncountered)
        ' A missing file gives two messages in this order, file not found and then no extrusions.
        ' It sets ErrorEncountered and adds no board.
        Assert.Equal({clsImportError.enumCodes.IDFBoardFileNotFound, clsImportError.enumCodes.NoExtrusions}, Errors.Select(Function(e) e.ErrorCode))
        Assert.Equal(0, model.objECAD.nBoards)

        ' A board part with no SHAPE gives a single error with empty text.
        Assert.Equal({"NoExtrusions Error "}, New IdfImport("PARTS ( BOARD_PART ( PART_NAME (B) ) )").Messages())

        ' An unknown entry inside ASSEMBLIES is only a warning that names ASSEMBLIES, yet it still
        ' sets ErrorEncountered.
        Dim r As New IdfImport(IdfImport.BoardFile("", Sections:="ASSEMBLIES ( SUBASSEMBLY (S1) )"))
        Assert.True(r.ErrorEncountered)
        Assert.Equal({"SpecificTextSection Warning ASSEMBLIES"}, r.Messages())

        ' A BOARD_PART_INSTANCE whose XY_LOC holds one value gives a board import error. The board
        ' slot is counted but holds Nothing, while the three-layer stack built before it stays.
        r = New IdfImport(IdfImport.BoardFile("") & "ASSEMBLIES ( BOARD_ASSEMBLY ( BOARD_INST ( BOARD_PART_INSTANCE ( PART_NAME (BRD) XY_LOC (5.0) ) ) ) )")
        Assert.Equal({"BoardImportError Error "}, r.Messages())
        Assert.Equal(1, r.Model.objECAD.nBoards)
        Assert.Null(r.Board)
        Assert.Equal(3, r.Model.objECAD.nLayers)
    End Sub
End Class

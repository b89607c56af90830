Imports cwUDTDEF

''' <summary>
''' Per-import state is held in fields rather than locals: the error list, the two reference
''' counters, the unit factor and the hole counter. Because these fields outlive a call, running two
''' imports on the same instance shares some of this state between them.
''' </summary>
Public Class clsIDF4UDT
    ''' <summary>
    ''' The list of import problems grows by one slot on each AddError call. It stays Nothing until
    ''' the first error is recorded, and that Nothing is what the caller receives in ErrorInfo when
    ''' an import on a fresh instance raises nothing.
    ''' </summary>
    Dim objErrors As clsImportError()
    ''' <summary>
    ''' This is the number of filled slots in objErrors. AddError writes at this index before it
    ''' increments the count, so once any error exists the count equals the array length.
    ''' </summary>
    Dim ErrorCount As Integer = 0
    ''' <summary>
    ''' AddError sets this flag for warnings and errors alike. It is cleared at the start of each
    ''' import and copied to the ErrorEncountered argument in the Finally block, so a single warning
    ''' is enough to make the caller see ErrorEncountered as True.
    ''' </summary>
    Dim lErrorEncountered As Boolean = False
    ''' <summary>
    ''' This counts the component instances gathered from ASSEMBLIES into the RefInst array.
    ''' AddRefComponentInstance keeps it equal to that array's length, and MatchComponentInstances
    ''' loops over exactly this many entries. It is reset at the start of each import.
    ''' </summary>
    Private nRefInstances As Integer
    ''' <summary>
    ''' This counts the REF_ENTITIES shapes held in the RefExtrude array. AddRefExtrusion keeps it
    ''' equal to the array length, and MatchReferencedEntities walks exactly this many entries. It
    ''' is reset at the start of each import.
    ''' </summary>
    Private nRefEntities As Integer
    ''' <summary>
    ''' Holds the whole board file text, read in one go. All parsing works on this string and on
    ''' substrings that GetSectionText cuts from it.
    ''' </summary>
    Private strFile As String = ""
    ''' <summary>
    ''' This is the next number for automatic hole names such as "Hole 1" and "Hole 2". It advances
    ''' only when such a name is generated, and no import resets it, so numbering continues on a
    ''' reused instance.
    ''' </summary>
    Private HoleCount As Integer = 1
    ''' <summary>
    ''' Each length is multiplied by this value at the moment it is read. A value parsed before
    ''' DEFAULT_UNITS therefore uses whatever factor is in force at that time. For example, 0.1 read
    ''' in an INCH file becomes 2.54. If a file has no DEFAULT_UNITS entry, the value left by an
    ''' earlier import on this instance remains in force.
    ''' </summary>
    Private ConvFactor As Double = 1                    'Assume units already in MM, So multplication factor of 1 in orginal units.
    ''' <summary>
    ''' Holds the decimal separator of the current culture and is refreshed at the start of each
    ''' import. StrToDbl swaps the other separator for this one before it converts a number.
    ''' </summary>
    Dim DecDel As String = "."
    Private Const UnitsThou As Double = 0.0254              'Thou units in MM

    ''' <summary>
    ''' Imports one board file and returns a clsECADRevisions on every path, including after a
    ''' failure. ErrorEncountered and ErrorInfo are written in the Finally block, so the caller
    ''' always receives them. The parse is a single pass over the top-level sections in file order,
    ''' and deeper levels are split by GetSectionText only when needed. Each nesting depth has its
    ''' own pair of name and text arrays, shared by every branch at that depth. Splitting into an
    ''' outer depth's arrays inside that depth's loop would replace the data the loop is still
    ''' walking.
    ''' </summary>
    Public Function IDF4FiletoUDT(ByVal BrdNameIn As String, ByRef ErrorEncountered As Boolean, ByRef ErrorInfo As clsImportError()) As clsECADRevisions
        ' The model is created before the Try block, so both the Catch and the Finally blocks can
        ' still return it.
        Dim objECADin As New clsECADRevisions  'Create a new ECAD Library Structure
        Dim objBoard As clsBoard = Nothing
        Dim objLayer As clsLayer = Nothing
        Dim objComp As clsComponent = Nothing
        Dim objInst As clsInstance
        Dim objKeepout As clsKeepout
        Dim objPin As clsPin
        Dim objHole As clsHole
        Dim objTrace As clsTrace
        Dim objPad As clsPad
        Dim objFillArea As clsFilledArea
        Dim objExt As clsExtrusion = Nothing
        ' These side arrays hold ASSEMBLIES instances and REF_ENTITIES shapes. They stay Nothing
        ' until their first entry, and their filled lengths are tracked by nRefInstances and
        ' nRefEntities.
        Dim RefInst() As clsInstance = Nothing
        Dim RefExtrude() As clsExtrusion = Nothing

        ' Each name and text pair serves one nesting depth of the file. GetSectionText replaces
        ' both arrays on every call and never appends to them.
        Dim SectionNames() As String = Nothing
        Dim SectionText() As String = Nothing
        Dim SectionTextEntries() As String = Nothing
        Dim SectionTextRecords() As String = Nothing
        Dim SubSectionTextEntries() As String = Nothing
        Dim SubSectionTextRecords() As String = Nothing
        Dim BoardSectionNames() As String = Nothing
        Dim BoardSectionText() As String = Nothing
        Dim EntitySectionNames() As String = Nothing
        Dim EntitySectionText() As String = Nothing
        Dim FieldSectionNames() As String = Nothing
        Dim FieldSectionText() As String = Nothing
        ' This array is reused for every numeric list. After GetRecordsAsDouble it holds at least
        ' one value, but it may hold fewer values than a caller indexes.
        Dim ExtPoints() As Double
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        ' Pin extrusions run from 0 down to minus this value. It is used as it stands and is not
        ' scaled by ConvFactor, so it reads the same in inch and millimetre files.
        Dim DefaultPadThickness As Single = 2.0F
        ' This is the height given to the two mounting layers that the board TOP_HEIGHT branch
        ' places around the physical layer. It is not scaled by ConvFactor.
        Dim DefltMountZ As Double = 0.01
        ' Numbers the void extrusions made for CUTOUT outlines. It starts at 0 for each import, so
        ' the names read "Cutout 1", "Cutout 2" and so on.
        Dim CutoutsCount As Integer = 0

        Try
            ' Only these three values are reset here. The error list and count, HoleCount and
            ' ConvFactor carry over from any earlier call on this instance.
            lErrorEncountered = False
            nRefInstances = 0
            nRefEntities = 0
            ' The separator is read once per import, so every number in the file is converted with
            ' the separator of the culture that is active when the import starts.
            DecDel = DecimalSymbol()

            ' Dir returns an empty string when no file matches the path. In that case no section
            ' is parsed, and the matching and board checks after the If block still run, now on a
            ' model with nothing read into it.
            If Dir(BrdNameIn) = "" Then
                AddError(clsImportError.enumCodes.IDFBoardFileNotFound, clsImportError.enumSeverity.Error, 0, "")
            Else
                Using Reader As New IO.StreamReader(BrdNameIn)

                    ' The whole file is held in memory. GetSectionText then works on this string
                    ' and on substrings of it.
                    strFile = Reader.ReadToEnd
                    Reader.Close()
                End Using
                'Create new board Object and populate with constant values
                objECADin.SourceFormat = clsECADRevisions.eSourceFormat.IDF
                ' RemoveSuffix drops everything from the last dot onward, and NameOnly keeps what
                ' follows the last backslash. For example, dir\board.idf becomes board.
                objECADin.BoardName = NameOnly(RemoveSuffix(BrdNameIn))
                objECADin.ECADFilePath = BrdNameIn
                objECADin.ECADLibraryFilePath = ""
                ' Splits the file into top-level pairs of a name and its bracketed body. Names are
                ' compared in upper case below, so section keywords are case-insensitive. Sections
                ' with any other name are skipped without a warning.
                GetSectionText(strFile, SectionNames, SectionText)

                ' Sections are handled in file order, and several results depend on that order.
                ' DEFAULT_UNITS must precede the geometry for ConvFactor to apply to it. Within
                ' PARTS, the BOARD_PART entry must precede the components, and its PHY_LAYERS must
                ' precede its SHAPE for the board to get one extrusion per layer.
                For i = 0 To UBound(SectionNames)
                    Select Case SectionNames(i).ToUpper
                        Case "IDF_HEADER"
                            ' The header body splits into key and value pairs. Keys that are not
                            ' listed below are ignored without a warning, and VERSION is accepted
                            ' but not stored.
                            GetSectionText(SectionText(i), SectionTextEntries, SectionTextRecords)

                            For j = 0 To UBound(SectionTextEntries)
                                Select Case SectionTextEntries(j).ToUpper
                                    Case "VERSION"
                                        'Not Required
                                    Case "CREATION_DATE_TIME"
                                        objECADin.objECAD.CreationDate = SectionTextRecords(j)
                                    Case "OWNER_NAME"
                                        objECADin.objECAD.OwnerName = SectionTextRecords(j)
                                    Case "OWNER_PHONE"
                                        objECADin.objECAD.OwnerPhone = SectionTextRecords(j)
                                    Case "OWNER_EMAIL"
                                        objECADin.objECAD.OwnerEmail = SectionTextRecords(j)
                                    Case "SOURCE_APP_TYPE"
                                        ' An application type that is not recognised falls back to
                                        ' eNotSpecified rather than failing the import.
                                        Select Case SectionTextRecords(j).ToUpper
                                            Case "MCAD"
                                                objECADin.SourceAppType = clsECADRevisions.AppType.eMCAD
                                            Case "MCAE"
                                                objECADin.SourceAppType = clsECADRevisions.AppType.eMentorCAE
                                            Case "DWG"
                                                objECADin.SourceAppType = clsECADRevisions.AppType.eDWG
                                            Case "MFG"
                                                objECADin.SourceAppType = clsECADRevisions.AppType.eMFG
                                            Case Else
                                                objECADin.SourceAppType = clsECADRevisions.AppType.eNotSpecified
                                        End Select
                                    Case "SOURCE_APP_VENDOR"
                                        objECADin.SourceAppVendor = SectionTextRecords(j)
                                    Case "SOURCE_APP_NAME"
                                        objECADin.SourceAppName = SectionTextRecords(j)
                                    Case "SOURCE_APP_VERSION"
                                        objECADin.SourceAppVersion = SectionTextRecords(j)
                                    Case "IDF_TX_NAME"
                                        objECADin.IDF_Tx_Name = SectionTextRecords(j)
                                    Case "IDF_TX_VERSION"
                                        objECADin.IDF_Tx_Version = SectionTextRecords(j)
                                    Case "DEFAULT_UNITS"
                                        ' Any value other than INCH, compared case-insensitively,
                                        ' selects millimetres with a factor of 1.
                                        If SectionTextRecords(j).ToUpper = "INCH" Then
                                            objECADin.Units = clsECADRevisions.IDFUnits.Inch
                                            ' One inch is 25.4 millimetres, so a coordinate of 2.5
                                            ' in an INCH file is stored as 63.5.
                                            ConvFactor = 25.4
                                        Else
                                            objECADin.Units = clsECADRevisions.IDFUnits.MM
                                            ConvFactor = 1
                                        End If
                                    Case "MIN_RES"
                                        ' MIN_RES is stored exactly as parsed and is not
                                        ' multiplied by ConvFactor, unlike the coordinates.
                                        objECADin.objECAD.MinRes = StrToDbl(SectionTextRecords(j))
                                    Case "NOTES"
                                        objECADin.Comment = SectionTextRecords(j)
                                End Select
                            Next
                        Case "ASSEMBLIES"
                            ' ASSEMBLIES only records placement data. Each part instance is kept
                            ' in RefInst and is matched by name to a board or component after the
                            ' whole file has been read. PARTS may therefore appear before or after
                            ' this section.
                            GetSectionText(SectionText(i), SectionTextEntries, SectionTextRecords)

                            For j = 0 To UBound(SectionTextEntries)
                                Select Case SectionTextEntries(j).ToUpper
                                    Case "BOARD_ASSEMBLY"
                                        ' Each BOARD_ASSEMBLY body is split again. BOARD_INST and
                                        ' COMP_INSTS are the only keys that produce instances. The
                                        ' other listed keys are accepted without effect, and
                                        ' unlisted keys are skipped silently at this level.
                                        GetSectionText(SectionTextRecords(j), SubSectionTextEntries, SubSectionTextRecords)

                                        For k = 0 To UBound(SubSectionTextEntries)
                                            Select Case SubSectionTextEntries(k).ToUpper
                                                Case "ENTITY_ID", "ENTITY-ID" 'Not Required
                                                Case "ASSY_NAME" 'Not Required
                                                Case "PART_NUMBER" 'Not Required
                                                Case "UNITS" 'Not Required
                                                Case "TYPE" 'Not Required
                                                Case "VARIANTS" 'Not Required
                                                Case "BOARD_INST"
                                                    GetSectionText(SubSectionTextRecords(k), BoardSectionNames, BoardSectionText)

                                                    ' Entries under BOARD_INST other than
                                                    ' BOARD_PART_INSTANCE add a warning and are skipped.
                                                    For l = 0 To UBound(BoardSectionNames)
                                                        Select Case BoardSectionNames(l).ToUpper
                                                            Case "BOARD_PART_INSTANCE"
                                                                ' The instance is added to RefInst before its keys
                                                                ' are read. It is attached to the model later by
                                                                ' MatchComponentInstances, using the PART_NAME value
                                                                ' stored below.
                                                                objInst = AddRefComponentInstance(RefInst)
                                                                GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                                For m = 0 To UBound(EntitySectionNames)
                                                                    Select Case EntitySectionNames(m).ToUpper
                                                                        Case "ENTITY_ID", "ENTITY-ID"
                                                                            objInst.ID = EntitySectionText(m)
                                                                        Case "PART_NAME"
                                                                            ' PART_NAME becomes the matching key.
                                                                            ' MatchComponentInstances compares it in upper case
                                                                            ' with board and component names, which were cleaned
                                                                            ' of double quotes by the same helper, so quoting
                                                                            ' does not stop a match.
                                                                            objInst.AssociatedCADFeature = RemoveInvalidNameChars(EntitySectionText(m))
                                                                        Case "PART_NUMBER"
                                                                            objInst.PartNumber = EntitySectionText(m)
                                                                        Case "REFDES"
                                                                            ' UNASSIGNED, in any case, leaves the reference
                                                                            ' designator empty. Any other value is stored in
                                                                            ' upper case with its double quotes removed.
                                                                            If EntitySectionText(m).ToUpper = "UNASSIGNED" Then
                                                                                objInst.RefDes = ""
                                                                            Else
                                                                                objInst.RefDes = RemoveInvalidNameChars(EntitySectionText(m).ToUpper)
                                                                            End If
                                                                        Case "OLD_REFDES" 'Not Required
                                                                        Case "XY_LOC"
                                                                            ' XY_LOC needs at least two numbers. With only one
                                                                            ' value, ExtPoints has a single element, and reading
                                                                            ' ExtPoints(1) then throws into the Catch that
                                                                            ' covers the whole import.
                                                                            ExtPoints = GetRecordsAsDouble(EntitySectionText(m))
                                                                            objInst.Xpos = ExtPoints(0) * ConvFactor
                                                                            objInst.Ypos = ExtPoints(1) * ConvFactor
                                                                        Case "ROTATION"
                                                                            ' Rotation is stored as read. ConvFactor applies
                                                                            ' only to lengths and positions, not to angles.
                                                                            objInst.Rotation = StrToDbl(EntitySectionText(m))
                                                                        Case "PROPERTIES" 'Not Required
                                                                        Case Else
                                                                            AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "BOARD_PART_INSTANCE")
                                                                    End Select
                                                                Next
                                                            Case Else
                                                                AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "BOARD_PART_INSTANCE")
                                                        End Select
                                                    Next
                                                Case "COMP_INSTS"
                                                    ' COMP_INSTS carries the component placements, and
                                                    ' electrical and mechanical instances share one
                                                    ' handler. EMBEDDED, LAYER, LOCK, variants and
                                                    ' FOOTPRINT are accepted without effect.
                                                    GetSectionText(SubSectionTextRecords(k), BoardSectionNames, BoardSectionText)

                                                    For l = 0 To UBound(BoardSectionNames)
                                                        Select Case BoardSectionNames(l).ToUpper
                                                            Case "ELECTRICAL_PART_INSTANCE", "MECHANICAL_PART_INSTANCE"
                                                                objInst = AddRefComponentInstance(RefInst)
                                                                GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                                For m = 0 To UBound(EntitySectionNames)
                                                                    Select Case EntitySectionNames(m).ToUpper
                                                                        Case "ENTITY_ID", "ENTITY-ID"
                                                                            objInst.ID = EntitySectionText(m)
                                                                        Case "PART_NAME"
                                                                            objInst.AssociatedCADFeature = RemoveInvalidNameChars(EntitySectionText(m))
                                                                        Case "PART_NUMBER"
                                                                            objInst.PartNumber = RemoveInvalidNameChars(EntitySectionText(m))
                                                                        Case "IN_BOM" 'Do not set must ensure set in define component
                                                                        Case "REFDES"
                                                                            If EntitySectionText(m).ToUpper = "UNASSIGNED" Then
                                                                                objInst.RefDes = ""
                                                                            Else
                                                                                objInst.RefDes = RemoveInvalidNameChars(EntitySectionText(m).ToUpper)
                                                                            End If
                                                                        Case "OLD_REFDES"
                                                                        Case "LOCK"
                                                                        Case "XY_LOC"
                                                                            ExtPoints = GetRecordsAsDouble(EntitySectionText(m))
                                                                            objInst.Xpos = ExtPoints(0) * ConvFactor
                                                                            objInst.Ypos = ExtPoints(1) * ConvFactor
                                                                        Case "SIDE"
                                                                            ' The side is matched case-insensitively. Any value
                                                                            ' other than TOP places the instance on the bottom.
                                                                            ' Layer is set to 1 whichever side is given.
                                                                            If EntitySectionText(m).ToUpper = "TOP" Or EntitySectionText(m).ToUpper = """TOP""" Then
                                                                                objInst.OnTop = True
                                                                            Else
                                                                                objInst.OnTop = False
                                                                            End If
                                                                            objInst.Layer = 1
                                                                        Case "EMBEDDED"
                                                                            If BoardSectionNames(l).ToUpper = "ELECTRICAL_PART_INSTANCE" Then
                                                                                'Not Required
                                                                            End If
                                                                        Case "ROTATION"
                                                                            objInst.Rotation = StrToDbl(EntitySectionText(m))
                                                                        Case "LAYER"
                                                                        Case "MNT_OFFSET"
                                                                            ' MNT_OFFSET becomes the instance's Z position,
                                                                            ' scaled like every other length.
                                                                            objInst.Zpos = StrToDbl(EntitySectionText(m)) * ConvFactor
                                                                        Case "VARIANT_USE"
                                                                        Case "VARIANTS"
                                                                        Case "FOOTPRINT"
                                                                        Case "PROPERTIES" 'Not Required
                                                                        Case Else
                                                                            AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "ELECTRICAL/MECHANICAL_PART_INSTANCE")
                                                                    End Select
                                                                Next
                                                            Case Else
                                                                AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "BOARD_INSTANCE")
                                                        End Select
                                                    Next
                                                Case "SUBLAYOUTS" 'Not Required
                                                Case "PROPERTIES" 'Not Required
                                            End Select
                                        Next
                                    Case "PANEL_ASSEMBLY"
                                    Case Else
                                        AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "ASSEMBLIES")
                                End Select
                            Next
                        Case "PARTS"
                            ' Each PARTS entry is one board, electrical part or mechanical part.
                            ' The part object is created first, and every sub-key below writes to
                            ' it through objBoard or objComp, chosen by the kind of the entry.
                            GetSectionText(SectionText(i), SectionTextEntries, SectionTextRecords)

                            For j = 0 To UBound(SectionTextEntries)
                                Select Case SectionTextEntries(j).ToUpper
                                    Case "BOARD_PART"
                                        ' Creates the board and its single instance. Note that
                                        ' components, keepouts, notes and outline lookups further
                                        ' down address the board through Boards(0), while features
                                        ' use objBoard.
                                        objBoard = objECADin.objECAD.AddBoard()
                                        objBoard.AddInstance()
                                    Case "ELECTRICAL_PART"
                                        ' Components are added to Boards(0), so a BOARD_PART entry
                                        ' must come earlier in PARTS than any electrical or
                                        ' mechanical part.
                                        objComp = objECADin.objECAD.Boards(0).AddComponent
                                    Case "MECHANICAL_PART"
                                        objComp = objECADin.objECAD.Boards(0).AddComponent
                                End Select

                                ' These are the sub-keys of the current part. Keys with no branch
                                ' of their own fall to the Case Else at the end, which adds a
                                ' warning naming the part kind.
                                GetSectionText(SectionTextRecords(j), SubSectionTextEntries, SubSectionTextRecords)

                                For k = 0 To UBound(SubSectionTextEntries)
                                    Select Case SubSectionTextEntries(k).ToUpper
                                        Case "ENTITY_ID", "ENTITY-ID"
                                            If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                objBoard.ID = SubSectionTextRecords(k)
                                            Else
                                                objComp.ID = SubSectionTextRecords(k)
                                            End If
                                        Case "PART_NAME"
                                            If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                ' The part number starts as the cleaned name. A
                                                ' PART_NUMBER inside PROPERTIES replaces it only if
                                                ' that sub-key comes after PART_NAME in the part.
                                                objBoard.Name = RemoveInvalidNameChars(SubSectionTextRecords(k))
                                                objBoard.PartNumber = objBoard.Name
                                            Else
                                                objComp.Name = RemoveInvalidNameChars(SubSectionTextRecords(k))
                                                objComp.PartNumber = objComp.Name
                                            End If
                                        Case "UNITS"
                                            ' Per-part units are read but change nothing. Every
                                            ' length in the file is scaled by the single
                                            ' ConvFactor taken from the header.
                                            Select Case SubSectionTextRecords(k).ToUpper
                                                Case "INCH"
                                                Case "MM"
                                                Case Else
                                                    If objECADin.Units = clsECADRevisions.IDFUnits.MM Then
                                                        'Do Nothing
                                                    Else
                                                    End If
                                            End Select
                                        Case "TYPE"
                                            'Not required

                                        Case "MNT_SHAPE", "SHAPE"
                                            ' A part shape may hold CAVITY, CUTOUT and EXTRUSION
                                            ' bodies, and only EXTRUSION builds geometry here.
                                            ' Shape-level cutouts are ignored, unlike the CUTOUT
                                            ' entries under FEATURES.
                                            GetSectionText(SubSectionTextRecords(k), BoardSectionNames, BoardSectionText)

                                            For l = 0 To UBound(BoardSectionNames)
                                                Select Case BoardSectionNames(l).ToUpper
                                                    Case "CAVITY" 'No Action Required
                                                    Case "CUTOUT" 'No Action Required
                                                    Case "EXTRUSION"
                                                        If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                            ' With no layers defined yet, the board gets a
                                                            ' single extrusion named from the language table. If
                                                            ' an earlier PHY_LAYERS has defined layers, the
                                                            ' board instead gets one extrusion for each layer of
                                                            ' type ePhysical, each bounded by its own layer's
                                                            ' top and bottom. Either way, objExt is left
                                                            ' pointing at the last extrusion created.
                                                            If objECADin.objECAD.nLayers = 0 Then
                                                                objExt = objBoard.Shape.AddExtrusion
                                                                objExt.Name = cwLanguage.clsLanguage.langStr(939)
                                                            Else
                                                                For LayerCounter As Integer = 0 To objECADin.objECAD.nLayers - 1
                                                                    If objECADin.objECAD.Layers(LayerCounter).type = clsLayer.layerType.ePhysical Then
                                                                        objExt = objBoard.Shape.AddExtrusion
                                                                        objExt.Name = objECADin.objECAD.Layers(LayerCounter).name
                                                                        objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                        objExt.zMaxLayer = LayerCounter
                                                                        objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                        objExt.zMinLayer = LayerCounter
                                                                    End If
                                                                Next
                                                            End If
                                                        Else
                                                            ' Each component gets a single extrusion whose Z
                                                            ' range comes from the TOP_HEIGHT and BOT_HEIGHT
                                                            ' values below.
                                                            objExt = objComp.Shape.AddExtrusion
                                                        End If
                                                        'Update the extrusion object properties.
                                                        GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                        For m = 0 To UBound(EntitySectionNames)
                                                            Select Case EntitySectionNames(m).ToUpper
                                                                Case "ENTITY_ID", "ENTITY-ID"
                                                                Case "FEATURE_ID"
                                                                Case "LOCK"
                                                                ' For the board, TOP_HEIGHT is used only when no
                                                                ' layers exist. It then builds a three-layer stack
                                                                ' of mounting, physical and mounting layers and ties
                                                                ' the extrusion to the middle one. For example,
                                                                ' TOP_HEIGHT 1.6 in a millimetre file gives layer
                                                                ' heights of 0.01, 1.6 and 0.01. When layers already
                                                                ' exist, the value is ignored.
                                                                Case "TOP_HEIGHT"
                                                                    If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                                        If objECADin.objECAD.nLayers = 0 Then
                                                                            objLayer = objECADin.objECAD.AddLayer()
                                                                            objLayer.type = clsLayer.layerType.eMounting
                                                                            ' Each new layer is named from the language table
                                                                            ' followed by the layer count at that moment, so the
                                                                            ' three names differ only in their number.
                                                                            objLayer.name = cwLanguage.clsLanguage.langStr(1501) & " " & objECADin.objECAD.nLayers
                                                                            objLayer.height = DefltMountZ
                                                                            objLayer = objECADin.objECAD.AddLayer()
                                                                            objLayer.type = clsLayer.layerType.ePhysical
                                                                            objLayer.name = cwLanguage.clsLanguage.langStr(1501) & " " & objECADin.objECAD.nLayers
                                                                            objLayer.height = StrToDbl(EntitySectionText(m)) * ConvFactor
                                                                            objLayer = objECADin.objECAD.AddLayer()
                                                                            objLayer.type = clsLayer.layerType.eMounting
                                                                            objLayer.name = cwLanguage.clsLanguage.langStr(1501) & " " & objECADin.objECAD.nLayers
                                                                            objLayer.height = DefltMountZ
                                                                            objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                            ' Index 1 is the physical layer just added, because
                                                                            ' the stack was empty when this branch began.
                                                                            objExt.zMaxLayer = 1
                                                                            objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                            objExt.zMinLayer = 1
                                                                        End If
                                                                    Else
                                                                        ' For components, TOP_HEIGHT and BOT_HEIGHT set the
                                                                        ' absolute Z range directly, scaled by ConvFactor.
                                                                        ' For example, 0.25 in an INCH file gives 6.35. For
                                                                        ' the board, BOT_HEIGHT is ignored.
                                                                        objExt.zMax = StrToDbl(EntitySectionText(m)) * ConvFactor
                                                                    End If
                                                                Case "BOT_HEIGHT"
                                                                    If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                                    Else
                                                                        objExt.zMin = StrToDbl(EntitySectionText(m)) * ConvFactor
                                                                    End If
                                                                Case "OUTLINE"
                                                                    GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                    For n = 0 To UBound(FieldSectionNames)
                                                                        Select Case FieldSectionNames(n).ToUpper
                                                                            Case "POLYGON"
                                                                                ' A board polygon is copied onto every extrusion of
                                                                                ' Boards(0), so each physical-layer extrusion
                                                                                ' receives the same outline segments. A component
                                                                                ' polygon goes only to that component's own
                                                                                ' extrusion.
                                                                                If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                                                    For Counter As Integer = 0 To objECADin.objECAD.Boards(0).Shape.nExtrusions - 1
                                                                                        Process_Polygon_Or_Polyline(objECADin.objECAD, objECADin.objECAD.Boards(0).Shape.Extrusions(Counter), False, FieldSectionText(n), True)
                                                                                    Next
                                                                                Else
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                End If
                                                                            ' Circle and REF_ENTITY outlines are accepted here
                                                                            ' without building any geometry.
                                                                            Case "CIRCLE"
                                                                            Case "POLYCURVE_AREA"
                                                                                If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                                                    For Counter As Integer = 0 To objECADin.objECAD.Boards(0).Shape.nExtrusions - 1
                                                                                        ' The same rule applies as for polygons: a board
                                                                                        ' polycurve area is copied onto every board
                                                                                        ' extrusion, and a component's goes only to its own
                                                                                        ' extrusion.
                                                                                        Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objECADin.objECAD.Boards(0).Shape.Extrusions(Counter), True, FieldSectionText(n), True)
                                                                                    Next
                                                                                Else
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                End If
                                                                            Case "REF_ENTITY"
                                                                        End Select
                                                                    Next
                                                                Case "PROPERTIES" 'Not Required
                                                            End Select
                                                        Next

                                                        If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                            If objExt.zMax > 0 Then
                                                            Else
                                                            End If
                                                            If objExt.zMin <> 0 Then
                                                            Else
                                                            End If
                                                        Else
                                                        End If
                                                End Select
                                            Next
                                        Case "PHY_LAYERS"
                                            ' Each PHYSICAL_LAYER appends a layer, named from the
                                            ' language table and the layer count until LAYER_NAME
                                            ' replaces that name. The layer name is the key that
                                            ' later LAYER entries of filled areas, pads and traces
                                            ' look up.
                                            GetSectionText(SubSectionTextRecords(k), BoardSectionNames, BoardSectionText)

                                            For l = 0 To UBound(BoardSectionNames)
                                                Select Case BoardSectionNames(l).ToUpper
                                                    Case "PHYSICAL_LAYER"
                                                        GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)
                                                        Dim objPhysLayer As clsLayer = objECADin.objECAD.AddLayer
                                                        objPhysLayer.name = cwLanguage.clsLanguage.langStr(1501) & " " & objECADin.objECAD.nLayers

                                                        For m = 0 To UBound(EntitySectionNames)
                                                            Select Case EntitySectionNames(m).ToUpper
                                                                Case "ENTITY_ID", "ENTITY-ID"
                                                                Case "LAYER_NAME"
                                                                    objPhysLayer.name = EntitySectionText(m)
                                                                Case "TYPE"
                                                                    ' CONDUCTIVE maps to eMounting and DIELECTRIC maps
                                                                    ' to ePhysical. Only ePhysical layers receive a
                                                                    ' board extrusion in the SHAPE branch, so a stack
                                                                    ' gets one board extrusion per dielectric layer. Any
                                                                    ' other type maps to eNull.
                                                                    Select Case EntitySectionText(m).ToUpper
                                                                        Case "CONDUCTIVE"
                                                                            objPhysLayer.type = clsLayer.layerType.eMounting
                                                                        Case "DIELECTRIC"
                                                                            objPhysLayer.type = clsLayer.layerType.ePhysical
                                                                        Case Else
                                                                            objPhysLayer.type = clsLayer.layerType.eNull
                                                                    End Select
                                                                Case "POSITION"
                                                                    ' POSITION is parsed as a double and converted with
                                                                    ' CInt. CInt rounds to the nearest integer and sends
                                                                    ' halves to the even neighbour, so 2.5 becomes 2 and
                                                                    ' 3.5 becomes 4.
                                                                    objPhysLayer.number = CInt(StrToDbl(EntitySectionText(m)))
                                                                Case "THICKNESS"
                                                                    ' The thickness becomes the layer height, scaled
                                                                    ' like every other length.
                                                                    objPhysLayer.height = StrToDbl(EntitySectionText(m)) * ConvFactor
                                                                Case "MATERIAL"
                                                                    objPhysLayer.material = EntitySectionText(m)
                                                                Case "PROPERTIES"
                                                                    'Not Required
                                                            End Select
                                                        Next
                                                End Select
                                            Next
                                        Case "OPP_SHAPE"
                                            If SectionTextEntries(j).ToUpper = "ELECTRICAL_PART" Or SectionTextEntries(j).ToUpper = "MECHANICAL_PART" Then
                                            Else
                                            End If
                                        Case "PINS"
                                            ' Pins are read only for electrical parts. A PINS key
                                            ' on any other kind of part is ignored without a
                                            ' warning.
                                            If SectionTextEntries(j).ToUpper = "ELECTRICAL_PART" Then
                                                GetSectionText(SubSectionTextRecords(k), BoardSectionNames, BoardSectionText)

                                                For l = 0 To UBound(BoardSectionNames)
                                                    Select Case BoardSectionNames(l).ToUpper
                                                        Case "PIN"
                                                            ' Each PIN entry adds a pin to the current component
                                                            ' before its keys are read, so an empty entry still
                                                            ' leaves a pin behind.
                                                            objPin = objComp.AddPin
                                                            GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                            For m = 0 To UBound(EntitySectionNames)
                                                                Select Case EntitySectionNames(m).ToUpper
                                                                    Case "ENTITY_ID", "ENTITY-ID"
                                                                        objPin.ID = EntitySectionText(m)
                                                                    Case "PIN_ID"
                                                                        objPin.Name = RemoveInvalidNameChars(EntitySectionText(m))
                                                                    Case "TYPE"
                                                                        Select Case EntitySectionText(m).ToUpper
                                                                            Case "BLIND"
                                                                                objPin.PinType = clsPin.enmPinType.Blind
                                                                            Case "SURFACE"
                                                                                objPin.PinType = clsPin.enmPinType.Surface
                                                                            Case "THRU"
                                                                                objPin.PinType = clsPin.enmPinType.Thru
                                                                            Case Else
                                                                                objPin.PinType = clsPin.enmPinType.NotSpecified
                                                                        End Select
                                                                    Case "XY_LOC"
                                                                        ExtPoints = GetRecordsAsDouble(EntitySectionText(m))
                                                                        ' The pin shape stays at the origin, and its
                                                                        ' location is carried by a circle segment centred at
                                                                        ' XY_LOC with a fixed diameter of 0.5 that is not
                                                                        ' scaled. The extrusion runs from 0 down to minus
                                                                        ' DefaultPadThickness. A pin with no XY_LOC gets no
                                                                        ' geometry at all.
                                                                        objPin.Shape.Xpos = 0
                                                                        objPin.Shape.Ypos = 0
                                                                        objExt = objPin.Shape.AddExtrusion()
                                                                        objExt.zMax = -DefaultPadThickness
                                                                        objExt.zMin = 0

                                                                        With objExt.AddLineSegment(0)
                                                                            .segType = clsLineSegment.enumsegType.eCircle
                                                                            .x1 = ExtPoints(0) * ConvFactor
                                                                            .y1 = ExtPoints(1) * ConvFactor
                                                                            .Diameter = 0.5   'MWO-606. Arbitrary value set as no data available in IDF v3.0 file.
                                                                        End With
                                                                    Case "PROPERTIES"
                                                                    Case Else
                                                                        AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "PIN")
                                                                End Select
                                                            Next
                                                    End Select
                                                Next
                                            End If
                                        Case "PIN_MATERIAL"
                                            If SectionTextEntries(j).ToUpper = "ELECTRICAL_PART" Then
                                            Else
                                            End If
                                        Case "MATERIAL"
                                            If SectionTextEntries(j).ToUpper = "MECHANICAL_PART" Or SectionTextEntries(j).ToUpper = "BOARD_PART" Then

                                            Else
                                            End If
                                        Case "COMP_MATERIAL"
                                            If SectionTextEntries(j).ToUpper = "ELECTRICAL_PART" Then
                                            Else
                                            End If
                                        Case "ANNOS"
                                            If SectionTextEntries(j).ToUpper = "ELECTRICAL_PART" Or SectionTextEntries(j).ToUpper = "MECHANICAL_PART" Then
                                            Else
                                            End If
                                        Case "PROPERTIES"
                                            GetSectionText(SubSectionTextRecords(k), BoardSectionNames, BoardSectionText)

                                            For l = 0 To UBound(BoardSectionNames)
                                                ' Only PART_NUMBER is taken from part properties,
                                                ' and it replaces the number copied from PART_NAME.
                                                ' All other property names are ignored.
                                                If BoardSectionNames(l).ToUpper = "PART_NUMBER" Then
                                                    If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                        objBoard.PartNumber = BoardSectionText(l)
                                                    Else
                                                        objComp.PartNumber = BoardSectionText(l)
                                                    End If
                                                End If
                                            Next
                                        Case "TH_MODEL"
                                            If SectionTextEntries(j).ToUpper = "ELECTRICAL_PART" Or SectionTextEntries(j).ToUpper = "MECHANICAL_PART" Then
                                            Else
                                            End If
                                        Case "FEATURES"
                                            ' Board features are read only for BOARD_PART. On
                                            ' other kinds of part, FEATURES is ignored.
                                            If SectionTextEntries(j).ToUpper = "BOARD_PART" Then
                                                GetSectionText(SubSectionTextRecords(k), BoardSectionNames, BoardSectionText)

                                                For l = 0 To UBound(BoardSectionNames)
                                                    Select Case BoardSectionNames(l).ToUpper
                                                        ' Annotations are reduced to their TEXT entities.
                                                        ' Process_Text turns each one into a note on
                                                        ' Boards(0); level, lock and properties are dropped.
                                                        Case "ANNOTATION"
                                                            GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                            For m = 0 To UBound(EntitySectionNames)
                                                                Select Case EntitySectionNames(m).ToUpper
                                                                    Case "ENTITY_ID", "ENTITY-ID"
                                                                    Case "FEATURE_ID"
                                                                    Case "LOCK"
                                                                    Case "LEVEL"
                                                                    Case "ENTITIES"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "TEXT"
                                                                                    Process_Text(objECADin.objECAD, FieldSectionText(n))
                                                                            End Select
                                                                        Next
                                                                    Case "PROPERTIES"
                                                                End Select
                                                            Next
                                                        Case "CAVITY"
                                                        Case "CUTOUT"
                                                            ' Each CUTOUT OUTLINE becomes one void extrusion on
                                                            ' the board, and all shapes of that outline go into
                                                            ' the same extrusion. Polygon and polycurve-area
                                                            ' shapes add segments to it. Any other shape kind
                                                            ' leaves it without segments and adds no warning.
                                                            GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                            For m = 0 To UBound(EntitySectionNames)
                                                                Select Case EntitySectionNames(m).ToUpper
                                                                    Case "ENTITY_ID", "ENTITY-ID"
                                                                    Case "FEATURE_ID"
                                                                    Case "LOCK"
                                                                    Case "OUTLINE"
                                                                        ' For every cutout create a new void extrusion.
                                                                        objExt = objBoard.Shape.AddExtrusion()
                                                                        objExt.ExtrudeType = clsExtrusion.enmExtrudeType.Void
                                                                        CutoutsCount += 1
                                                                        objExt.Name = "Cutout " & CutoutsCount
                                                                        'Process the coordinate data for each object.
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "POLYGON"
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                Case "POLYCURVE_AREA"
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                Case Else
                                                                            End Select
                                                                        Next
                                                                    Case "PROPERTIES"
                                                                End Select
                                                            Next
                                                        Case "FIGURE"
                                                        Case "FILLED_AREA"
                                                            'Add a new filled area to the Board.
                                                            objFillArea = objBoard.AddFilledArea
                                                            ' Filled areas are always placed on top. The default
                                                            ' name uses nFilledAreas as it reads right after the
                                                            ' area is added.
                                                            objFillArea.Shape.OnTop = True
                                                            'Set up the temporary object name. This may be overridden by a name property.
                                                            objFillArea.Name = "Filled Area " & objBoard.nFilledAreas
                                                            GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                            For m = 0 To UBound(EntitySectionNames)
                                                                Select Case EntitySectionNames(m).ToUpper
                                                                    Case "ENTITY_ID", "ENTITY-ID"
                                                                        objFillArea.ID = EntitySectionText(m)
                                                                    Case "FEATURE_ID" 'This is the Fill area name.
                                                                        ' An empty or UNASSIGNED FEATURE_ID keeps the
                                                                        ' generated name.
                                                                        If EntitySectionText(m) <> "" And EntitySectionText(m).ToUpper <> "UNASSIGNED" Then objFillArea.Name = EntitySectionText(m)
                                                                    Case "LOCK"
                                                                    Case "LAYER"
                                                                        ' objLayer is not cleared between entities, so a
                                                                        ' filled area, pad or trace without its own LAYER
                                                                        ' uses the layer of the last entity that had one.
                                                                        ' LAYER must come before OUTLINE, GEOMETRY or CURVE,
                                                                        ' because the layer index is read when each shape is
                                                                        ' built. With no such layer, the shape keeps index 0
                                                                        ' and the entity is on no layer, but on the board.
                                                                        objLayer = objECADin.objECAD.GetLayerByName(EntitySectionText(m))
                                                                    Case "OUTLINE"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "POLYGON"
                                                                                    ' Each outline shape becomes its own solid
                                                                                    ' extrusion, bounded by the bottom and top of
                                                                                    ' objLayer. The Process call may then overwrite
                                                                                    ' Identifier with the shape's own ENTITY_ID. The
                                                                                    ' area is handed to the layer once for each outline
                                                                                    ' shape.
                                                                                    objExt = objFillArea.Shape.AddExtrusion()
                                                                                    objExt.Identifier = cwLanguage.clsLanguage.langStr(956)
                                                                                    objExt.ExtrudeType = clsExtrusion.enmExtrudeType.Solid
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingFilledArea(objFillArea)
                                                                                Case "POLYCURVE_AREA"
                                                                                    objExt = objFillArea.Shape.AddExtrusion()
                                                                                    objExt.Identifier = "Filled Area"
                                                                                    objExt.ExtrudeType = clsExtrusion.enmExtrudeType.Solid
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingFilledArea(objFillArea)
                                                                                Case Else
                                                                                    AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "FILLED_AREA")
                                                                            End Select
                                                                        Next
                                                                    Case "VOIDS"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "POLYGON"
                                                                                    ' Voids become void extrusions in the same shape.
                                                                                    ' Unlike the outline extrusions, they get no layer
                                                                                    ' bounds, and void kinds other than polygon and
                                                                                    ' polycurve area are skipped silently.
                                                                                    objExt = objFillArea.Shape.AddExtrusion()
                                                                                    objExt.Identifier = "Filled Area Void"
                                                                                    objExt.ExtrudeType = clsExtrusion.enmExtrudeType.Void
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                Case "POLYCURVE_AREA"
                                                                                    objExt = objFillArea.Shape.AddExtrusion()
                                                                                    objExt.Identifier = "Filled Area Void"
                                                                                    objExt.ExtrudeType = clsExtrusion.enmExtrudeType.Void
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                Case Else
                                                                            End Select
                                                                        Next
                                                                    Case "NET_NAME"
                                                                    Case "PROPERTIES"
                                                                    Case Else
                                                                        AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "FILLED_AREA")
                                                                End Select
                                                            Next
                                                        Case "GRAPHIC"
                                                        Case "HOLE"
                                                            ' The hole is built detached from the board and is
                                                            ' attached only when its TYPE key is read, so a HOLE
                                                            ' without TYPE never reaches the board. From then
                                                            ' on, the code uses the object that AddExistingHole
                                                            ' returns.
                                                            objHole = New clsHole
                                                            GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                            For m = 0 To UBound(EntitySectionNames)
                                                                Select Case EntitySectionNames(m).ToUpper
                                                                    Case "ENTITY_ID", "ENTITY-ID"
                                                                        objHole.ID = EntitySectionText(m)
                                                                    Case "FEATURE_ID"
                                                                        If EntitySectionText(m).ToUpper = "UNASSIGNED" Then
                                                                            ' An UNASSIGNED name is replaced by the running
                                                                            ' number from HoleCount. The same counter feeds the
                                                                            ' fallback name after OUTLINE and is not reset
                                                                            ' between imports.
                                                                            objHole.Name = "Hole " & HoleCount
                                                                            HoleCount += 1
                                                                        Else
                                                                            objHole.Name = EntitySectionText(m)
                                                                        End If
                                                                    Case "LOCK"
                                                                    Case "TYPE"
                                                                        If EntitySectionText(m).ToUpper = "MOUNTING" Or EntitySectionText(m).ToUpper = "TOOLING" Or EntitySectionText(m).ToUpper = "UNSPECIFIED" _
                                                                        Or EntitySectionText(m).ToUpper = """MOUNTING""" Or EntitySectionText(m).ToUpper = """TOOLING""" Or EntitySectionText(m).ToUpper = """UNSPECIFIED""" Then
                                                                            ' The first argument is False for MOUNTING, TOOLING
                                                                            ' and UNSPECIFIED, compared case-insensitively, and
                                                                            ' True for any other type value.
                                                                            ' MatchReferencedEntities later searches the board's
                                                                            ' plated and non-plated hole lists separately.
                                                                            objHole = objBoard.AddExistingHole(False, objHole)
                                                                        Else
                                                                            objHole = objBoard.AddExistingHole(True, objHole)
                                                                        End If
                                                                    Case "ASSOC_PIN_ID"
                                                                    Case "SIDE"
                                                                    Case "SHAPE_TYPE" 'Not Required
                                                                    Case "OUTLINE"
                                                                        ' Each OUTLINE adds one void extrusion and fills it
                                                                        ' with every listed shape. A REF_ENTITY shape turns
                                                                        ' it into a placeholder that MatchReferencedEntities
                                                                        ' can swap for the shared shape, but only the hole's
                                                                        ' first extrusion is considered for that swap.
                                                                        objExt = objHole.Shape.AddExtrusion()
                                                                        objExt.ExtrudeType = clsExtrusion.enmExtrudeType.Void
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "POLYGON"
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                Case "CIRCLE"
                                                                                    Process_Circle(objExt, FieldSectionText(n))
                                                                                Case "POLYCURVE_AREA"
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                Case "REF_ENTITY"
                                                                                    Process_RefEntity(objExt, FieldSectionText(n))
                                                                            End Select
                                                                        Next
                                                                        ' A hole that reaches OUTLINE without a FEATURE_ID
                                                                        ' gets an automatic name here, taken from the same
                                                                        ' counter as UNASSIGNED names.
                                                                        If objHole.Name = "" Then
                                                                            objHole.Name = "Hole " & HoleCount
                                                                            HoleCount += 1
                                                                        End If
                                                                    Case "XY_LOC"
                                                                        ' The hole position is scaled like other
                                                                        ' coordinates. The adjustment below works on objExt,
                                                                        ' which is the extrusion created most recently
                                                                        ' anywhere in the import, so it affects this hole
                                                                        ' only when XY_LOC follows the hole's OUTLINE. For
                                                                        ' example, a lone circle centred at (5,5) with
                                                                        ' XY_LOC (5,5) moves to (0,0), relative to the hole.
                                                                        ExtPoints = GetRecordsAsDouble(EntitySectionText(m))
                                                                        objHole.Xpos = ExtPoints(0) * ConvFactor
                                                                        objHole.Ypos = ExtPoints(1) * ConvFactor

                                                                        'Handles Lack of Coordinate Origin in all CAD systems
                                                                        If objExt.nLineSegments() = 1 Then 'If only one entry in Polygon List and that value is the hole location, set to origin ie 0,0
                                                                            If objExt.LineSegments(0).x1 = objHole.Xpos And objExt.LineSegments(0).y1 = objHole.Ypos Then
                                                                                objExt.LineSegments(0).x1 = 0
                                                                                objExt.LineSegments(0).y1 = 0
                                                                            End If
                                                                        End If
                                                                    Case "ROTATION"
                                                                        objHole.Shape.Rotation = StrToDbl(EntitySectionText(m))
                                                                    Case "SPAN"
                                                                    Case "PROPERTIES"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "CUSTOM_NAME"
                                                                                    ' CUSTOM_NAME is the only hole property kept; every
                                                                                    ' other property is ignored.
                                                                                    objHole.customName = FieldSectionText(n)
                                                                            End Select
                                                                        Next
                                                                End Select
                                                            Next
                                                        Case "KEEPIN"
                                                            ' The keepin is attached to Boards(0) when its TYPE
                                                            ' is read, so it needs a TYPE key to reach the
                                                            ' model. COMP_ALL, COMP_GROUP and COMP_ROTATION
                                                            ' become placement keepins, and every other type
                                                            ' becomes a routing keepin. One instance is added
                                                            ' whichever type is given.
                                                            objKeepout = New clsKeepout
                                                            GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                            For m = 0 To UBound(EntitySectionNames)
                                                                Select Case EntitySectionNames(m).ToUpper
                                                                    Case "ENTITY_ID", "ENTITY-ID"
                                                                        objKeepout.ID = EntitySectionText(m)
                                                                    Case "FEATURE_ID"
                                                                        objKeepout.Name = EntitySectionText(m)
                                                                    Case "LOCK"
                                                                    Case "TYPE"
                                                                        Select Case EntitySectionText(m).ToUpper
                                                                            Case "COMP_ALL"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.PlaceKeepin
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                            Case "COMP_GROUP"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.PlaceKeepin
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                            Case "COMP_ROTATION"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.PlaceKeepin
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                            Case Else
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.RouteKeepin
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                        End Select
                                                                        objKeepout.AddInstance()
                                                                    Case "LAYERS"
                                                                    Case "OUTLINE"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "CIRCLE"
                                                                                    ' Each outline shape gets its own extrusion on the
                                                                                    ' keepin. Shape kinds that are not supported add a
                                                                                    ' warning tagged KEEPIN.
                                                                                    objExt = objKeepout.Shape.AddExtrusion()
                                                                                    Process_Circle(objExt, FieldSectionText(n))
                                                                                Case "POLYCURVE_AREA"
                                                                                    objExt = objKeepout.Shape.AddExtrusion()
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                Case "POLYGON"
                                                                                    objExt = objKeepout.Shape.AddExtrusion()
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                Case Else
                                                                                    AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "KEEPIN")
                                                                            End Select
                                                                        Next
                                                                    Case "VOIDS"
                                                                    Case "PROPERTIES"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "KI_COMP_GROUP"
                                                                                Case "KI_COMP_HEIGHT"
                                                                                    ' KI_COMP_HEIGHT sets a range from 0 up to the given
                                                                                    ' height on objExt, the extrusion created last. It
                                                                                    ' must therefore follow OUTLINE, and with several
                                                                                    ' outline shapes only the last one gets the height.
                                                                                    ' For example, 0.2 in an INCH file gives zMax 5.08.
                                                                                    objExt.zMin = 0
                                                                                    objExt.zMax = StrToDbl(FieldSectionText(n)) * ConvFactor
                                                                                Case "KI_COMP_ROT"
                                                                            End Select
                                                                        Next
                                                                End Select
                                                            Next
                                                        Case "KEEPOUT"
                                                            ' The flow is the same as for KEEPIN: the keepout is
                                                            ' attached to Boards(0) only when TYPE is read, with
                                                            ' one instance each. The _TOP and _BOTTOM variants
                                                            ' also set RoutingLayerType, and only the bottom
                                                            ' variants place the instance on the bottom.
                                                            ' Unlisted types become GenericKeepout.
                                                            objKeepout = New clsKeepout
                                                            GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                            For m = 0 To UBound(EntitySectionNames)
                                                                Select Case EntitySectionNames(m).ToUpper
                                                                    Case "ENTITY_ID", "ENTITY-ID"
                                                                        objKeepout.ID = EntitySectionText(m)
                                                                    Case "FEATURE_ID"
                                                                        objKeepout.Name = EntitySectionText(m)
                                                                    Case "LOCK"
                                                                    Case "TYPE"
                                                                        Select Case EntitySectionText(m).ToUpper
                                                                            Case "COMP_BY_HEIGHT"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.PlaceKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.AddInstance().OnTop = True
                                                                            Case "ROUTE_ALL"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.RouteKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.AddInstance().OnTop = True
                                                                            Case "TRACE_ALL"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.TraceKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.AddInstance().OnTop = True
                                                                            Case "VIA_ALL"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.ViaKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.AddInstance().OnTop = True
                                                                            Case "TESTPOINT_ALL"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.TestpointKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.AddInstance().OnTop = True
                                                                            Case "SILKSCREEN_ALL"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.SilkscreenKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.AddInstance().OnTop = True
                                                                            Case "SILKSCREEN_TOP"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.SilkscreenKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.Top
                                                                                objKeepout.AddInstance().OnTop = True
                                                                            Case "SILKSCREEN_BOTTOM"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.SilkscreenKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.Bottom
                                                                                objKeepout.AddInstance().OnTop = False
                                                                            Case "SOLDERMASK_ALL"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.SoldermaskKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.AddInstance().OnTop = True
                                                                            Case "SOLDERMASK_TOP"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.SoldermaskKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.Top
                                                                                objKeepout.AddInstance().OnTop = True
                                                                            Case "SOLDERMASK_BOTTOM"
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.SoldermaskKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.RoutingLayerType = clsKeepout.RoutingLayers.Bottom
                                                                                objKeepout.AddInstance().OnTop = False
                                                                            Case Else
                                                                                objKeepout.Type = clsBaseComponent.ComponentType.GenericKeepout
                                                                                objECADin.objECAD.Boards(0).AddExistingKeepout(objKeepout)
                                                                                objKeepout.AddInstance().OnTop = True
                                                                        End Select
                                                                    Case "LAYERS"
                                                                    Case "OUTLINE"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "CIRCLE"
                                                                                    objExt = objKeepout.Shape.AddExtrusion()
                                                                                    Process_Circle(objExt, FieldSectionText(n))
                                                                                Case "POLYCURVE_AREA"
                                                                                    objExt = objKeepout.Shape.AddExtrusion()
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                Case "POLYGON"
                                                                                    objExt = objKeepout.Shape.AddExtrusion()
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                Case Else
                                                                                    AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "KEEPIN")
                                                                            End Select
                                                                        Next
                                                                    Case "VOIDS"
                                                                    Case "PROPERTIES"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "KO_COMP_HEIGHT"
                                                                                    objExt.zMin = 0
                                                                                    ' The same rule applies as for KI_COMP_HEIGHT: the
                                                                                    ' height goes to the most recently created
                                                                                    ' extrusion, so PROPERTIES must follow OUTLINE.
                                                                                    objExt.zMax = StrToDbl(FieldSectionText(n)) * ConvFactor
                                                                            End Select
                                                                        Next
                                                                End Select
                                                            Next
                                                        Case "PAD"
                                                            ' The code relies on AddPad having created instance
                                                            ' 0, which holds the pad's side, position and
                                                            ' rotation. XY_LOC and ROTATION write to that
                                                            ' instance, not to the pad's shape.
                                                            objPad = objBoard.AddPad()
                                                            objPad.Instances(0).OnTop = True
                                                            GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                            For m = 0 To UBound(EntitySectionNames)
                                                                Select Case EntitySectionNames(m).ToUpper
                                                                    Case "ENTITY_ID", "ENTITY-ID"
                                                                        objPad.ID = EntitySectionText(m)
                                                                    Case "FEATURE_ID" 'Not Required
                                                                    Case "LOCK" 'Not Required
                                                                    Case "TYPE"
                                                                        Select Case EntitySectionText(m).ToUpper
                                                                            Case "BONDWIRE"
                                                                                objPad.PadType = clsPad.enmPadType.Bondwire
                                                                            Case "CONNECTOR"
                                                                                objPad.PadType = clsPad.enmPadType.Connector
                                                                            Case "PIN"
                                                                                objPad.PadType = clsPad.enmPadType.Pin
                                                                            Case "TEST"
                                                                                objPad.PadType = clsPad.enmPadType.Test
                                                                            Case "VIA"
                                                                                objPad.PadType = clsPad.enmPadType.Via
                                                                            Case Else
                                                                                objPad.PadType = clsPad.enmPadType.NotSpecified
                                                                        End Select
                                                                    Case "ASSOC_PIN_ID"
                                                                        objPad.AssPinID = EntitySectionText(m)
                                                                    Case "TESTPOINT"
                                                                        ' Any TESTPOINT value other than FALSE, compared
                                                                        ' case-insensitively, marks the pad as a test point.
                                                                        If EntitySectionText(m).ToUpper = "FALSE" Then
                                                                            objPad.IsTestpoint = False
                                                                        Else
                                                                            objPad.IsTestpoint = True
                                                                        End If
                                                                    Case "XY_LOC"
                                                                        ExtPoints = GetRecordsAsDouble(EntitySectionText(m))
                                                                        objPad.Instances(0).Xpos = ExtPoints(0) * ConvFactor
                                                                        objPad.Instances(0).Ypos = ExtPoints(1) * ConvFactor
                                                                    Case "ROTATION"
                                                                        objPad.Instances(0).Rotation = StrToDbl(EntitySectionText(m))
                                                                    Case "LAYER"
                                                                        objLayer = objECADin.objECAD.GetLayerByName(EntitySectionText(m))
                                                                    Case "GEOMETRY"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "CIRCLE"
                                                                                    ' Each geometry shape becomes one extrusion bounded
                                                                                    ' by objLayer, and the pad is registered with the
                                                                                    ' layer once per shape. CIRCULAR_ARC is accepted
                                                                                    ' without building geometry.
                                                                                    objExt = objPad.Shape.AddExtrusion
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_Circle(objExt, FieldSectionText(n))
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingPad(objPad)
                                                                                Case "CIRCULAR_ARC"
                                                                                Case "POLYCURVE"
                                                                                    objExt = objPad.Shape.AddExtrusion
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingPad(objPad)
                                                                                Case "POLYCURVE_AREA"
                                                                                    objExt = objPad.Shape.AddExtrusion
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingPad(objPad)
                                                                                Case "POLYGON"
                                                                                    objExt = objPad.Shape.AddExtrusion
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingPad(objPad)
                                                                                Case "POLYLINE"
                                                                                    objExt = objPad.Shape.AddExtrusion
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingPad(objPad)
                                                                                Case "REF_ENTITY"
                                                                                    ' A REF_ENTITY here leaves a placeholder extrusion
                                                                                    ' whose Identifier is the referenced id.
                                                                                    ' MatchReferencedEntities swaps it for the shared
                                                                                    ' REF_ENTITIES shape, but only when it is the pad's
                                                                                    ' first extrusion.
                                                                                    objExt = objPad.Shape.AddExtrusion
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_RefEntity(objExt, FieldSectionText(n))
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingPad(objPad)
                                                                            End Select
                                                                        Next
                                                                    Case "NET_NAME"
                                                                        ' The net name also serves as the pad name, cleaned
                                                                        ' of double quotes like other names.
                                                                        objPad.Name = RemoveInvalidNameChars(EntitySectionText(m))
                                                                    Case "PROPERTIES" 'Not Required
                                                                    Case Else
                                                                        AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "PAD")
                                                                End Select
                                                            Next
                                                        Case "TRACE"
                                                            ' Traces are placed on top, and each curve becomes
                                                            ' an open-profile extrusion bounded by objLayer.
                                                            ' Curve kinds other than POLYLINE and POLYCURVE are
                                                            ' skipped without a warning.
                                                            objTrace = objBoard.AddTrace()
                                                            objTrace.Shape.OnTop = True
                                                            GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                            For m = 0 To UBound(EntitySectionNames)
                                                                Select Case EntitySectionNames(m).ToUpper
                                                                    Case "ENTITY_ID", "ENTITY-ID"
                                                                        objTrace.ID = EntitySectionText(m)
                                                                    Case "FEATURE_ID"
                                                                    Case "LOCK"
                                                                    Case "LAYER"
                                                                        objLayer = objECADin.objECAD.GetLayerByName(EntitySectionText(m))
                                                                    Case "CURVE"
                                                                        GetSectionText(EntitySectionText(m), FieldSectionNames, FieldSectionText)

                                                                        For n = 0 To UBound(FieldSectionNames)
                                                                            Select Case FieldSectionNames(n).ToUpper
                                                                                Case "POLYLINE"
                                                                                    objExt = objTrace.Shape.AddExtrusion
                                                                                    objExt.ClosedProfile = False
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, True, FieldSectionText(n), False)
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingTrace(objTrace)
                                                                                Case "POLYCURVE"
                                                                                    objExt = objTrace.Shape.AddExtrusion
                                                                                    objExt.ClosedProfile = False
                                                                                    objExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom
                                                                                    If objLayer IsNot Nothing Then objExt.zMinLayer = objLayer.index
                                                                                    objExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop
                                                                                    If objLayer IsNot Nothing Then objExt.zMaxLayer = objLayer.index
                                                                                    Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, False, FieldSectionText(n), False)
                                                                                    If objLayer IsNot Nothing Then objLayer.AddExistingTrace(objTrace)
                                                                                Case Else
                                                                            End Select
                                                                        Next
                                                                    Case "NET_NAME"
                                                                        objTrace.Name = RemoveInvalidNameChars(EntitySectionText(m))
                                                                    Case "PROPERTIES"
                                                                    Case Else
                                                                        AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "TRACE")
                                                                End Select
                                                            Next
                                                    End Select
                                                Next
                                            Else
                                            End If
                                        Case "FOOTPRINTS"
                                            If SectionTextEntries(j).ToUpper = "BOARD_PART" Then

                                                ' Footprint entries are walked, but none of their
                                                ' keys is stored.
                                                GetSectionText(SubSectionTextRecords(k), BoardSectionNames, BoardSectionText)

                                                For l = 0 To UBound(BoardSectionNames)
                                                    If BoardSectionNames(l).ToUpper = "FOOTPRINT" Then
                                                        GetSectionText(BoardSectionText(l), EntitySectionNames, EntitySectionText)

                                                        For m = 0 To UBound(EntitySectionNames)
                                                            Select Case EntitySectionNames(m)
                                                                Case "ENTITY_ID", "ENTITY-ID"
                                                                Case "ASSOC_INSTANCE"
                                                                Case "UNITS"
                                                                Case "LOCK"
                                                                Case "XY_LOC"
                                                                Case "SIDE"
                                                                Case "ROTATION"
                                                                Case "FEATURES"
                                                                Case "PROPERTIES"
                                                            End Select
                                                        Next
                                                    End If
                                                Next
                                            Else
                                            End If
                                        Case Else
                                            ' An unknown part sub-key adds a warning tagged with
                                            ' the part kind. For entries of any other kind, no
                                            ' warning is added.
                                            Select Case SectionTextEntries(j).ToUpper
                                                Case "BOARD_PART"
                                                    AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "BOARD_PART")
                                                Case "MECHANICAL_PART"
                                                    AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "MECHANICAL_PART")
                                                Case "ELECTRICAL_PART"
                                                    AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "ELECTRICAL_PART")

                                            End Select
                                    End Select
                                Next
                            Next
                        Case "REF_ENTITIES"
                            ' REF_ENTITIES holds shapes that holes and pads point to by id. Each
                            ' becomes a free-standing extrusion in RefExtrude, identified by its
                            ' ENTITY_ID, and MatchReferencedEntities wires them in after parsing.
                            GetSectionText(SectionText(i), SectionTextEntries, SectionTextRecords)

                            For j = 0 To UBound(SectionTextEntries)
                                Select Case SectionTextEntries(j).ToUpper
                                    Case "PHYSICAL_LAYER"
                                        'This is a place holder so ignore for now.
                                    Case "CIRCLE"
                                        objExt = AddRefExtrusion(RefExtrude)
                                        ' Circles, polygons and polycurve areas are supported.
                                        ' PHYSICAL_LAYER is skipped, and any other entry adds a
                                        ' REF_ENTITIES warning.
                                        Process_Circle(objExt, SectionTextRecords(j))
                                    Case "POLYGON"
                                        objExt = AddRefExtrusion(RefExtrude)
                                        Process_Polygon_Or_Polyline(objECADin.objECAD, objExt, False, SectionTextRecords(j), False)
                                    Case "POLYCURVE_AREA"
                                        objExt = AddRefExtrusion(RefExtrude)
                                        Process_Polycurve_Or_PolycurveArea(objECADin.objECAD, objExt, True, SectionTextRecords(j), False)
                                    Case Else
                                        AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "REF_ENTITIES")
                                End Select
                            Next
                    End Select
                Next
            End If

            ' Matching runs only after every section has been read, so references resolve whatever
            ' the section order. Both matchers add warnings for names or ids they cannot place.
            MatchComponentInstances(RefInst, objECADin.objECAD)
            MatchReferencedEntities(RefExtrude, objECADin.objECAD)
            'Check the imported object contents.
            If objECADin.objECAD.nBoards > 0 Then   'Board Present
                ' A NoExtrusions error is added when there is no board, the first board has no
                ' instance, it has no extrusion, or its first extrusion has no segments. Only
                ' Extrusions(0) is checked, so with per-layer extrusions the first physical layer
                ' decides the result.
                If objECADin.objECAD.Boards(0).nInstances > 0 Then  'Check Instances
                    If objECADin.objECAD.Boards(0).Shape.nExtrusions > 0 Then
                        If objECADin.objECAD.Boards(0).Shape.Extrusions(0).nLineSegments = 0 Then  'Check Board Extrusion Exists
                            AddError(clsImportError.enumCodes.NoExtrusions, clsImportError.enumSeverity.Error, 0, "")
                        End If
                    Else
                        AddError(clsImportError.enumCodes.NoExtrusions, clsImportError.enumSeverity.Error, 0, "")
                    End If
                Else
                    AddError(clsImportError.enumCodes.NoExtrusions, clsImportError.enumSeverity.Error, 0, "")
                End If
            Else
                AddError(clsImportError.enumCodes.NoExtrusions, clsImportError.enumSeverity.Error, 0, "")
            End If
        Catch ex As Exception
            ' Any exception during parsing or matching ends the import with one BoardImportError.
            ' The exception itself is not recorded, and errors added before it stay in the list.
            AddError(clsImportError.enumCodes.BoardImportError, clsImportError.enumSeverity.Error, 0, "")
            ' The model built so far is still returned, with its first board cleared where one
            ' exists.
            If objECADin.objECAD.nBoards > 0 Then objECADin.objECAD.Boards(0) = Nothing
        Finally
            'Set all objects to nothing
            objExt = Nothing
            objHole = Nothing
            objTrace = Nothing
            objPad = Nothing
            objFillArea = Nothing
            objKeepout = Nothing
            objInst = Nothing
            objComp = Nothing
            objBoard = Nothing
            RefInst = Nothing
            RefExtrude = Nothing

            ' The outputs are written in Finally, so they reach the caller after success, after a
            ' recorded error and after a caught exception alike.
            ErrorEncountered = lErrorEncountered
            ErrorInfo = objErrors
            IDF4FiletoUDT = objECADin
        End Try
    End Function

    ''' <summary>
    ''' Appends a new, empty instance to the caller's array, growing it by one slot with ReDim
    ''' Preserve, and returns it for filling. nRefInstances serves as the next free index, so the
    ''' array length and the counter stay equal.
    ''' </summary>
    Private Function AddRefComponentInstance(ByRef objRefInstances As clsInstance()) As clsInstance
        Dim Inst As New clsInstance()
        ReDim Preserve objRefInstances(nRefInstances)
        objRefInstances(nRefInstances) = Inst
        nRefInstances += 1
        AddRefComponentInstance = Inst
        Inst = Nothing
    End Function
    'Match the referenced component instances to the boards and components created
    Private Sub MatchComponentInstances(ByRef objRefInstances As clsInstance(), ByRef objECAD As clsUDTDEF)
        Dim instancename As String
        Dim i As Integer
        Dim j As Integer

        For i = 0 To nRefInstances - 1
            ' The key is the instance's PART_NAME in upper case. Board and component names are
            ' also upper-cased before comparison, so matching ignores case.
            instancename = objRefInstances(i).AssociatedCADFeature.ToUpper

            ' Boards are tried first. A matching board takes over the instance's ID, part number,
            ' position and rotation, and the instance object itself is not kept.
            For j = 0 To objECAD.nBoards - 1
                If objECAD.Boards(j).Name.ToUpper = instancename Then
                    objECAD.Boards(j).ID = objRefInstances(i).ID
                    objECAD.Boards(j).PartNumber = objRefInstances(i).PartNumber
                    objECAD.Boards(j).Shape.Xpos = objRefInstances(i).Xpos
                    objECAD.Boards(j).Shape.Ypos = objRefInstances(i).Ypos
                    objECAD.Boards(j).Shape.Rotation = objRefInstances(i).Rotation
                    GoTo nextInstance
                End If
            Next

            ' Components of Boards(0) are searched next. The first component with the same name
            ' adopts the instance object, and the name key is cleared on the instance returned by
            ' AddExistingInstance. Boards(0) must exist whenever an instance matches no board.
            For j = 0 To objECAD.Boards(0).nComponents - 1
                If objECAD.Boards(0).Components(j).Name.ToUpper = instancename Then
                    objECAD.Boards(0).Components(j).AddExistingInstance(objRefInstances(i)).AssociatedCADFeature = ""
                    GoTo nextInstance
                End If
            Next
            ' When no board or component carries the name, a MissingComponent warning is recorded
            ' with the upper-cased name, and the instance is dropped.
            AddError(clsImportError.enumCodes.MissingComponent, clsImportError.enumSeverity.Warning, 0, instancename)
nextInstance:
        Next
    End Sub

    ''' <summary>
    ''' Uses the same growth pattern as AddRefComponentInstance, but for REF_ENTITIES shapes counted
    ''' by nRefEntities.
    ''' </summary>
    Private Function AddRefExtrusion(ByRef objRefEntities As clsExtrusion()) As clsExtrusion
        Dim extrude As New clsExtrusion()
        ReDim Preserve objRefEntities(nRefEntities)
        objRefEntities(nRefEntities) = extrude
        nRefEntities += 1
        AddRefExtrusion = extrude
        extrude = Nothing
    End Function

    ''' <summary>
    ''' Wires REF_ENTITIES shapes into holes and pads by id. For each shape, its Identifier is
    ''' compared with the first extrusion of every plated hole, non-plated hole and pad on
    ''' Boards(0), and each match is replaced by the shape object itself. Several features can
    ''' therefore share one extrusion, and the placeholder, together with the type and layer
    ''' settings made on it, is dropped. A shape that matches nothing adds a MissingRefExtrusion
    ''' warning.
    ''' </summary>
    Private Sub MatchReferencedEntities(ByRef objRefEntities As clsExtrusion(), ByRef objECAD As clsUDTDEF)
        Dim ExtrudeID As String

        Dim ConnectionFound As Boolean = False

        For i As Integer = 0 To nRefEntities - 1
            ExtrudeID = objRefEntities(i).Identifier
            ConnectionFound = False

            For k As Integer = 0 To objECAD.Boards(0).nPlatedHoles - 1
                If objECAD.Boards(0).PlatedHoles(k).Shape.Extrusions(0).Identifier = ExtrudeID Then
                    objECAD.Boards(0).PlatedHoles(k).Shape.Extrusions(0) = objRefEntities(i)
                    ConnectionFound = True
                End If
            Next

            For k As Integer = 0 To objECAD.Boards(0).nNonPlatedHoles - 1
                If objECAD.Boards(0).NonPlatedHoles(k).Shape.Extrusions(0).Identifier = ExtrudeID Then
                    objECAD.Boards(0).NonPlatedHoles(k).Shape.Extrusions(0) = objRefEntities(i)
                    ConnectionFound = True
                End If
            Next

            For k As Integer = 0 To objECAD.Boards(0).nPads - 1
                If objECAD.Boards(0).Pads(k).Shape.Extrusions(0).Identifier = ExtrudeID Then
                    objECAD.Boards(0).Pads(k).Shape.Extrusions(0) = objRefEntities(i)
                    ConnectionFound = True
                End If
            Next

            If ConnectionFound = False Then
                AddError(clsImportError.enumCodes.MissingRefExtrusion, clsImportError.enumSeverity.Warning, 0, ExtrudeID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds segments from a VERTICES list of x, y and angle triples. Each segment runs from one
    ''' vertex to the next and takes its include angle from the third value of the vertex it ends
    ''' at; a nonzero angle makes it an arc. The last triple starts no segment and instead moves the
    ''' previous segment's end to the first vertex. This sub has no Try, so a list of four or more
    ''' values that is not a multiple of three fails an index read and ends the whole import in its
    ''' Catch.
    ''' </summary>
    Private Sub Process_Polycurve_Or_PolycurveArea(ByRef objECAD As clsUDTDEF, ByRef CurrentExtrude As clsExtrusion, ByVal IsPolycurveArea As Boolean, ByVal SectionTextIn As String, ByVal GetExtents As Boolean)
        Dim CurrentLseg As clsLineSegment = Nothing
        Dim ExtPoints() As Double
        Dim SectionNames() As String = Nothing
        Dim SectionText() As String = Nothing
        GetSectionText(SectionTextIn, SectionNames, SectionText)

        Dim i As Integer
        For i = 0 To UBound(SectionNames)
            Select Case SectionNames(i).ToUpper
                Case "ENTITY_ID", "ENTITY-ID"
                    ' An ENTITY_ID in any shape routine overwrites the Identifier that the caller
                    ' set on the extrusion. That Identifier is what MatchReferencedEntities
                    ' compares against placeholders.
                    CurrentExtrude.Identifier = SectionText(i)
                Case "LINE_FONT" 'Not Required
                Case "LINE_COLOR" 'Not Required
                Case "FILL_COLOR"
                    If IsPolycurveArea Then
                        'Not required
                    End If
                Case "WIDTH"
                    If IsPolycurveArea Then
                        'Not Required
                    End If
                Case "START_STYLE"
                    If IsPolycurveArea Then
                        'Not Required
                    End If
                Case "END_STYLE"
                    If IsPolycurveArea Then
                        'Not Required
                    End If
                Case "VERTICES"
                    ExtPoints = GetRecordsAsDouble(SectionText(i))
                    Dim k As Integer
                    ' Example: VERTICES 0,0,0, 10,0,0, 10,10,0, 0,0,0 gives the segments
                    ' (0,0)-(10,0), (10,0)-(10,10) and (10,10)-(0,0), so the repeated closing
                    ' vertex adds no segment of its own. A single triple gives no segment at all.
                    For k = 0 To UBound(ExtPoints) - 2 Step 3 'Data format is x,y,included angle
                        If k = UBound(ExtPoints) - 2 Then
                            If CurrentLseg IsNot Nothing Then
                                CurrentLseg.x2 = ExtPoints(0) * ConvFactor
                                CurrentLseg.y2 = ExtPoints(1) * ConvFactor
                            End If
                        Else
                            CurrentLseg = CurrentExtrude.AddLineSegment
                            If CurrentLseg IsNot Nothing Then
                                CurrentLseg.x1 = ExtPoints(k) * ConvFactor
                                CurrentLseg.y1 = ExtPoints(k + 1) * ConvFactor

                                CurrentLseg.x2 = ExtPoints(k + 3) * ConvFactor 'Next vertex starts 3 values on
                                CurrentLseg.y2 = ExtPoints(k + 4) * ConvFactor
                                CurrentLseg.IncludeAngle = ExtPoints(k + 5)

                            End If
                        End If
                        If CurrentLseg IsNot Nothing Then
                            If CurrentLseg.IncludeAngle = 0 Then
                                CurrentLseg.segType = clsLineSegment.enumsegType.eNormal
                            Else
                                CurrentLseg.segType = clsLineSegment.enumsegType.eArc
                            End If
                        End If

                    Next
                Case "PROPERTIES" 'Not Required
                Case Else
                    ' An unknown key adds a warning tagged POLYCURVE_AREA, even when the caller is
                    ' parsing an open polycurve.
                    AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "POLYCURVE_AREA")
            End Select
        Next
        CurrentLseg = Nothing
    End Sub

    ''' <summary>
    ''' Adds straight segments for a polygon or polyline. IsPolyline only decides whether WIDTH is
    ''' used. Errors end the shape: the extrusion keeps the segments added before the failure, and
    ''' a POLYCURVE/POLYLINE warning is recorded.
    ''' </summary>
    Private Sub Process_Polygon_Or_Polyline(ByRef objECAD As clsUDTDEF, ByRef CurrentExtrude As clsExtrusion, ByVal IsPolyline As Boolean, ByVal SectionTextIn As String, ByVal GetExtents As Boolean)
        Dim CurrentLseg As clsLineSegment
        Dim ExtPoints() As Double
        Dim SectionNames() As String = Nothing
        Dim SectionText() As String = Nothing
        Try

            GetSectionText(SectionTextIn, SectionNames, SectionText)

            Dim i As Integer
            For i = 0 To UBound(SectionNames)
                Select Case SectionNames(i).ToUpper
                    Case "ENTITY_ID", "ENTITY-ID"
                        CurrentExtrude.Identifier = SectionText(i)
                    Case "LINE_FONT" 'Not Required
                    Case "LINE_COLOR" 'Not Required
                    Case "FILL_COLOR"
                        If IsPolyline Then
                            'Not required
                        End If
                    Case "WIDTH"
                        If IsPolyline Then
                            ' Only polylines keep a width, which is scaled like the coordinates.
                            CurrentExtrude.LineWidth = StrToDbl(SectionText(i)) * ConvFactor
                        End If
                    Case "START_STYLE"
                        If IsPolyline Then
                            'Not Required
                        End If
                    Case "END_STYLE"
                        If IsPolyline Then
                            'Not Required
                        End If
                    Case "XY_PTS"
                        ExtPoints = GetRecordsAsDouble(SectionText(i))

                        ' Points are x,y pairs, and each pass joins one point to the next. n
                        ' points therefore make n-1 segments, and a closed outline needs the file
                        ' to repeat its first point. Example: (0,0) (10,0) (10,10) (0,0) gives
                        ' three segments. An odd count of values makes the last pass read past the
                        ' array after the segment was added, so that segment stays partly filled
                        ' and the shape warns.
                        For j As Integer = 0 To UBound(ExtPoints) - 2 Step 2
                            CurrentLseg = CurrentExtrude.AddLineSegment(0) 'Add segment with no angle as object polyline/polygon
                            CurrentLseg.IncludeAngle = 0
                            If j = UBound(ExtPoints) - 1 Then
                                CurrentLseg.x1 = ExtPoints(j) * ConvFactor
                                CurrentLseg.y1 = ExtPoints(j + 1) * ConvFactor
                                CurrentLseg.x2 = ExtPoints(0) * ConvFactor
                                CurrentLseg.y2 = ExtPoints(1) * ConvFactor
                            Else
                                CurrentLseg.x1 = ExtPoints(j) * ConvFactor
                                CurrentLseg.y1 = ExtPoints(j + 1) * ConvFactor

                                CurrentLseg.x2 = ExtPoints(j + 2) * ConvFactor
                                CurrentLseg.y2 = ExtPoints(j + 3) * ConvFactor
                            End If
                        Next
                    Case "PROPERTIES" 'Not Required
                    Case Else
                        AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "POLYCURVE/POLYLINE")
                End Select
            Next
            Exit Sub
        Catch ex As Exception
            AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "POLYCURVE/POLYLINE")
        Finally
            CurrentLseg = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Adds one circle segment to the extrusion before reading any key, so a circle missing XY_LOC
    ''' or RADIUS still yields a segment. XY_LOC gives the centre, and RADIUS is scaled and then
    ''' doubled into Diameter. For example, RADIUS 0.05 in an INCH file gives a diameter of 2.54.
    ''' Exceptions are not caught here, so a bad XY_LOC ends the whole import.
    ''' </summary>
    Private Sub Process_Circle(ByRef CurrentExtrude As clsExtrusion, ByVal SectionTextIn As String)
        Dim CurrentLseg As clsLineSegment
        Dim ExtPoints() As Double
        Dim SectionNames() As String = Nothing
        Dim SectionText() As String = Nothing
        GetSectionText(SectionTextIn, SectionNames, SectionText)

        CurrentLseg = CurrentExtrude.AddLineSegment
        CurrentLseg.segType = clsLineSegment.enumsegType.eCircle

        Dim i As Integer
        For i = 0 To UBound(SectionNames)
            Select Case SectionNames(i).ToUpper
                Case "ENTITY_ID", "ENTITY-ID"
                    CurrentExtrude.Identifier = SectionText(i)
                Case "LINE_FONT" 'Not Required
                Case "LINE_COLOR" 'Not Required
                Case "FILL_COLOR" 'Not Required
                Case "XY_LOC"
                    ExtPoints = GetRecordsAsDouble(SectionText(i))
                    CurrentLseg.x1 = ExtPoints(0) * ConvFactor
                    CurrentLseg.y1 = ExtPoints(1) * ConvFactor
                Case "RADIUS"
                    CurrentLseg.Diameter = StrToDbl(SectionText(i)) * ConvFactor * 2
                Case Else
                    AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "POLYCURVE / POLYLINE")
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Marks the extrusion as a placeholder for a REF_ENTITIES shape. The reference text, which
    ''' GetSectionText has already stripped of double quotes, is stored as Identifier so
    ''' MatchReferencedEntities can find it by ENTITY_ID.
    ''' </summary>
    Private Sub Process_RefEntity(ByRef CurrentExtrude As clsExtrusion, ByVal SectionTextIn As String)
        CurrentExtrude.Identifier = SectionTextIn
        CurrentExtrude.ExtrudeType = clsExtrusion.enmExtrudeType.RefEntity
    End Sub

    ''' <summary>
    ''' Turns one TEXT entity into a note on Boards(0). The note is added before its keys are read,
    ''' so every TEXT entity yields a note even when TEXT_STRING is missing. Position and HEIGHT are
    ''' scaled, while rotation, width and font are ignored.
    ''' </summary>
    Private Sub Process_Text(ByRef objECAD As clsUDTDEF, ByVal SectionTextIn As String)
        Dim ObjNote As clsNote = Nothing
        Dim SectionNames() As String = Nothing
        Dim SectionText() As String = Nothing
        GetSectionText(SectionTextIn, SectionNames, SectionText)

        ObjNote = objECAD.Boards(0).AddNote
        Dim ExtPoints() As Double
        Dim i As Integer
        For i = 0 To UBound(SectionNames)
            Select Case SectionNames(i).ToUpper
                Case "ENTITY_ID", "ENTITY-ID" 'Not Required
                Case "COLOR" 'Not Required
                Case "TEXT_STRING"
                    ObjNote.Text = SectionText(i)
                Case "XY_LOC"
                    ExtPoints = GetRecordsAsDouble(SectionText(i))
                    ObjNote.Xpos = ExtPoints(0) * ConvFactor
                    ObjNote.Ypos = ExtPoints(1) * ConvFactor
                Case "ORIGIN" 'Not Required
                Case "HEIGHT"
                    ObjNote.Height = StrToDbl(SectionText(i)) * ConvFactor
                Case "WIDTH" 'Not Required
                Case "ROTATION" 'Not Required
                Case "SLANT" 'Not Required
                Case "MIRROR" 'Not Required
                Case "FONT" 'Not Required
                Case Else
                    AddError(clsImportError.enumCodes.SpecificTextSection, clsImportError.enumSeverity.Warning, 0, "TEXT")
            End Select
        Next
        ObjNote = Nothing
    End Sub

    ''' <summary>
    ''' Splits text into sections of the form name(body) at the outermost bracket level. Characters
    ''' outside brackets build up the pending name. Each time the depth returns to zero, the body
    ''' between the outer brackets is stored with that name, and nested brackets stay in the body
    ''' for a later call. Example: "A ( x ( y ) ) B ( z )" gives names A and B with bodies " x ( y )
    ''' " and " z ".
    ''' </summary>
    Private Sub GetSectionText(ByVal TextIn As String, ByRef SectionNames() As String, ByRef SectionTexts() As String)
        Dim Startpos As Integer = 0
        Dim Endpos As Integer = 0
        Dim TempString As String = ""
        Dim BracketCount As Integer = 0
        Dim TempSectName As String = ""
        Dim SlashCount As Integer = 0

        Dim chartest As Char

        Dim LCLSectionName() As String = Nothing
        Dim LCLSectionTexts() As String = Nothing
        Dim nSectionsFound As Integer = 0

        For counter As Integer = 0 To Len(TextIn) - 1
            chartest = TextIn(counter)
            If chartest = "/" Then
                If SlashCount = 0 Then
                    SlashCount = 1
                ElseIf SlashCount = 1 Or SlashCount = 2 Then
                    SlashCount = 0
                    Continue For
                End If
            End If
            If chartest = "*" Then
                If SlashCount = 1 Then
                    SlashCount = 2
                ElseIf SlashCount = 2 Then
                    SlashCount = 1
                End If
            End If
            ' Only the bracket that opens depth one records where the body starts; inner brackets
            ' just change the depth.
            If chartest = "(" Then
                If BracketCount = 0 Then
                    Startpos = counter + 1
                End If
                BracketCount += 1
            ElseIf chartest = ")" Then
                BracketCount -= 1
            End If
            ' Startpos is above zero only after an opening bracket has been seen, so this branch
            ' fires on the bracket that closes the outermost pair. Clearing SlashCount here means
            ' an unmatched slash in one section does not hide the next name.
            If BracketCount = 0 And Startpos > 0 Then
                Endpos = counter
                TempString = TextIn.Substring(Startpos, Endpos - Startpos)
                ReDim Preserve LCLSectionName(nSectionsFound)
                ReDim Preserve LCLSectionTexts(nSectionsFound)
                LCLSectionTexts(nSectionsFound) = TempString.Replace(ControlChars.Quote, "") ' remove double apostrophe marks
                LCLSectionName(nSectionsFound) = RemoveInvalidChars(TempSectName)
                nSectionsFound += 1
                TempSectName = ""
                TempString = ""
                Startpos = 0
                Endpos = 0
                SlashCount = 0
            ElseIf BracketCount = 0 And SlashCount = 0 Then
                ' Text between sections, such as whitespace and keywords, builds up here. Bodies
                ' are excluded because the depth is above zero while they are read.
                TempSectName = TempSectName & chartest
            End If
        Next

        ' Text with no bracketed section comes back as one entry named REF_ENTITY, whose body is
        ' the raw, uncleaned text that was gathered. Empty input therefore gives one entry with an
        ' empty body. Callers loop to UBound without a Nothing check and rely on this. When
        ' sections were found, any text after the last one is dropped.
        If LCLSectionName Is Nothing Then
            'This is for the ref entities section which has no names

            ReDim SectionNames(0)
            ReDim SectionTexts(0)
            SectionNames(0) = "REF_ENTITY"
            SectionTexts(0) = TempSectName
        Else
            SectionNames = LCLSectionName
            SectionTexts = LCLSectionTexts
        End If
    End Sub
    'Editing the text to remove all characters which are not part of CAD data or data like object names

    Private Function RemoveInvalidChars(ByVal StringIn As String) As String
        ' Whitespace, single quotes and commas are removed anywhere in the name. Escape and
        ' semicolon are kept only after a normal character has been seen, so a semicolon left over
        ' from the previous record disappears. Example: a newline, a tab, a semicolon and then
        ' PART gives PART.
        Dim NewString As String = ""
        Dim Charval As Char
        Dim ValidCharFound As Boolean = False

        For i As Integer = 0 To Len(StringIn) - 1
            Charval = StringIn(i)
            Select Case Asc(Charval)
                Case 0, 9 To 10, 13, 32, 39, 44 'Remove Chars 0, 9, 10, 13, ' ', ''' and ','
                Case 27, 59 'Keep escape and ';' only after the first valid character
                    If ValidCharFound Then
                        NewString = NewString & Charval
                    End If
                Case Else
                    ValidCharFound = True
                    NewString = NewString & Charval
            End Select
        Next
        NewString = NewString.Replace(ControlChars.Quote, "") 'Remove Double Apostrophe Characters
        RemoveInvalidChars = NewString
    End Function

    ''' <summary>
    ''' Turns a list of numbers into a Double array for coordinate reads. The result is never empty:
    ''' it starts as a single 0, so input with no numbers returns {0}. Empty entries are skipped,
    ''' every other entry goes through StrToDbl, and an exception leaves the values converted so
    ''' far. Callers index the result directly, so an XY_LOC needs at least two values.
    ''' </summary>
    Private Function GetRecordsAsDouble(ByVal RecordIn As String) As Double()

        Dim RecordList() As String
        Dim lclDoubleList(0) As Double 'Set with empty Values
        Dim PositionCount As Integer = 0
        Dim Bfloat As Boolean = False

        Dim TempData As List(Of String) = New List(Of String)
        Dim ProcessedData As List(Of String) = New List(Of String)
        Dim lclData As String = RecordIn
        lclData = lclData.Trim

        Try

            ' This probe chooses between two splitting rules. It walks the decimal points and
            ' keeps the list marked as formatted only while the text on both sides of each point,
            ' up to the neighbouring comma, is exactly 0. The first other value, such as 1.5,
            ' clears the mark, and a list starting with a point stays marked.
            If lclData.Contains(".") Then
                Dim IsFormattedList As Boolean = True
                Dim DecimalPos As Integer = lclData.IndexOf(".")

                If DecimalPos >= 1 Then
                    Do
                        Dim lclXComponent As String = Left(lclData, DecimalPos)

                        ' Handle numeric x-component that may be x.,y. with missing x values (i.e. .,.)
                        If lclXComponent.Contains(",") Then
                            lclXComponent = lclXComponent.Substring(lclXComponent.LastIndexOf(",") + 1)
                        End If
                        lclXComponent = lclXComponent.Trim

                        If lclData.Length > DecimalPos + 1 Then

                            Dim lclYComponent As String = lclData.Substring(DecimalPos + 1)

                            If lclYComponent.Contains(",") Then
                                lclYComponent = Left(lclYComponent, lclYComponent.IndexOf(","))
                            End If
                            lclYComponent = lclYComponent.Trim
                            If lclXComponent <> "0" Or lclYComponent <> "0" Then
                                IsFormattedList = False
                                Exit Do
                            End If
                        Else
                            Exit Do
                        End If
                        If lclData.Length > DecimalPos + 3 Then
                            lclData = lclData.Substring(DecimalPos + 3)
                            lclData = lclData.Trim
                            DecimalPos = lclData.IndexOf(".")
                        Else
                            Exit Do
                        End If
                    Loop While DecimalPos >= 1
                End If

                If IsFormattedList = True Then
                    Bfloat = True
                End If
            End If
            ' An unmarked list that contains a point is split on every comma and each piece is
            ' trimmed. For example, "1.5, 2.5" gives 1.5 and 2.5.
            If RecordIn.Contains(".") And Bfloat = False Then 'Cope with unformatted list containing (x y )- Data not formatted with comma

                Dim lclArray As String() = RecordIn.Split(New Char() {","c})
                For Each thisWord As String In lclArray
                    ProcessedData.Add(thisWord.Trim)

                Next
            Else
                'Cope with formatted list containing (x,y of FLOAT or DOUBLE),
                'Issue where data can be x,,y, (processed as 2 separate float data in x,y formatted data)
                'Missing data at start of x position i.e. irrespective of formatting (.,y) corrected to (0,y)
                'Also covers without decimal values
                TempData.AddRange(RecordIn.Split(New String() {", ", Environment.NewLine}, System.StringSplitOptions.None))
                ' Every other list, including one with no point at all, was split on
                ' comma-plus-space and on line breaks. Each piece is trimmed and loses one
                ' trailing comma. A piece that still holds a comma is split again only when the
                ' character two places after the comma is a space; otherwise it is kept whole.
                ' Example: "10, 20" gives 10 and 20.
                For Each thisWord As String In TempData
                    thisWord = thisWord.Trim
                    If thisWord.Length > 0 Then
                        If thisWord.EndsWith(",") Then
                            thisWord = thisWord.Substring(0, thisWord.Length - 1)
                        End If
                        Dim CorrectlyFormatted As Boolean = False
                        If thisWord.Contains(",") Then
                            Dim CommaPos As Integer = thisWord.IndexOf(",")
                            If thisWord.Length > CommaPos + 2 AndAlso thisWord.ElementAt(CommaPos + 2) = " " Then
                                Dim lcltempArray As String() = thisWord.Split(New String() {","}, StringSplitOptions.None)

                                For Each ThisWord2 As String In lcltempArray

                                    ProcessedData.Add(ThisWord2)

                                Next
                                CorrectlyFormatted = True
                            End If
                        End If
                        If CorrectlyFormatted = False Then
                            ProcessedData.Add(thisWord.Trim)
                        End If
                    End If
                Next
            End If


            RecordList = ProcessedData.ToArray()
            For i As Integer = 0 To UBound(RecordList)
                ' Empty and single-space entries, such as those left by doubled commas, are
                ' skipped rather than read as 0. For example, "1.5,,2.5" yields exactly two
                ' values.
                If RecordList(i) = "" Or RecordList(i) = " " Then Continue For
                ' The array grows by one slot per value, and the first value overwrites the
                ' initial 0.
                ReDim Preserve lclDoubleList(PositionCount)
                lclDoubleList(PositionCount) = StrToDbl(RecordList(i))
                PositionCount += 1
            Next
        Catch ex As Exception
        End Try

        Return lclDoubleList
    End Function

    ''' <summary>
    ''' Converts one value with the current culture after removing any "MM" or "THOU" text. Every failure,
    ''' including Nothing input, gives 0.0 instead of an exception, so a bad number shows up as a
    ''' zero coordinate with no warning. Unit text in the value is removed, not applied: scaling
    ''' comes only from ConvFactor at the call site.
    ''' </summary>
    Private Function StrToDbl(ByVal StringIn As String) As Double
        Try
            StringIn = StringIn.ToUpper
            If InStr(StringIn, "MM") > 0 Then
                StringIn = Replace(StringIn, "MM", "")
            End If
            If InStr(StringIn, "THOU") > 0 Then
                StringIn = Replace(StringIn, "THOU", "")
            End If

            ' Only the first occurrence of the other separator is swapped before CDbl reads the
            ' text with the current culture. With a comma culture, "1.25" becomes "1,25", and with
            ' a point culture, "1,25" becomes "1.25". A second separator stays, so text such as
            ' "1,250.5" does not convert and yields 0.
            If DecDel = "," Then
                StrToDbl = CDbl(Replace(StringIn, ".", DecDel, 1, 1, CompareMethod.Text))
            Else
                StrToDbl = CDbl(Replace(StringIn, ",", DecDel, 1, 1, CompareMethod.Text))
            End If
        Catch
            StrToDbl = 0.0
        End Try
    End Function


    ''' <summary>
    ''' Returns the text after the last backslash, or the whole input when it has none. An empty
    ''' input gives an empty string, and only backslashes count as separators.
    ''' </summary>
    Private Function NameOnly(ByVal InputString As String) As String
        Dim Startloc As Integer

        NameOnly = ""
        If InputString <> "" Then
            NameOnly = InputString
            Startloc = InStrRev(InputString, "\")
            If Startloc <> 0 Then
                NameOnly = Right(InputString, Len(InputString) - Startloc)
            End If
        End If

    End Function

    ''' <summary>
    ''' Cuts the text from the last dot onward, searching the whole string. Without a dot, the input
    ''' is returned unchanged. Example: board.v1.idf becomes board.v1.
    ''' </summary>
    Private Function RemoveSuffix(ByVal StringIn As String) As String

        Try
            Dim CharLoc As Integer = InStrRev(StringIn, ".")

            If CharLoc > 0 Then
                RemoveSuffix = Left(StringIn, CharLoc - 1)
            Else
                RemoveSuffix = StringIn
            End If
        Catch
            RemoveSuffix = StringIn
        End Try
    End Function
    ' DESCRIPTION      : Add to error list
    Private Sub AddError(ByVal ErrorCodeIn As clsImportError.enumCodes, ByVal ErrorSeverityIn As clsImportError.enumSeverity, ByVal ErrorLineIn As Integer, ByVal ErrorStringIn As String)
        ' Each call grows objErrors by one slot and sets the shared flag, whatever the severity.
        ' Every caller in this class passes 0 as the line number.
        Dim objNewError As New clsImportError

        ReDim Preserve objErrors(ErrorCount)
        objErrors(ErrorCount) = objNewError
        objNewError.ErrorCode = ErrorCodeIn
        objNewError.ErrorLine = ErrorLineIn
        objNewError.ErrorString = ErrorStringIn
        objNewError.ErrorSeverity = ErrorSeverityIn
        ErrorCount += 1
        lErrorEncountered = True
    End Sub
    'Remove double quotes so that names do not cause import failures
    Private Function RemoveInvalidNameChars(ByVal StringIn As String) As String
        ' This is applied to names that serve as match keys, such as part names, so board,
        ' component and instance names compare alike whether or not the file quoted them.
        Return Replace(StringIn, ControlChars.Quote, "") 'Remove Double Apostrophe Characters
    End Function


    ''' <summary>
    ''' Called once per import to fill DecDel. The culture is read on each call, so the value
    ''' follows the thread's current culture at that moment.
    ''' </summary>
    Private ReadOnly Property DecimalSymbol() As String
        Get
            Return System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Get
    End Property

    Private ReadOnly Property ThousandSeparator() As String
        Get
            Return System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
        End Get
    End Property

End Class

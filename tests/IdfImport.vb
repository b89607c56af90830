''' <summary>
''' Writes IDF text to a file of its own and reads it back through the library's one public call,
''' New clsIDF4UDT().IDF4FiletoUDT, as a program would. The file is deleted afterwards.
''' </summary>
Friend Class IdfImport
    Public Model As clsECADRevisions
    Public ErrorEncountered As Boolean
    Public Errors As clsImportError()
    Public Path As String

    Public Sub New(ByVal Text As String, Optional ByVal Importer As clsIDF4UDT = Nothing)
        Path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".idf")
        IO.File.WriteAllText(Path, Text)
        Try
            Model = If(Importer, New clsIDF4UDT).IDF4FiletoUDT(Path, ErrorEncountered, Errors)
        Finally
            IO.File.Delete(Path)
        End Try
    End Sub

    Public ReadOnly Property Board As clsBoard
        Get
            Return Model.objECAD.Boards(0)
        End Get
    End Property

    ''' <summary>
    ''' Each message as "Code Severity Text".
    ''' </summary>
    Public Function Messages() As String()
        If Errors Is Nothing Then Return {}
        Return Errors.Select(Function(e) e.ErrorCode.ToString & " " & e.ErrorSeverity.ToString & " " & e.ErrorString).ToArray
    End Function

    ''' <summary>
    ''' A file in the given units: the given top-level sections, then PARTS with a board part
    ''' named BRD, 1.6 thick, with a 100 x 80 outline and the given features, and the given parts.
    ''' </summary>
    Public Shared Function BoardFile(ByVal Features As String, Optional ByVal Parts As String = "", Optional ByVal Sections As String = "", Optional ByVal Units As String = "MM") As String
        Return "IDF_HEADER ( DEFAULT_UNITS (" & Units & ") )
" & Sections & "
PARTS ( BOARD_PART ( ENTITY_ID (#1) PART_NAME (BRD)
  SHAPE ( EXTRUSION ( TOP_HEIGHT (1.6) OUTLINE ( POLYGON ( XY_PTS (0.0, 0.0, 100.0, 0.0, 100.0, 80.0, 0.0, 80.0, 0.0, 0.0) ) ) ) )
  FEATURES ( " & Features & " ) )
" & Parts & " )"
    End Function
End Class

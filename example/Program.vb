''' <summary>
''' Imports the IDF 4 board file named on the command line and prints what was read and every
''' message of the import.
''' </summary>
Module Program
    Sub Main(ByVal Args() As String)
        ' The program takes exactly one argument, the file path; any other count prints the usage
        ' line and exits with code 2.
        If Args.Length <> 1 Then
            Console.WriteLine("Usage: dotnet run --project example -- <IDF 4 board file>")
            Environment.Exit(2)
        End If

        Dim ErrorEncountered As Boolean
        ' The import fills this by reference, and it may still be Nothing, so both uses below
        ' check for it.
        Dim ErrorInfo As clsImportError() = Nothing
        Dim Model As clsECADRevisions = New clsIDF4UDT().IDF4FiletoUDT(Args(0), ErrorEncountered, ErrorInfo)

        Console.WriteLine("Board: " & Model.BoardName & " (units: " & Model.Units.ToString & ")")
        Console.WriteLine("Layers: " & Model.objECAD.nLayers)
        ' Only the first board is reported. An import can leave nBoards at 0, or count a board
        ' slot that holds Nothing, and both cases print the no-board line.
        Dim Board As clsBoard = If(Model.objECAD.nBoards > 0, Model.objECAD.Boards(0), Nothing)
        If Board Is Nothing Then
            Console.WriteLine("No board was read.")
        Else
            Dim Instances As Integer = 0
            ' Instances are kept on each component, so the total is summed across all of them.
            For i As Integer = 0 To Board.nComponents - 1
                Instances += Board.Components(i).nInstances
            Next
            Console.WriteLine("Components: " & Board.nComponents & ", component instances: " & Instances)
            Console.WriteLine("Plated holes: " & Board.nPlatedHoles & ", non-plated holes: " & Board.nNonPlatedHoles)
            Console.WriteLine("Pads: " & Board.nPads & ", traces: " & Board.nTraces & ", filled areas: " & Board.nFilledAreas)
            Console.WriteLine("Keepouts: " & Board.nKeepouts & ", notes: " & Board.nNotes)
        End If

        Console.WriteLine("Messages: " & If(ErrorInfo Is Nothing, 0, ErrorInfo.Length))
        If ErrorInfo IsNot Nothing Then
            For Each Message As clsImportError In ErrorInfo
                Console.WriteLine("  " & Message.ErrorCode.ToString & " (" & Message.ErrorSeverity.ToString & "): " & Message.ErrorString)
            Next
        End If
    End Sub
End Module

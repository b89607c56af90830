''' <summary>
''' A board with the components, holes, copper, keepouts and notes that stand on it.
''' </summary>
Public Class clsBoard
    Inherits clsBaseComponent

    Public Components() As clsComponent
    Public nComponents As Integer
    Public PlatedHoles() As clsHole
    Public nPlatedHoles As Integer
    Public NonPlatedHoles() As clsHole
    Public nNonPlatedHoles As Integer
    Public Pads() As clsPad
    Public nPads As Integer
    Public Traces() As clsTrace
    Public nTraces As Integer
    Public FilledAreas() As clsFilledArea
    Public nFilledAreas As Integer
    Public Keepouts() As clsKeepout
    Public nKeepouts As Integer
    Public Notes() As clsNote
    Public nNotes As Integer

    Public Function AddComponent() As clsComponent
        Return Append(Components, nComponents, New clsComponent)
    End Function

    ''' <summary>
    ''' Puts the hole among the plated holes when Plated is True, else among the non-plated ones.
    ''' </summary>
    Public Function AddExistingHole(ByVal Plated As Boolean, ByVal Hole As clsHole) As clsHole
        If Plated Then Return Append(PlatedHoles, nPlatedHoles, Hole)
        Return Append(NonPlatedHoles, nNonPlatedHoles, Hole)
    End Function

    ''' <summary>
    ''' The new pad already holds the one instance that carries its position.
    ''' </summary>
    Public Function AddPad() As clsPad
        Dim Pad As clsPad = Append(Pads, nPads, New clsPad)
        Pad.AddInstance()
        Return Pad
    End Function

    Public Function AddTrace() As clsTrace
        Return Append(Traces, nTraces, New clsTrace)
    End Function

    Public Function AddFilledArea() As clsFilledArea
        Return Append(FilledAreas, nFilledAreas, New clsFilledArea)
    End Function

    Public Function AddExistingKeepout(ByVal Keepout As clsKeepout) As clsKeepout
        Return Append(Keepouts, nKeepouts, Keepout)
    End Function

    Public Function AddNote() As clsNote
        Return Append(Notes, nNotes, New clsNote)
    End Function
End Class

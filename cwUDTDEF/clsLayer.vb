''' <summary>
''' One layer of the stack, with the copper that is placed on it.
''' </summary>
Public Class clsLayer
    Public Enum layerType
        eNull
        eMounting
        ePhysical
    End Enum

    Public name As String
    Public type As layerType
    ''' <summary>
    ''' The file's POSITION value, kept apart from index.
    ''' </summary>
    Public number As Integer
    Public height As Double
    Public material As String
    ''' <summary>
    ''' Place in the model's Layers, 0 first, given by AddLayer; extrusions bind to a layer through
    ''' it.
    ''' </summary>
    Public index As Integer
    Public FilledAreas() As clsFilledArea
    Public nFilledAreas As Integer
    Public Pads() As clsPad
    Public nPads As Integer
    Public Traces() As clsTrace
    Public nTraces As Integer

    ''' <summary>
    ''' Stores the same object the board holds, not a copy, so both lists point at one pad, trace or
    ''' area.
    ''' </summary>
    Public Function AddExistingFilledArea(ByVal FilledArea As clsFilledArea) As clsFilledArea
        Return Append(FilledAreas, nFilledAreas, FilledArea)
    End Function

    Public Function AddExistingPad(ByVal Pad As clsPad) As clsPad
        Return Append(Pads, nPads, Pad)
    End Function

    Public Function AddExistingTrace(ByVal Trace As clsTrace) As clsTrace
        Return Append(Traces, nTraces, Trace)
    End Function
End Class

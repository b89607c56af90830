''' <summary>
''' The ECAD model: the file's owner data, its boards and the layer stack that they share.
''' </summary>
Public Class clsUDTDEF
    Public CreationDate As String
    Public OwnerName As String
    Public OwnerPhone As String
    Public OwnerEmail As String
    Public MinRes As Double
    Public Boards() As clsBoard
    Public nBoards As Integer
    Public Layers() As clsLayer
    Public nLayers As Integer

    Public Function AddBoard() As clsBoard
        Return Append(Boards, nBoards, New clsBoard)
    End Function

    ''' <summary>
    ''' The new layer's index is its place in Layers, 0 first, so extrusions can be bound to it.
    ''' </summary>
    Public Function AddLayer() As clsLayer
        Return Append(Layers, nLayers, New clsLayer With {.index = nLayers})
    End Function

    ''' <summary>
    ''' Returns the layer with exactly that name, or Nothing when there is none.
    ''' </summary>
    Public Function GetLayerByName(ByVal LayerName As String) As clsLayer
        For i As Integer = 0 To nLayers - 1
            If Layers(i).name = LayerName Then Return Layers(i)
        Next
        Return Nothing
    End Function
End Class

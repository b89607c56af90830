''' <summary>
''' The one growth rule of the model's lists, the importer's own: the array grows by one, the item
''' goes last and the count kept beside the array goes up by one. The item is returned.
''' </summary>
Friend Module modAppend
    Friend Function Append(Of T)(ByRef Items() As T, ByRef Count As Integer, ByVal Item As T) As T
        ReDim Preserve Items(Count)
        Items(Count) = Item
        Count += 1
        Return Item
    End Function
End Module

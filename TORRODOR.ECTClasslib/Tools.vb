''' <summary>
''' Appends an item to an array by growing it one slot, creating a one-element array when the array
''' is Nothing.
''' </summary>
Module Tools

    Friend Sub AddToCollection(Of ArrayType)(ByRef pArr() As ArrayType, ByVal pObj As ArrayType)
        If pArr Is Nothing Then
            'initialisation
            ReDim pArr(0)
        Else
            ReDim Preserve pArr(UBound(pArr) + 1)
        End If
        pArr(UBound(pArr)) = pObj
    End Sub

End Module

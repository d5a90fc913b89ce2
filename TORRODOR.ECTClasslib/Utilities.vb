''' <summary>
''' Makes identifiers from a new GUID, a space and the current local time.
''' </summary>
Module Utilities
    Public Function CreateUniqueID() As String
        Return Guid.NewGuid.ToString & " " & Now()
    End Function

End Module

''' <summary>
''' The folders a building-parts session defines, each under a placeholder such as
''' "$$TEXTUREPATH$$". An undefined placeholder reads as "", which turns its feature off.
''' </summary>
Public Class ECTClasslibGlobals

    Private mDefinedPaths As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Property DefinedPaths(ByVal pPlaceholder As String) As String
        Get
            If mDefinedPaths.ContainsKey(pPlaceholder) Then
                Return mDefinedPaths(pPlaceholder)
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            mDefinedPaths(pPlaceholder) = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces every defined placeholder in pPath by its folder, e.g. "$$TEXTUREPATH$$brick.png".
    ''' </summary>
    Public Function ExtractPath(ByVal pPath As String) As String
        For Each mPlaceholder As KeyValuePair(Of String, String) In mDefinedPaths
            pPath = Replace(pPath, mPlaceholder.Key, mPlaceholder.Value, , , CompareMethod.Text)
        Next
        Return pPath
    End Function

End Class

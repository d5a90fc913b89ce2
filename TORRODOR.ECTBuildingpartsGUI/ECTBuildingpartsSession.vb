''' <summary>
''' The folder one catalogue works in: the project folder holding the building parts (one part XML
''' of TORRODOR.ECTClasslib per file). The callers also name the data and textures folders.
''' </summary>
Public Class ECTBuildingpartsSession

    Public ReadOnly Property ProjectDir As String

    Public Sub New(ByVal pDataDir As String, ByVal pProjectDir As String, ByVal pTexturesDir As String)
        ProjectDir = pProjectDir
    End Sub

End Class

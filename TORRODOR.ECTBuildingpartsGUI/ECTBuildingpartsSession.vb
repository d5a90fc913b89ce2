''' <summary>
''' The folders one catalogue works in: the program's data folder, the project folder holding the
''' building parts (one part XML of TORRODOR.ECTClasslib per file) and the textures folder.
''' </summary>
Public Class ECTBuildingpartsSession

    Public ReadOnly Property DataDir As String
    Public ReadOnly Property ProjectDir As String
    Public ReadOnly Property TexturesDir As String

    Public Sub New(ByVal pDataDir As String, ByVal pProjectDir As String, ByVal pTexturesDir As String)
        DataDir = pDataDir
        ProjectDir = pProjectDir
        TexturesDir = pTexturesDir
    End Sub

End Class

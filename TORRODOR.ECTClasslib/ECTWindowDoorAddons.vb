' Groups the Body, Physics and Acustic parts of a window or door into one object and gives it the
' same XML round trip as its owner. Serialize writes it through a shared, lazily built
' XmlSerializer into a string, and Deserialize parses such a string back. SaveToFile and
' LoadFromFile wrap those two with file access. Each has a throwing form and Boolean forms that
' return False and hand back or drop the exception. The class creates none of its parts itself;
' the owning window or door's constructor fills all three.
Imports System.IO
Imports System.Xml.Serialization
Imports TORRODOR.Utilities

<Serializable()> _
<ComClass(ECTWindowDoorAddons.ClassId, ECTWindowDoorAddons.InterfaceId, ECTWindowDoorAddons.EventsId)> _
Public Class ECTWindowDoorAddons

    ''' <summary>
    ''' Fixed COM identities; changing them gives the type a new identity for COM clients already
    ''' bound to it.
    ''' </summary>
    Public Const ClassId As String = "70018C05-56E7-4BCB-8D97-EE6833DBC3BB"
    Public Const InterfaceId As String = "5D847A32-2FC1-4373-A407-77508E8F0AE6"
    Public Const EventsId As String = "3EB99DC0-DB24-4B67-A090-9C3B5172D79A"

    Private Shared sSerializer As XmlSerializer

#Region "Methods / Functions"

    ' ******************************************************
    ' * SERIALIZING / DESERIALIZING / XML
    ' ******************************************************
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built on first use and then reused by every instance.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(TORRODOR.ECTClasslib.ECTWindowDoorAddons))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            stream = New MemoryStream()
            Serializer.Serialize(stream, Me)

            ' Rewinds after writing so that ReadToEnd returns the whole XML rather than an empty
            ' string.
            stream.Seek(0, SeekOrigin.Begin)

            reader = New StreamReader(stream)
            Return reader.ReadToEnd()
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If

            If (Not (stream) Is Nothing) Then
                stream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' On failure obj stays Nothing, the exception is handed back and False is returned.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoorAddons, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoorAddons) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function

    Public Overloads Shared Function Deserialize(ByVal xml As String) As TORRODOR.ECTClasslib.ECTWindowDoorAddons
        Dim stream As StringReader = Nothing

        Try
            stream = New StringReader(xml)
            ' The serializer creates the object through the parameterless constructor, which
            ' leaves Body, Physics and Acustic as Nothing, so any part missing from the XML stays
            ' Nothing.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(stream)), ECTWindowDoorAddons)
        Finally
            If (Not (stream) Is Nothing) Then
                stream.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing

        Try
            Dim xmlString = Serialize()
            Dim xmlFile = New System.IO.FileInfo(fileName)

            ' CreateText overwrites an existing file of that name.
            streamWriter = xmlFile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoorAddons, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoorAddons) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As TORRODOR.ECTClasslib.ECTWindowDoorAddons
        Dim file As System.IO.FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' A missing file throws here; the Boolean overloads report it as False.
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose()
            End If

            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Clone() As TORRODOR.ECTClasslib.ECTWindowDoorAddons
        ' Shallow copy: the clone and the original point to the same Body, Physics and Acustic
        ' objects.
        Return DirectCast(Me.MemberwiseClone(), ECTWindowDoorAddons)
    End Function


#End Region

#Region "Properties"
    ' ******************************************************
    ' * PROPERTIES
    ' ******************************************************
    Public Property Body() As TORRODOR.ECTClasslib.ECTWindowDoorAddonsBody
    Public Property Physics() As TORRODOR.ECTClasslib.ECTWindowDoorAddonsPhysics
    Public Property Acustic() As TORRODOR.ECTClasslib.ECTWindowDoorAddonsAcustic
#End Region

End Class

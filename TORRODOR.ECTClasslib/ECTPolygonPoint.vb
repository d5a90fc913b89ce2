' Holds a point as two Single coordinates and converts it to and from XML text, using one
' XmlSerializer that every instance shares. Serialize produces the XML string. SaveToFile writes
' it to a file, and LoadFromFile reads a file back through Deserialize. The ByRef overloads catch
' any exception and report success as a Boolean. Clone copies both coordinates.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' The ComClass attribute exposes the point to COM, using the three constants below as its class,
''' interface and events identifiers.
''' </summary>
<Serializable(), _
ComClass(ECTPolygonPoint.ClassId, ECTPolygonPoint.InterfaceId, ECTPolygonPoint.EventsId)> _
Public Class ECTPolygonPoint
    Public Const ClassId As String = "3DC41655-6005-4A07-8DC2-85A1033DB78C"
    Public Const InterfaceId As String = "B61E4F1F-84B5-42D4-B791-F58BA073251F"
    Public Const EventsId As String = "EBC05B21-4EB5-4F26-9CF4-9218082FAE30"

    ''' <summary>
    ''' Written through the X and Y properties as elements with those names. When an element is
    ''' missing from the XML, the loaded value stays at the Single default of 0.
    ''' </summary>
    Private xField As Single
    Private yField As Single

    ''' <summary>
    ''' Built lazily by Serializer on first use and then kept for all later calls in this class.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Public Property X() As Single
        Get
            Return Me.xField
        End Get
        Set(ByVal value As Single)
            Me.xField = value
        End Set
    End Property

    Public Property Y() As Single
        Get
            Return Me.yField
        End Get
        Set(ByVal value As Single)
            Me.yField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTPolygonPoint))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function [Serialize]() As String
        Dim xmlString As String
        Dim stream As MemoryStream
        Dim reader As StreamReader
        reader = Nothing
        stream = Nothing
        Try
            stream = New MemoryStream
            Serializer.Serialize(stream, Me)
            ' Rewinding is required because the serializer leaves the position at the end of its
            ' output. Without it, ReadToEnd would return an empty string.
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream)
            xmlString = reader.ReadToEnd
        Finally
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
            If Not (stream Is Nothing) Then
                stream.Dispose()
            End If
        End Try
        Return xmlString
    End Function

    ''' <summary>
    ''' Clears both ByRef outputs before parsing. On a failure the caller gets False, obj stays
    ''' Nothing, and exception holds the error.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTPolygonPoint, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTPolygonPoint.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Calls the three-argument overload with a local exception that is then discarded, so the
    ''' cause of a failure is lost.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTPolygonPoint) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTPolygonPoint
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' XmlReader.Create wraps the string reader. Malformed XML, or a root element other
            ' than this type, raises InvalidOperationException from Deserialize.
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), ECTPolygonPoint)
        Finally
            If Not (reader Is Nothing) Then
                reader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serializes first, so nothing touches the file if serialization throws. CreateText then
    ''' replaces any existing file's contents.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString As String
            xmlString = [Serialize]()
            Dim info As FileInfo
            info = New FileInfo(fileName)
            streamWriter = info.CreateText
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTPolygonPoint, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTPolygonPoint) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTPolygonPoint
        Dim file As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            ' Opening for read only with FileMode.Open means a missing file throws
            ' FileNotFoundException instead of a new file being created.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(file)
            Dim xmlString As String = streamReader.ReadToEnd
            streamReader.Close()
            file.Close()
            Return ECTPolygonPoint.Deserialize(xmlString)
        Finally
            If Not (file Is Nothing) Then
                file.Dispose()
            End If
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Clone() As ECTPolygonPoint
        ' Both fields are Single values, so the memberwise copy is fully independent of the
        ' original.
        Return CType(Me.MemberwiseClone(), ECTPolygonPoint)
    End Function
End Class

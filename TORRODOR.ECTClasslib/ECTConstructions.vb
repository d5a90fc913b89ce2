' Holds an array of ECTConstruction items and converts the whole object to and from XML text,
' using one XmlSerializer that every instance of the class shares. Serialize renders the object
' into a string. SaveToFile writes that string to a file, and LoadFromFile reads a file's text and
' hands it to Deserialize. The overloads with ByRef arguments wrap the throwing versions and turn
' any exception into a False result. Clone returns a shallow copy.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' The ComClass attribute exposes the type to COM, using the three constants below as its class,
''' interface and events identifiers.
''' </summary>
<Serializable(), _
ComClass(ECTConstructions.ClassId, ECTConstructions.InterfaceId, ECTConstructions.EventsId)> _
Public Class ECTConstructions
    Public Const ClassId As String = "D610B2A3-6227-4A09-9A9D-16BF5AEAA298"
    Public Const InterfaceId As String = "F64BA9FD-A4E8-49F5-A09F-CD2EF88AEB8A"
    Public Const EventsId As String = "82AC7A73-3CF2-4B07-8200-B719BEFE820F"

    ''' <summary>
    ''' Backing store for Item. XmlSerializer handles only public members, so this array is written
    ''' and read through the Item property.
    ''' </summary>
    Private itemField As ECTConstruction()

    ''' <summary>
    ''' Created on the first call to Serializer and reused afterwards, so the serializer for this
    ''' type is built once instead of on every call.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Public Property Item() As ECTConstruction()
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As ECTConstruction())
            Me.itemField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTConstructions))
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
            ' After writing, the stream position sits at the end of the XML. Rewinding to 0 lets
            ' ReadToEnd return the whole text rather than an empty string.
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream)
            xmlString = reader.ReadToEnd
        Finally
            ' Disposing the reader also closes the MemoryStream, so the later stream Dispose has
            ' no further effect.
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
    ''' Sets obj and exception to Nothing first. After a False result, obj is therefore Nothing and
    ''' exception holds whatever the parse threw.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructions, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTConstructions.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works like the three-argument form but drops the exception, so the caller learns only True
    ''' or False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructions) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructions
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' Throws InvalidOperationException when the text is not well-formed XML or its root
            ' element does not match this type. A Nothing xml fails earlier, in the StringReader
            ' constructor.
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), ECTConstructions)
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
    ''' CreateText creates the file or overwrites an existing one. WriteLine adds a line break after
    ''' the XML, and the XML reader accepts that break as trailing whitespace when the file is
    ''' loaded again.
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructions, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructions) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructions
        Dim file As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist. A missing path throws here, and the ByRef
            ' overloads turn that into a False result.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(file)
            Dim xmlString As String = streamReader.ReadToEnd
            streamReader.Close()
            file.Close()
            Return ECTConstructions.Deserialize(xmlString)
        Finally
            If Not (file Is Nothing) Then
                file.Dispose()
            End If
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Clone() As ECTConstructions
        ' MemberwiseClone copies only the field reference, so the clone and the original share one
        ' Item array. Changing an element through either object is seen by both.
        Return CType(Me.MemberwiseClone(), ECTConstructions)
    End Function
End Class

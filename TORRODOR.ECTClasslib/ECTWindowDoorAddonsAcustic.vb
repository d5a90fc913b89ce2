' Carries a Single value R and a text field R_Info, and converts the object to and from XML, using
' one XmlSerializer shared by the class. Serialize turns the object into a string, SaveToFile
' writes that string to a file, and LoadFromFile reads a file back through Deserialize. Each
' throwing method has a ByRef overload that catches the exception and returns False. Clone makes a
' memberwise copy.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' The ComClass attribute exposes the type to COM, using the three constants below as its class,
''' interface and events identifiers.
''' </summary>
<Serializable(), _
ComClass(ECTWindowDoorAddonsAcustic.ClassId, ECTWindowDoorAddonsAcustic.InterfaceId, ECTWindowDoorAddonsAcustic.EventsId)> _
Public Class ECTWindowDoorAddonsAcustic
    Public Const ClassId As String = "5BE7C58B-B62D-4938-8A28-19FC8962899B"
    Public Const InterfaceId As String = "3866309F-F25F-46DC-8E83-8E495A06305B"
    Public Const EventsId As String = "4D5025C8-9F49-461E-9C38-8E692E261CF4"

    ''' <summary>
    ''' Serialized through the R and R_Info properties as elements of those names. An R_Info of
    ''' Nothing is left out of the XML and comes back as Nothing. A missing R element loads as 0.
    ''' </summary>
    Private rField As Single
    Private r_InfoField As String

    ''' <summary>
    ''' Shared cache for the serializer of this type. It is filled by the first access to
    ''' Serializer.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Public Property R() As Single
        Get
            Return Me.rField
        End Get
        Set(ByVal value As Single)
            Me.rField = value
        End Set
    End Property

    Public Property R_Info() As String
        Get
            Return Me.r_InfoField
        End Get
        Set(ByVal value As String)
            Me.r_InfoField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTWindowDoorAddonsAcustic))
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
            ' Moves back to the start of the MemoryStream so that ReadToEnd reads everything the
            ' serializer just wrote.
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream)
            xmlString = reader.ReadToEnd
        Finally
            ' Disposing the reader closes the underlying stream as well, so the stream Dispose
            ' that follows changes nothing more.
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
    ''' Both outputs are reset to Nothing before the attempt, so a caller never sees a value left
    ''' over from an earlier call.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTWindowDoorAddonsAcustic, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTWindowDoorAddonsAcustic.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A convenience form that throws nothing and returns only True or False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTWindowDoorAddonsAcustic) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTWindowDoorAddonsAcustic
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' The cast works because the serializer was built for this exact type. Text whose root
            ' element is another type fails inside Deserialize with InvalidOperationException.
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), ECTWindowDoorAddonsAcustic)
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
    ''' The XML is built in memory before the file is opened. CreateText then creates the file or
    ''' truncates an existing one.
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTWindowDoorAddonsAcustic, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTWindowDoorAddonsAcustic) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTWindowDoorAddonsAcustic
        Dim file As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            ' FileMode.Open fails on a missing file. The ByRef overloads convert that error into a
            ' False result.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(file)
            Dim xmlString As String = streamReader.ReadToEnd
            streamReader.Close()
            file.Close()
            Return ECTWindowDoorAddonsAcustic.Deserialize(xmlString)
        Finally
            If Not (file Is Nothing) Then
                file.Dispose()
            End If
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Clone() As ECTWindowDoorAddonsAcustic
        ' R is copied by value. R_Info shares the same string instance, but strings cannot be
        ' changed in place, so setting it on one object leaves the other as it was.
        Return CType(Me.MemberwiseClone(), ECTWindowDoorAddonsAcustic)
    End Function
End Class

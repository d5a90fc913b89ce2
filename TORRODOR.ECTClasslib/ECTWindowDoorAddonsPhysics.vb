' Holds two Single values u and g, a Single ThermalBridge_Psi, a Boolean ThermalBridge_FreeInput,
' and three strings, and converts them to and from XML, using one XmlSerializer shared by the
' class. Serialize produces the XML string. SaveToFile writes that string to a file, and
' LoadFromFile reads it back through Deserialize. The ByRef overloads wrap the throwing versions,
' so failures come back as False with the caught exception. Clone returns a memberwise copy.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' The ComClass attribute exposes the type to COM, using the three constants below as its class,
''' interface and events identifiers.
''' </summary>
<Serializable(), _
ComClass(ECTWindowDoorAddonsPhysics.ClassId, ECTWindowDoorAddonsPhysics.InterfaceId, ECTWindowDoorAddonsPhysics.EventsId)> _
Public Class ECTWindowDoorAddonsPhysics
    Public Const ClassId As String = "34885B47-73D6-4D0E-AE3C-1949C1A0E947"
    Public Const InterfaceId As String = "E5AF2551-F22D-49D2-AA95-B86181913BD3"
    Public Const EventsId As String = "CF2035C0-B8BE-4819-8A9F-57F16F80EDD0"

    ''' <summary>
    ''' Each field is written through its public property, as an element named exactly like the
    ''' property, including the lowercase u, u_Info and g.
    ''' </summary>
    Private uField As Single
    Private thermalBridge_PsiField As Single
    ''' <summary>
    ''' A Boolean that defaults to False. If the element is missing from loaded XML, it stays False.
    ''' </summary>
    Private thermalBridge_FreeInputField As Boolean
    ''' <summary>
    ''' A string field left at Nothing is not written to the XML, so after a round trip it is still
    ''' Nothing and not an empty string.
    ''' </summary>
    Private thermalBridge_UniqueIDField As String
    Private thermalBridge_DescriptionField As String
    Private u_InfoField As String
    ''' <summary>
    ''' Like u, this value loads as 0 when its element is missing.
    ''' </summary>
    Private gField As Single

    ''' <summary>
    ''' Filled on the first access to Serializer and reused for every later Serialize and
    ''' Deserialize call in this class.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Public Property u() As Single
        Get
            Return Me.uField
        End Get
        Set(ByVal value As Single)
            Me.uField = value
        End Set
    End Property

    Public Property ThermalBridge_Psi() As Single
        Get
            Return Me.thermalBridge_PsiField
        End Get
        Set(ByVal value As Single)
            Me.thermalBridge_PsiField = value
        End Set
    End Property

    Public Property ThermalBridge_FreeInput() As Boolean
        Get
            Return Me.thermalBridge_FreeInputField
        End Get
        Set(ByVal value As Boolean)
            Me.thermalBridge_FreeInputField = value
        End Set
    End Property

    Public Property ThermalBridge_UniqueID() As String
        Get
            Return Me.thermalBridge_UniqueIDField
        End Get
        Set(ByVal value As String)
            Me.thermalBridge_UniqueIDField = value
        End Set
    End Property

    Public Property ThermalBridge_Description() As String
        Get
            Return Me.thermalBridge_DescriptionField
        End Get
        Set(ByVal value As String)
            Me.thermalBridge_DescriptionField = value
        End Set
    End Property

    Public Property u_Info() As String
        Get
            Return Me.u_InfoField
        End Get
        Set(ByVal value As String)
            Me.u_InfoField = value
        End Set
    End Property

    Public Property g() As Single
        Get
            Return Me.gField
        End Get
        Set(ByVal value As Single)
            Me.gField = value
        End Set
    End Property

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTWindowDoorAddonsPhysics))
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
            ' The serializer stops with the position at the end of its output. Seeking back to 0
            ' lets ReadToEnd return the full XML text.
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
    ''' obj and exception are set to Nothing before parsing. A False result therefore always comes
    ''' with obj as Nothing and the caught exception filled in.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTWindowDoorAddonsPhysics, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTWindowDoorAddonsPhysics.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Delegates to the three-argument overload and discards the exception, so the caller sees only
    ''' the Boolean.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTWindowDoorAddonsPhysics) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTWindowDoorAddonsPhysics
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            ' InvalidOperationException is raised when the XML is malformed or its root element
            ' does not match this type. A Nothing xml throws earlier, in the StringReader
            ' constructor.
            Return CType(Serializer.Deserialize(XmlReader.Create(reader)), ECTWindowDoorAddonsPhysics)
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
    ''' Serialization happens before the file is opened, so an error there leaves any existing file
    ''' untouched. Once CreateText runs, the old contents are replaced. WriteLine adds a trailing
    ''' line break, which loading ignores.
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTWindowDoorAddonsPhysics, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTWindowDoorAddonsPhysics) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTWindowDoorAddonsPhysics
        Dim file As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            ' Opening with FileMode.Open and read access needs an existing file. A missing file
            ' throws before any text is read.
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(file)
            Dim xmlString As String = streamReader.ReadToEnd
            streamReader.Close()
            file.Close()
            Return ECTWindowDoorAddonsPhysics.Deserialize(xmlString)
        Finally
            If Not (file Is Nothing) Then
                file.Dispose()
            End If
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Clone() As ECTWindowDoorAddonsPhysics
        ' All Single and Boolean fields are copied by value, and the three strings share
        ' instances. Because strings cannot be changed in place, setting any property on the clone
        ' leaves the original as it was.
        Return CType(Me.MemberwiseClone(), ECTWindowDoorAddonsPhysics)
    End Function
End Class

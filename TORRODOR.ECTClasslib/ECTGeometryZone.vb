' Holds one zone's name, ID and type strings, five Single measurements and an array of
' ECTGeometryZoneVolume items, and moves the whole object graph to and from XML text through
' XmlSerializer. SaveToFile calls Serialize and writes the string to disk. LoadFromFile reads the
' file's text and passes it to Deserialize(String). Each Boolean overload wraps a throwing
' version, turning any exception into False plus a ByRef exception. One serializer is cached for
' the whole type, and AddVolume grows the Volumes array by one element per call.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

''' <summary>
''' Exposed to COM with fixed identities from the three constants below, and to XmlSerializer, which
''' needs the public parameterless constructor and the public read/write properties.
''' </summary>
<ComClass(ECTGeometryZone.ClassId, ECTGeometryZone.InterfaceId, ECTGeometryZone.EventsId), _
 Serializable(), _
 DebuggerStepThrough, _
 System.ComponentModel.DesignerCategory("code")> _
Public Class ECTGeometryZone

    ''' <summary>
    ''' These GUIDs are the COM class, interface and event identities; changing any of them gives
    ''' COM clients that registered against the old values a different class.
    ''' </summary>
    Public Const ClassId As String = "124B9FF0-2C57-4042-AFAC-EB0FAE1295C6"
    Public Const InterfaceId As String = "022C70B5-F6D7-40CF-9E66-047C7E6B66B7"
    Public Const EventsId As String = "BFCACBB3-4F28-4D86-95B5-AA21D656AB7E"

    Private nameField As String
    Private uniqueIDField As String
    Private typeField As String
    Private volumesField() As ECTGeometryZoneVolume
    Private temperatureField As Single
    Private depthToGroundField As Single
    Private roomLengthField As Single
    Private roomWidthField As Single
    Private roomHeightField As Single

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal Value As String)
            Me.nameField = Value
        End Set
    End Property

    Public Property UniqueID() As String
        Get
            Return Me.uniqueIDField
        End Get
        Set(ByVal Value As String)
            Me.uniqueIDField = Value
        End Set
    End Property

    Public Property Type() As String
        Get
            Return Me.typeField
        End Get
        Set(ByVal Value As String)
            Me.typeField = Value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as a Volumes element whose children are Item elements, all unqualified, rather
    ''' than one element per volume named after its type.
    ''' </summary>
    <XmlArrayItemAttribute("Item", Form:=XmlSchemaForm.Unqualified, IsNullable:=False), _
    XmlArrayAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property Volumes() As ECTGeometryZoneVolume()
        Get
            Return Me.volumesField
        End Get
        Set(ByVal Value As ECTGeometryZoneVolume())
            Me.volumesField = Value
        End Set
    End Property

    Public Property Temperature() As Single
        Get
            Return Me.temperatureField
        End Get
        Set(ByVal Value As Single)
            Me.temperatureField = Value
        End Set
    End Property

    Public Property DepthToGround() As Single
        Get
            Return Me.depthToGroundField
        End Get
        Set(ByVal Value As Single)
            Me.depthToGroundField = Value
        End Set
    End Property

    Public Property RoomLength() As Single
        Get
            Return Me.roomLengthField
        End Get
        Set(ByVal Value As Single)
            Me.roomLengthField = Value
        End Set
    End Property

    Public Property RoomWidth() As Single
        Get
            Return Me.roomWidthField
        End Get
        Set(ByVal Value As Single)
            Me.roomWidthField = Value
        End Set
    End Property

    Public Property RoomHeight() As Single
        Get
            Return Me.roomHeightField
        End Get
        Set(ByVal Value As Single)
            Me.roomHeightField = Value
        End Set
    End Property

#Region " Serialization "
    ' ******************************* SERIALIZATION ******************************************

    Private Shared sSerializer As XmlSerializer
    ''' <summary>
    ''' Built on first use and then reused by every instance and every shared call, because
    ''' constructing an XmlSerializer for a type is costly.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTGeometryZone))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String
        Dim sReader As StreamReader = Nothing
        Dim mem As MemoryStream = Nothing
        Try

            Dim s As String
            mem = New MemoryStream
            Serializer.Serialize(mem, Me)

            ' The serializer leaves the position at the end of the stream; without rewinding,
            ' ReadToEnd would return an empty string.
            mem.Seek(0, SeekOrigin.Begin)
            sReader = New StreamReader(mem)
            s = sReader.ReadToEnd()

            Return s

        Finally
            If Not sReader Is Nothing Then
                sReader.Dispose()
            End If

            If Not mem Is Nothing Then
                mem.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' obj is cleared before the attempt, so on failure the caller gets False, obj as Nothing and
    ''' the caught exception, never a partly built object.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryZone, _
        ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the three-argument form, but the exception is thrown away, leaving only True or
    ''' False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryZone) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTGeometryZone
        Dim streamReader As StringReader = Nothing
        Try
            Dim obj As ECTGeometryZone

            streamReader = New StringReader(xml)
            ' Throws on malformed XML or on a root element that does not match this type; the
            ' catching overloads above turn that into False.
            obj = CType(Serializer.Deserialize(XmlReader.Create(streamReader)), ECTGeometryZone)
            Return obj

        Finally
            If Not streamReader Is Nothing Then
                streamReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing

        Try
            Dim xml As String
            Dim finfo As System.IO.FileInfo

            xml = Me.Serialize
            finfo = New System.IO.FileInfo(fileName)

            ' CreateText creates the file or overwrites an existing one, so an earlier zone saved
            ' under the same name is replaced, not appended to.
            streamWriter = finfo.CreateText
            streamWriter.WriteLine(xml)
            streamWriter.Close()

        Finally
            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryZone, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            Return True
        Catch e As Exception
            exception = e
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryZone) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTGeometryZone
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileMode.Open throws when the file does not exist rather than creating it.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()
            ' The whole file is read and both streams are closed before parsing, so the file is
            ' released even when Deserialize then throws.
            sr.Close()
            fs.Close()

            Return Deserialize(xml)

        Finally
            If Not fs Is Nothing Then
                fs.Dispose()
            End If
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

#End Region

    ''' <summary>
    ''' MemberwiseClone copies fields only: the clone shares the same Volumes array and the same
    ''' volume objects, so editing a volume through either zone shows in both. A later AddVolume on
    ''' one zone gives it a new array, after which the other keeps the old one.
    ''' </summary>
    Public Overridable Function Clone() As ECTGeometryZone
        Return CType(Me.MemberwiseClone, ECTGeometryZone)
    End Function

    ''' <summary>
    ''' A Nothing argument is stored as an element like any other. Each call copies the whole array,
    ''' so adding n volumes one by one costs time proportional to n squared.
    ''' </summary>
    Public Sub AddVolume(ByVal pECTGeometryZoneVolume As ECTGeometryZoneVolume)
        Dim pECTGeometryZoneVolumes() As ECTGeometryZoneVolume
        If Me.Volumes Is Nothing Then
            pECTGeometryZoneVolumes = New ECTGeometryZoneVolume(0) {}
            Me.Volumes = pECTGeometryZoneVolumes
        Else
            pECTGeometryZoneVolumes = Me.Volumes()
            ' ReDim Preserve allocates a new array and copies the old elements into it, e.g. three
            ' volumes (UBound 2) become four slots (UBound 3), and the new one lands at index 3.
            ReDim Preserve pECTGeometryZoneVolumes(UBound(Me.Volumes) + 1)
            Me.Volumes = pECTGeometryZoneVolumes
        End If
        ' Whichever branch ran, UBound now points at the single empty slot: 0 for a new array, the
        ' old UBound plus one otherwise.
        Me.Volumes(UBound(Me.Volumes)) = pECTGeometryZoneVolume
    End Sub

End Class

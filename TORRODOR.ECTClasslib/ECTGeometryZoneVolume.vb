' Holds one volume entry of a geometry zone: a name, a ENUMECTGeometryVolumeType value, Sign and
' Parameters strings and a Single Volume value. ECTGeometryZone keeps these in its Volumes array
' and serializes them as part of itself, but this class can also be written and read on its own.
' Serialize and Deserialize(String) move between the object and XML text, SaveToFile and
' LoadFromFile add file input and output on top of them, and the Boolean overloads report failure
' through a return value and a ByRef exception instead of throwing.
Option Explicit On 
Option Strict On

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

''' <summary>
''' Needs a public parameterless constructor and public read/write properties for XmlSerializer,
''' both for its own methods and when a zone serializes its Volumes.
''' </summary>
<Serializable(), _
 System.ComponentModel.DesignerCategory("code"), _
 DebuggerStepThrough, _
 ComClass(ECTGeometryZoneVolume.ClassId, ECTGeometryZoneVolume.InterfaceId, ECTGeometryZoneVolume.EventsId)> _
Public Class ECTGeometryZoneVolume

    ''' <summary>
    ''' Fixed COM identities for this class, its interface and its events; new values would make COM
    ''' clients see a different class.
    ''' </summary>
    Public Const ClassId As String = "1D6665F6-6C15-4C5A-B089-35284C445895"
    Public Const InterfaceId As String = "6A18994A-78A9-4C01-AC06-26311AC1127C"
    Public Const EventsId As String = "B84C264D-5449-43A4-BF18-AF015B115E5D"

    Private nameField As String
    Private typeField As ENUMECTGeometryVolumeType
    Private signField As String
    Private parametersField As String
    Private volumeField As Single

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal Value As String)
            Me.nameField = Value
        End Set
    End Property

    Public Property Type() As ENUMECTGeometryVolumeType
        Get
            Return Me.typeField
        End Get
        Set(ByVal Value As ENUMECTGeometryVolumeType)
            Me.typeField = Value
        End Set
    End Property

    Public Property Sign() As String
        Get
            Return Me.signField
        End Get
        Set(ByVal Value As String)
            Me.signField = Value
        End Set
    End Property

    Public Property Parameters() As String
        Get
            Return Me.parametersField
        End Get
        Set(ByVal Value As String)
            Me.parametersField = Value
        End Set
    End Property

    Public Property Volume() As Single
        Get
            Return Me.volumeField
        End Get
        Set(ByVal Value As Single)
            Me.volumeField = Value
        End Set
    End Property

#Region " Serialization "
    ' ******************************* SERIALIZATION ******************************************

    Private Shared sSerializer As XmlSerializer
    ''' <summary>
    ''' Created once, when first needed, and shared by every instance, so the cost of building the
    ''' serializer is paid only once per type.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTGeometryZoneVolume))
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

            ' Rewinds to the start so the reader sees the XML just written; otherwise ReadToEnd
            ' would find nothing after the current position.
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
    ''' Sets obj to Nothing before trying, so False always comes with obj as Nothing and the
    ''' exception that stopped the parse.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryZoneVolume, _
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
    ''' Passes Nothing for the exception, so the caller learns only whether parsing worked.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryZoneVolume) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTGeometryZoneVolume
        Dim streamReader As StringReader = Nothing
        Try
            Dim obj As ECTGeometryZoneVolume

            streamReader = New StringReader(xml)
            ' Parsing fails with an exception if the text is not well formed or its root does not
            ' match this type.
            obj = CType(Serializer.Deserialize(XmlReader.Create(streamReader)), ECTGeometryZoneVolume)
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

            ' CreateText overwrites an existing file of that name, and WriteLine adds a line break
            ' after the XML text.
            streamWriter = finfo.CreateText
            streamWriter.WriteLine(xml)
            streamWriter.Close()

        Finally
            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the throwing LoadFromFile: any failure, whether the file is missing, cannot be read or
    ''' holds bad XML, becomes False, obj as Nothing and the exception.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryZoneVolume, ByRef exception As Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryZoneVolume) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTGeometryZoneVolume
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' Opened read-only and only if the file already exists; a missing file throws here,
            ' before any parsing.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()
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
    ''' A shallow field copy: since every field is a string, an enum or a Single, editing the copy
    ''' does not change the original.
    ''' </summary>
    Public Overridable Function Clone() As ECTGeometryZoneVolume
        Return CType(Me.MemberwiseClone, ECTGeometryZoneVolume)
    End Function

End Class

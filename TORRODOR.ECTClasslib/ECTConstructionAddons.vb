' ECTConstructionAddons holds the extra data of a construction: its layer array, physics and
' acoustic objects, input type and a flag. It uses the same XML round-trip pattern as
' ECTConstruction, with its own cached serializer, a throwing Serialize, Deserialize, SaveToFile
' and LoadFromFile, and Boolean overloads that catch errors. It is serialized as a nested element
' of ECTConstruction, but it can also be saved and loaded on its own. The constructor creates
' Physics and Acustic but leaves Layers as Nothing until AddLayer or deserialization fills it.
Option Strict On

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

<Serializable()> _
<ComClass(ECTConstructionAddons.ClassId, ECTConstructionAddons.InterfaceId, ECTConstructionAddons.EventsId)> _
Public Class ECTConstructionAddons

#Region "COM GUIDs"
    Public Const ClassId As String = "1CBB2A5D-4D94-4F99-B998-C428C7CB2622"
    Public Const InterfaceId As String = "62827133-0665-46DF-8F60-191FC8C6A29C"
    Public Const EventsId As String = "6BABF670-D10C-48E4-BE94-72AE4FDE5289"
#End Region

#Region "Properties"
    ''' <summary>
    ''' The layers go into a wrapper element whose children are unqualified elements named Item.
    ''' IsNullable False means null entries get no element at all. Changing these attributes changes
    ''' the file format.
    ''' </summary>
    <XmlArray(Form:=Schema.XmlSchemaForm.Unqualified)> _
    <XmlArrayItem("Item", Form:=Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property Layers As ECTConstructionAddonsLayer()
    Public Property Physics As ECTConstructionAddonsPhysics
    Public Property Acustic As ECTConstructionAddonsAcustic
    Public Property InputType As ENUMConstructionInputType
    ''' <summary>
    ''' A plain Boolean, so it is False on a new object and after loading XML that lacks the
    ''' element.
    ''' </summary>
    Public Property WeaklyVentilatedAirLayerConfinementDone As Boolean ' Wurde er schon eingschränkt???
#End Region

#Region "Serialization"
    ' XML Serialisierung
    Private Shared sSerializer As XmlSerializer
    ''' <summary>
    ''' This cache is separate from ECTConstruction's, because each serializer is built for its own
    ''' root type.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionAddons))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Produces XML for this object alone, with this class as the root element, not as part of a
    ''' construction. The rewind to the start is needed for the same reason as in ECTConstruction.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Serialize = Nothing

        Dim xmlStream As MemoryStream = Nothing
        Dim xmlReader As StreamReader = Nothing
        xmlStream = Nothing
        Try
            xmlStream = New MemoryStream
            Serializer.Serialize(xmlStream, Me)
            xmlStream.Seek(0, SeekOrigin.Begin)

            xmlReader = New StreamReader(xmlStream)
            Serialize = xmlReader.ReadToEnd()
        Finally
            If (Not xmlReader Is Nothing) Then xmlReader.Dispose()
            If (Not xmlStream Is Nothing) Then xmlStream.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Catches every exception: on failure obj is Nothing, exception holds the cause and the result
    ''' is False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionAddons, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionAddons) As Boolean
        ' The captured exception is thrown away here, and only the Boolean result reaches the
        ' caller.
        Deserialize = Deserialize(xml, obj, Nothing)
    End Function
    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionAddons
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(stringReader)), ECTConstructionAddons)
        Finally
            If (Not stringReader Is Nothing) Then stringReader.Dispose()
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            SaveToFile = True
        Catch ex As Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    ''' <summary>
    ''' The XML is built before the file is created, so a failure does not truncate an existing
    ''' file. An existing file is overwritten.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim xmlString As String = Serialize()

            Dim fileInfo As New FileInfo(fileName)
            streamWriter = fileInfo.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not streamWriter Is Nothing) Then streamWriter.Dispose()
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionAddons, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch ex As Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionAddons) As Boolean
        LoadFromFile = LoadFromFile(fileName, obj, Nothing)
    End Function
    ''' <summary>
    ''' Throws if the file is missing or the XML is invalid. The file is read fully and closed
    ''' before parsing.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionAddons
        Dim file As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString As String = sr.ReadToEnd()
            sr.Close()
            file.Close()

            LoadFromFile = Deserialize(xmlString)
        Finally
            If (Not file Is Nothing) Then file.Dispose()
            If (Not sr Is Nothing) Then sr.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' This is a shallow copy, so the clone shares the Layers array and the Physics and Acustic
    ''' objects with the original.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstructionAddons
        Clone = CType(Me.MemberwiseClone(), ECTConstructionAddons)
    End Function
#End Region

#Region "Constructor"
    Public Sub New()
        ' Acustic and Physics are created here, but Layers is not, so code reading Layers must
        ' allow for Nothing.
        Acustic = New ECTConstructionAddonsAcustic
        Physics = New ECTConstructionAddonsPhysics
    End Sub
#End Region
#Region "Public Methoden - Interface Implementierung"
#End Region

#Region "Public Methoden"
    ''' <summary>
    ''' Hands the current Layers array, which may still be Nothing, to Tools.AddToCollection
    ''' together with the new layer.
    ''' </summary>
    Public Sub AddLayer(ByVal pLayer As ECTConstructionAddonsLayer)
        Tools.AddToCollection(Layers, pLayer)
    End Sub
#End Region

End Class

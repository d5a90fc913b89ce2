' Wraps a single Addons reference, serialized as a nested element, and converts the whole object
' graph to and from XML. One lazily created XmlSerializer for this class also covers the nested
' type. All string, file and Boolean-returning overloads end in Serialize or Deserialize(xml).
' Clone is shallow, so a clone and its source share the same Addons object.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' XmlSerializer does not use Serializable; it maps the public Addons property. ComClass exposes
''' the class to COM under the constants below, which must not change once COM clients are
''' registered.
''' </summary>
<Serializable()> _
<ComClass(ECTConstructionRes.ClassId, ECTConstructionRes.InterfaceId, ECTConstructionRes.EventsId)> _
Public Class ECTConstructionRes


#Region "COM GUIDs"
    Public Const ClassId As String = "B69580F9-FF0B-431C-B51B-637F750E45CB"
    Public Const InterfaceId As String = "4CB831B3-FC02-46E1-B6B5-0B02E5004AB3"
    Public Const EventsId As String = "73685D6C-262B-42B1-A5B6-C8DB6B6A058F"
#End Region

    ''' <summary>
    ''' When this is Nothing, XmlSerializer omits the Addons element and a reload leaves it Nothing.
    ''' </summary>
    Private addonsField As ECTConstructionResAddons

    Public Property Addons() As ECTConstructionResAddons
        Get
            Return Me.addonsField
        End Get
        Set(ByVal value As ECTConstructionResAddons)

            Me.addonsField = value
        End Set
    End Property

#Region "serialization/storage routines"
    ' Singleton 
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Creating the serializer also analyses the Addons type, so it is done once and the instance
    ''' is reused by all later calls.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionRes))
            End If
            Return sSerializer
        End Get
    End Property

    ' 
    ' --- serialize to string
    ' 
    ''' <summary>
    ''' Serializes the current object into an XML document
    ''' </summary>
    ''' <returns>string containing XML document</returns>
    Public Overridable Function Serialize() As String
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            stream = New MemoryStream()
            ' Serialize to the stream
            Serializer.Serialize(stream, Me)

            ' Rewing and read into a string
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream)
            ' Rewinding first matters: after serializing, the position is at the end and ReadToEnd
            ' would return an empty string.
            Return reader.ReadToEnd()
        Finally
            ' The reader's Dispose closes the memory stream too, so the second Dispose does
            ' nothing more; the Finally also runs when serialization throws.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            If stream IsNot Nothing Then
                stream.Dispose()
            End If
        End Try
    End Function


    ' 
    ' --- Deserialize from string, file or stream
    ' 
    ''' <summary>
    ''' Deserializes an xml string into an object of this class
    ''' </summary>
    ''' <param name="xml">string containing an XML document</param>
    ''' <param name="obj">Out parameter that receives the deserialized object. 
    ''' null if an exception is thrown</param>
    ''' <param name="exception">out parameter receiving the exception if
    ''' one is thrown.</param>
    ''' <returns>true if successful, False if not</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionRes, ByRef [exception] As Exception) _
        As Boolean
        ' Cleared before trying, so on failure obj is Nothing and exception carries the cause.
        [exception] = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            ' Errors in the nested Addons content are caught here too, as
            ' InvalidOperationException from XmlSerializer, and are reported as False.
            [exception] = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionRes) As Boolean
        Dim [exception] As Exception = Nothing
        Return Deserialize(xml, obj, [exception])
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionRes
        Dim Reader As StringReader = Nothing
        Try
            Reader = New StringReader(xml)
            ' A root element that does not match this class throws rather than returning, so the
            ' cast always receives this type.
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(Reader)), ECTConstructionRes)
        Finally
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try
    End Function


    ' 
    ' --- Save to file 
    ' 
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef [exception] As Exception) As Boolean
        [exception] = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim writer As StreamWriter = Nothing
        Try
            ' Serializing before CreateText means an error anywhere in the object graph leaves an
            ' existing file untouched.
            Dim xml As String = Serialize()

            Dim file As New FileInfo(fileName)
            writer = file.CreateText()
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If writer IsNot Nothing Then
                writer.Dispose()
            End If
        End Try
    End Sub

    ' 
    ' --- Load from file
    ' 
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionRes, ByRef [exception] As Exception) As _
        Boolean
        [exception] = Nothing
        obj = Nothing
        Try
            ' FileNotFoundException for a missing file and deserialization errors are both turned
            ' into False with obj Nothing.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionRes) As Boolean
        Dim [exception] As Exception = Nothing
        Return LoadFromFile(fileName, obj, [exception])
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionRes
        Dim fs As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(fs)

            ' The file is read completely and closed before the XML is parsed.
            Dim xml As String = reader.ReadToEnd()
            reader.Close()
            fs.Close()
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "cloning support"
    ' 
    ' --- Friendly clone method with typecast 
    ' 
    Public Overridable Shadows Function Clone() As ECTConstructionRes
        ' MemberwiseClone copies only the Addons reference, so changing a member of Addons through
        ' the clone also changes it for this instance. Assigning a new Addons to the clone does
        ' not affect this instance.
        Return DirectCast(Me.MemberwiseClone(), ECTConstructionRes)
    End Function

#End Region

End Class

' Holds an array of ECTConstructionRes entries in Item and converts the whole collection,
' including each entry's nested content, to and from XML. A single cached XmlSerializer for this
' class drives every path. The string, file and exception-capturing overloads all end in Serialize
' or Deserialize(xml). Clone is shallow and shares the array with its source.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' ComClass makes the class visible to COM with the constants below. XML conversion ignores
''' Serializable and uses the public Item property.
''' </summary>
<Serializable()> _
<ComClass(ECTConstructionsRes.ClassId, ECTConstructionsRes.InterfaceId, ECTConstructionsRes.EventsId)> _
Public Class ECTConstructionsRes

#Region "COM GUIDs"
    Public Const ClassId As String = "EA106FB5-01AA-41E5-899D-C4F20EA10E96"
    Public Const InterfaceId As String = "91660FE0-5496-4CDF-9067-74DBDB10EF82"
    Public Const EventsId As String = "A8807EDC-71D0-4F47-B042-3DBC7E84AD71"
#End Region

    ''' <summary>
    ''' Nothing by default; XmlSerializer then omits the Item element, and a reload leaves the array
    ''' Nothing.
    ''' </summary>
    Private itemField() As ECTConstructionRes

    Public Property Item() As ECTConstructionRes()
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As ECTConstructionRes())

            Me.itemField = value
        End Set
    End Property

#Region "serialization/storage routines"
    ' Singleton 
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Built on first use and reused, so the type analysis of this class, its entries and their
    ''' nested members runs only once.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionsRes))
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
        ' Example: with two entries in Item, the document holds one Item element containing two
        ' ECTConstructionRes elements in array order.
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            stream = New MemoryStream()
            ' Serialize to the stream
            Serializer.Serialize(stream, Me)

            ' Rewing and read into a string
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream)
            ' This reads from the start only because of the seek above, since the serializer
            ' leaves the position at the end.
            Return reader.ReadToEnd()
        Finally
            ' Disposing the reader also closes the memory stream, making the following stream
            ' Dispose a no-op.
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
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionsRes, ByRef [exception] As Exception) _
        As Boolean
        [exception] = Nothing
        ' Reset before the attempt, so a failed call reports obj Nothing together with the
        ' exception.
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            ' A problem in any single entry fails the whole call, and no partial array is
            ' returned.
            [exception] = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionsRes) As Boolean
        Dim [exception] As Exception = Nothing
        Return Deserialize(xml, obj, [exception])
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionsRes
        Dim Reader As StringReader = Nothing
        Try
            Reader = New StringReader(xml)
            ' On success, the array is rebuilt with its entries in document order.
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(Reader)), ECTConstructionsRes)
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
            ' The XML for all entries is built before the file is opened, so a failure leaves an
            ' existing file as it was.
            Dim xml As String = Serialize()

            Dim file As New FileInfo(fileName)
            ' CreateText overwrites an existing file or creates a new one.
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
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionsRes, ByRef [exception] As Exception) As _
        Boolean
        [exception] = Nothing
        obj = Nothing
        Try
            ' Missing files and unparsable content both come back as False with obj Nothing.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionsRes) As Boolean
        Dim [exception] As Exception = Nothing
        Return LoadFromFile(fileName, obj, [exception])
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionsRes
        Dim fs As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist, and FileAccess.Read leaves it unmodified.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(fs)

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
    Public Overridable Shadows Function Clone() As ECTConstructionsRes
        ' MemberwiseClone copies only the array reference, so replacing an entry through the
        ' clone's Item also changes this instance. Assigning a new array to the clone does not
        ' affect this instance.
        Return DirectCast(Me.MemberwiseClone(), ECTConstructionsRes)
    End Function

#End Region

End Class

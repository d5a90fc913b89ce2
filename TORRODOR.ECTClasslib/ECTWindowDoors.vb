' Holds a set of window and door objects as an array, so the whole set can be written to and read
' from one XML document or file. The serializing members work as in the single-object classes: a
' shared XmlSerializer built on first use, a string round trip through memory, file wrappers
' around it, and Boolean overloads that report failure instead of throwing. Because the serializer
' follows public properties, each element of Item is written with its full Addons tree.
Imports System.IO
Imports System.Xml.Serialization
Imports TORRODOR.Utilities

<Serializable()> _
<ComClass(ECTWindowDoors.ClassId, ECTWindowDoors.InterfaceId, ECTWindowDoors.EventsId)> _
Public Class ECTWindowDoors

    ''' <summary>
    ''' Fixed COM identities; changing them gives the type a new identity for COM clients already
    ''' bound to it.
    ''' </summary>
    Public Const ClassId As String = "2E979961-B7D5-4FB2-AF1C-23A9C816CB3E"
    Public Const InterfaceId As String = "96F34FDE-1562-405E-B4FE-40DC5F7AF33B"
    Public Const EventsId As String = "B8461511-19A0-4CDF-A06F-049C07F02A7B"

    ''' <summary>
    ''' Backing store for Item; it is Nothing until assigned, and the property passes the array
    ''' itself in and out, not a copy.
    ''' </summary>
    Private itemField() As TORRODOR.ECTClasslib.ECTWindowDoor
    Private Shared sSerializer As XmlSerializer

#Region "Methods / Functions"

    ' ******************************************************
    ' * SERIALIZING / DESERIALIZING / XML
    ' ******************************************************
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built on first use and then reused by every instance.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTWindowDoors))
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

            ' Rewinds after writing; without it ReadToEnd would return an empty string.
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
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoors, ByRef exception As System.Exception) As Boolean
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

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoors) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function

    Public Overloads Shared Function Deserialize(ByVal xml As String) As TORRODOR.ECTClasslib.ECTWindowDoors
        Dim stream As StringReader = Nothing

        Try
            stream = New StringReader(xml)
            ' Parses the whole set in one pass; a document with no items leaves Item as Nothing,
            ' so callers must handle a null array as well as an empty one.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(stream)), ECTWindowDoors)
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

            ' CreateText overwrites any existing file, so the whole set is replaced on each save.
            streamWriter = xmlFile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoors, ByRef exception As System.Exception) As Boolean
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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoors) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As TORRODOR.ECTClasslib.ECTWindowDoors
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

    Public Overridable Function Clone() As TORRODOR.ECTClasslib.ECTWindowDoors
        ' Shallow copy: the clone and the original share one Item array, so replacing an element
        ' in either is visible in both.
        Return DirectCast(Me.MemberwiseClone(), ECTWindowDoors)
    End Function


#End Region

#Region "Properties"
    ' ******************************************************
    ' * PROPERTIES
    ' ******************************************************
    Public Property Item() As TORRODOR.ECTClasslib.ECTWindowDoor()
        Get
            ' Hands out the stored array itself, so changing an element through it changes this
            ' collection.
            Return Me.itemField
        End Get
        Set(ByVal value() As TORRODOR.ECTClasslib.ECTWindowDoor)
            Me.itemField = value
        End Set
    End Property
#End Region

End Class

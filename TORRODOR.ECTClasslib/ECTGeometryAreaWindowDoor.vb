' Holds one window or door entry of a geometry area and moves it to and from XML text and files.
' The entry has an ID string, a Single count, a growable array of generic parameters and an
' in-memory window/door reference. Serialize and the one-argument Deserialize do the XML work
' through one cached XmlSerializer, and SaveToFile and LoadFromFile add the file step around them.
' The Boolean overloads run the throwing versions and turn any exception into False plus a ByRef
' value. The WindowDoor reference is excluded from XML, so it survives Clone but not a
' save-and-load round trip.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices


<Serializable()> _
<ComClass("EC974772-9D69-48CB-A9E7-32BF29B5AA94", "CD2CE126-5C90-4615-8A08-FA565312CFB0", "A692AC56-0E5A-4608-A8AF-AB8D36118638")> _
Public Class ECTGeometryAreaWindowDoor
    Public Const ClassId As String = "EC974772-9D69-48CB-A9E7-32BF29B5AA94"
    Public Const InterfaceId As String = "CD2CE126-5C90-4615-8A08-FA565312CFB0"
    Public Const EventsId As String = "A692AC56-0E5A-4608-A8AF-AB8D36118638"

    Private eCTWindowDoorUniqueIDField As String
    Private countField As Single
    Private genericParametersField() As ECTGeometryGenericParameter

    ''' <summary>
    ''' Kept public and parameterless because XmlSerializer and ComClass both create instances
    ''' through it; Deserialize and LoadFromFile depend on it.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property ECTWindowDoorUniqueID() As String
        Get
            Return Me.eCTWindowDoorUniqueIDField
        End Get
        Set(value As String)
            Me.eCTWindowDoorUniqueIDField = value
        End Set
    End Property

    Public Property Count() As Single
        Get
            Return Me.countField
        End Get
        Set(value As Single)
            Me.countField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a GenericParameters element with one unqualified Item child per entry.
    ''' </summary>
    <XmlArrayItem("Item", Form:=Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    <XmlArray(Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property GenericParameters() As ECTGeometryGenericParameter()
        Get
            Return Me.genericParametersField
        End Get
        Set(value As ECTGeometryGenericParameter())
            Me.genericParametersField = value
        End Set
    End Property

    ''' <summary>
    ''' Built on first use and then shared by every instance, because constructing an XmlSerializer
    ''' is costly and its result does not change.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As xmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New xmlSerializer(GetType(ECTGeometryAreaWindowDoor))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes the XML into a memory buffer and reads it back as text. The Seek is needed because
    ''' after serializing the position sits at the end, and ReadToEnd would otherwise return an
    ''' empty string.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim r As StreamReader = Nothing
        Dim m As MemoryStream = Nothing
        Try
            m = New MemoryStream
            Serializer.Serialize(m, Me)
            m.Seek(0, SeekOrigin.Begin)
            r = New StreamReader(m)
            Serialize = r.ReadToEnd
        Finally
            ' Disposing the reader also closes the MemoryStream, so the second Dispose does no
            ' extra work. It still matters when the reader was never created.
            If Not r Is Nothing Then
                r.Dispose()
            End If
            If Not m Is Nothing Then
                m.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Clears both outputs first, so on failure obj is Nothing and exception holds the error, and
    ''' on success exception stays Nothing. Errors are caught and returned, not thrown.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryAreaWindowDoor, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryAreaWindowDoor) As Boolean
        ' Passing Nothing for the ByRef exception discards the error and leaves only the Boolean
        ' result.
        Return Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' Throws on bad input. A Nothing string fails in the StringReader constructor, and malformed
    ''' XML or a root element of another type makes the serializer throw InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTGeometryAreaWindowDoor
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(stringReader)), ECTGeometryAreaWindowDoor)
        Finally
            If Not stringReader Is Nothing Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As StreamWriter = Nothing
        Try
            ' Serializing happens before the file is opened, so a serialization error leaves any
            ' existing file untouched.
            Dim xmlString As String = Serialize()
            Dim xmlfile As FileInfo = New FileInfo(fileName)
            ' CreateText writes UTF-8, and WriteLine adds a line break after the XML.
            streamWriter = xmlfile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            ' Runs when writing throws, so the file handle is still released. After the normal
            ' Close this Dispose does nothing more.
            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryAreaWindowDoor, ByRef exception As Exception) As Boolean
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

    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryAreaWindowDoor) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    ''' <summary>
    ''' FileMode.Open throws FileNotFoundException when the file does not exist. The whole text is
    ''' read and both streams are closed before parsing, so the file is not held open while
    ''' Deserialize runs.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As ECTGeometryAreaWindowDoor
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try
            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream)
            Dim xmlString As String = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()
            Return Deserialize(xmlString)
        Finally
            If Not fileStream Is Nothing Then
                fileStream.Dispose()
            End If
            If Not streamReader Is Nothing Then
                streamReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Makes a shallow copy, so the clone shares the GenericParameters array and the WindowDoor
    ''' object with the original, and editing an element shows in both. AddGenericParameter builds a
    ''' new array, so it separates only the side it runs on. Example: both sides start with 2
    ''' parameters, and clone.AddGenericParameter gives the clone 3 while the original keeps 2.
    ''' </summary>
    Public Overridable Function Clone() As ECTGeometryAreaWindowDoor
        Return CType(Me.MemberwiseClone, ECTGeometryAreaWindowDoor)
    End Function
    ''' <summary>
    ''' Excluded from XML, so the reference is lost after Serialize then Deserialize, or SaveToFile
    ''' then LoadFromFile. The getter just returns the stored reference.
    ''' </summary>
    <XmlIgnore()> _
    Public Property WindowDoor() As ECTWindowDoor
        Get
            Dim pECTWindowDoor As ECTWindowDoor

            pECTWindowDoor = mVarWindowDoor

            WindowDoor = pECTWindowDoor

        End Get
        Set(value As ECTWindowDoor)
            mVarWindowDoor = value
        End Set
    End Property
    Dim mVarWindowDoor As ECTWindowDoor
    ''' <summary>
    ''' Grows the array by one slot per call and stores the new entry last, copying the whole array
    ''' each time. Example: Nothing becomes a 1-slot array with the entry at index 0. With 3 entries
    ''' UBound is 2, ReDim Preserve makes 4 slots and the entry goes to index 3.
    ''' </summary>
    Public Sub AddGenericParameter(ByVal pECTGenericGeometryParameter As ECTGeometryGenericParameter)
        If GenericParameters Is Nothing Then
            ReDim GenericParameters(0)
        Else
            ReDim Preserve GenericParameters(UBound(GenericParameters) + 1)
        End If
        GenericParameters(UBound(GenericParameters)) = pECTGenericGeometryParameter
    End Sub

End Class

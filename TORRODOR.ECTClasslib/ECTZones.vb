' Holds the list of zones as a single array and converts the whole list to and from XML text and
' files, including every zone and its assigned units. Its serializer handles the nested ECTZone
' and ECTZoneAssignedECTGeometryUnit types itself, so one Serialize or LoadFromFile call covers
' the entire tree. The Boolean overloads of Deserialize, SaveToFile and LoadFromFile wrap the
' throwing versions and report failure through their return value and a ByRef exception.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

<Serializable()> _
<ComClass("C6DAD11A-CA67-4CA5-90F1-FAF016C34C99", "615E9727-3381-4965-953D-BF839AA85554", "8BD01A66-F578-403F-A59D-0325A11E13CF")> _
Public Class ECTZones
    ''' <summary>
    ''' ComClass uses this class ID, so keep both in step.
    ''' </summary>
    Public Const ClassId As String = "C6DAD11A-CA67-4CA5-90F1-FAF016C34C99"
    Public Const InterfaceId As String = "615E9727-3381-4965-953D-BF839AA85554"
    Public Const EventsId As String = "8BD01A66-F578-403F-A59D-0325A11E13CF"

    Private itemField() As ECTZone

    ''' <summary>
    ''' Kept public and parameterless for XmlSerializer and ComClass instance creation.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Has no XmlArray attribute, so it is written as an Item element whose children use the
    ''' default element name ECTZone. A Nothing array leaves the element out and loads back as
    ''' Nothing.
    ''' </summary>
    Public Property Item() As ECTZone()
        Get
            Return Me.itemField
        End Get
        Set(value As ECTZone())
            Me.itemField = value
        End Set
    End Property

    ''' <summary>
    ''' Built once and reused; it also covers the nested zone and unit types.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get

            If sSerializer Is Nothing Then
                sSerializer = New xmlSerializer(GetType(ECTZones))
            End If
            Return sSerializer

        End Get
    End Property

    ''' <summary>
    ''' The buffer is rewound before reading. Otherwise ReadToEnd starts at the end and yields an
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
            If Not r Is Nothing Then
                r.Dispose()
            End If
            If Not m Is Nothing Then
                m.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Clears obj and exception first, so a failed parse leaves obj Nothing and the error in
    ''' exception.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTZones, ByRef exception As Exception) As Boolean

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
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTZones) As Boolean

        Return Deserialize(xml, obj, Nothing)

    End Function

    ''' <summary>
    ''' Throws for a Nothing string, malformed XML or a root element other than ECTZones.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTZones

        Dim stringReader As StringReader = Nothing
        Try

            stringReader = New StringReader(xml)

            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(stringReader)), ECTZones)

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
            ' Building the XML first means a serialization error leaves an existing file
            ' unchanged.
            Dim xmlString As String = Serialize()
            ' Create the file - replace any previous version.
            Dim xmlfile As FileInfo = New FileInfo(fileName)
            ' Writes UTF-8 text with a trailing line break.
            streamWriter = xmlfile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()

        Finally

            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTZones, ByRef exception As Exception) As Boolean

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
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTZones) As Boolean

        Return LoadFromFile(fileName, obj, Nothing)

    End Function

    ''' <summary>
    ''' FileMode.Open throws FileNotFoundException for a missing file. Reading finishes and both
    ''' streams close before Deserialize parses the text.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As ECTZones

        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try

            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream)

            ' Read in the Xml contained within the file.
            Dim xmlString As String
            xmlString = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()

            ' Create an instance of this type from the Xml.
            LoadFromFile = Deserialize(xmlString)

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
    ''' Makes a shallow copy, so the clone shares the same ECTZone array and zone objects, and
    ''' editing a zone through either side shows in both. Assigning a new array to Item on one side
    ''' separates them.
    ''' </summary>
    Public Overridable Function Clone() As ECTZones

        Return CType(Me.MemberwiseClone, ECTZones)

    End Function
End Class

' Describes one zone and converts it to and from XML text and files. A zone has a name, a unique
' ID, a type string and an array of assigned geometry units. Serialize and the one-argument
' Deserialize work through one lazily built XmlSerializer, and SaveToFile and LoadFromFile add
' reading or writing a whole file. The Boolean overloads wrap the throwing versions, so callers
' get False and the exception instead. A zone nested in an ECTZones list is written by that list's
' serializer rather than by this class's Serialize.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

<Serializable()> _
<ComClass("8A35812E-E79F-4187-A24F-8805DCFBE9B0", "D9688A42-B319-41B2-B04E-F170A3338519", "CF0C67EA-830F-4AC5-A6EA-95E783BE1EC7")> _
Public Class ECTZone
    Public Const ClassId As String = "8A35812E-E79F-4187-A24F-8805DCFBE9B0"
    Public Const InterfaceId As String = "D9688A42-B319-41B2-B04E-F170A3338519"
    Public Const EventsId As String = "CF0C67EA-830F-4AC5-A6EA-95E783BE1EC7"

    Private nameField As String
    Private uniqueIDField As String
    Private typeField As String
    Private assignedECTGeometryUnitsField() As ECTZoneAssignedECTGeometryUnit

    ''' <summary>
    ''' Must stay public and parameterless, because XmlSerializer and ComClass create instances
    ''' through it.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property UniqueID() As String
        Get
            Return Me.uniqueIDField
        End Get
        Set(value As String)
            Me.uniqueIDField = value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Type is a Visual Basic keyword; the XML element is still named Type.
    ''' </summary>
    Public Property [Type]() As String
        Get
            Return Me.typeField
        End Get
        Set(value As String)
            Me.typeField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as an AssignedECTGeometryUnits element with one unqualified Item child per unit.
    ''' Each Item carries that unit's ECTGeometryUnitUniqueId.
    ''' </summary>
    <XmlArray(Form:=Xml.Schema.XmlSchemaForm.Unqualified), _
    XmlArrayItem("Item", Form:=Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property AssignedECTGeometryUnits() As ECTZoneAssignedECTGeometryUnit()
        Get
            Return Me.assignedECTGeometryUnitsField
        End Get
        Set(value As ECTZoneAssignedECTGeometryUnit())
            Me.assignedECTGeometryUnitsField = value
        End Set
    End Property

    ''' <summary>
    ''' Created once on first use and reused by every later call, because building an XmlSerializer
    ''' is costly.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As xmlSerializer
        Get

            If sSerializer Is Nothing Then
                sSerializer = New xmlSerializer(GetType(ECTZone))
            End If
            Return sSerializer

        End Get
    End Property

    ''' <summary>
    ''' The MemoryStream must be rewound before reading. Without the Seek the reader starts at the
    ''' end and returns an empty string.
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
    ''' Resets both outputs before trying, so after a failure obj is Nothing and exception is set,
    ''' and after success exception is Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTZone, ByRef exception As Exception) As Boolean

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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTZone) As Boolean

        ' Nothing passed as the ByRef exception means the error is dropped, and the caller sees
        ' only True or False.
        Return Deserialize(xml, obj, Nothing)

    End Function

    ''' <summary>
    ''' Lets errors escape. A Nothing string throws in StringReader, and malformed XML or a
    ''' different root element throws InvalidOperationException from the serializer.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTZone

        Dim stringReader As StringReader = Nothing
        Try

            stringReader = New StringReader(xml)

            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(stringReader)), ECTZone)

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

            ' The XML is produced before the file is touched, so a failure here leaves an existing
            ' file as it was.
            Dim xmlString As String = Serialize()

            ' Create the file - replace any previous version.
            Dim xmlfile As FileInfo = New FileInfo(fileName)
            ' The file is written as UTF-8 with a line break after the XML.
            streamWriter = xmlfile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()

        Finally

            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Catches every exception from opening, reading or parsing and returns it with False; obj
    ''' stays Nothing then.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTZone, ByRef exception As Exception) As Boolean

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

    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTZone) As Boolean

        Return LoadFromFile(fileName, obj, Nothing)

    End Function

    ''' <summary>
    ''' FileMode.Open throws FileNotFoundException for a missing file, and FileAccess.Read lets
    ''' read-only files load.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As ECTZone

        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try

            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream)

            ' Read in the Xml contained within the file.
            Dim xmlString As String
            xmlString = streamReader.ReadToEnd()
            ' Both streams are closed before parsing, so the file is released while Deserialize
            ' runs. The Dispose calls in Finally matter only when reading throws.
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
    ''' Makes a shallow copy. The clone shares the AssignedECTGeometryUnits array and its unit
    ''' objects, so changing a unit's ID through the clone changes the original too.
    ''' </summary>
    Public Overridable Function Clone() As ECTZone

        Return CType(Me.MemberwiseClone, ECTZone)

    End Function
End Class

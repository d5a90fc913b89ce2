' ECTConstruction describes one building construction: its type, group, name, info, unique ID,
' creation and change dates, and an Addons object with further data. It round-trips itself through
' XML. Serialize writes Me into a memory stream with a shared XmlSerializer that is built once on
' first use, and returns the text. SaveToFile writes that text to disk, and LoadFromFile reads a
' file and hands its text to Deserialize. Each operation has a throwing form plus Boolean
' overloads that catch any exception and report it through ByRef arguments. IsVerticalConstruction
' sorts the construction by its type value.
Option Strict On

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

<Serializable()> _
<ComClass(ECTConstruction.ClassId, ECTConstruction.InterfaceId, ECTConstruction.EventsId)> _
Public Class ECTConstruction

#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs fix the COM identity of the class, its interface and its events, so changing
    ''' them breaks COM clients registered against the old values.
    ''' </summary>
    Public Const ClassId As String = "88500FC8-E849-4071-AA20-7B0A4D26D420"
    Public Const InterfaceId As String = "2E20BB63-B618-46F0-BA3F-5D0F9D67738F"
    Public Const EventsId As String = "FDDA2C10-2944-434D-B8D1-102B943EA02F"
#End Region


#Region "Serialization"
    ''' <summary>
    ''' XmlSerializer uses property names as element names, so renaming this property, spelling
    ''' included, changes the XML format and stops existing files from loading this value.
    ''' </summary>
    Public Property CounstructionType As ENUMConstructionType
    Public Property ConstructionGroupUniqueID As String
    Public Property Name As String
    Public Property Info As String
    Public Property UniqueID As String
    Public Property DateChanged As Date
    Public Property DateCreated As Date
    Public Property Addons As ECTConstructionAddons

    ' XML Serialisierung
    Private Shared sSerializer As XmlSerializer
    ''' <summary>
    ''' The serializer is built on first access and then reused, since building an XmlSerializer for
    ''' a type is costly.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTConstruction))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String
        Serialize = Nothing

        Dim xmlStream As MemoryStream = Nothing
        Dim xmlReader As StreamReader = Nothing
        xmlStream = Nothing
        Try
            xmlStream = New MemoryStream
            Serializer.Serialize(xmlStream, Me)
            ' After Serialize the stream position sits at the end, so without rewinding ReadToEnd
            ' would return an empty string.
            xmlStream.Seek(0, SeekOrigin.Begin)

            xmlReader = New StreamReader(xmlStream)
            Serialize = xmlReader.ReadToEnd()
        Finally
            If (Not xmlReader Is Nothing) Then xmlReader.Dispose()
            If (Not xmlStream Is Nothing) Then xmlStream.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Never lets a deserialization error escape: on failure obj stays Nothing, exception holds the
    ''' cause and the result is False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstruction, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstruction) As Boolean
        ' Passing Nothing for the ByRef exception discards the captured exception, so the caller
        ' only sees False.
        Deserialize = Deserialize(xml, obj, Nothing)
    End Function
    ''' <summary>
    ''' XmlSerializer calls the public parameterless constructor and then overwrites every property
    ''' found in the XML, so the stored dates and ID replace the freshly generated ones. Malformed
    ''' XML throws here.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTConstruction
        Dim stringReader As StringReader = Nothing
        Try
            stringReader = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(stringReader)), ECTConstruction)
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
    ''' Serialize runs before the file is opened, so a serialization failure leaves any existing
    ''' file untouched. CreateText overwrites an existing file, and WriteLine adds a trailing
    ''' newline after the XML.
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstruction, ByRef exception As System.Exception) As Boolean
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
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstruction) As Boolean
        LoadFromFile = LoadFromFile(fileName, obj, Nothing)
    End Function
    ''' <summary>
    ''' Opens an existing file read-only, so a missing file throws. The whole text is read and the
    ''' file is closed before parsing, which releases the handle even if Deserialize then fails.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstruction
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
    ''' The clone is shallow: it shares the same Addons instance with the original and carries the
    ''' same UniqueID, so changing clone.Addons.Physics also changes the original's.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstruction
        Clone = CType(Me.MemberwiseClone(), ECTConstruction)
    End Function
#End Region

#Region "Constructor"
    Public Sub New()
        ' Creating Addons up front lets callers use it without a null check and makes
        ' serialization emit an Addons element.
        Addons = New ECTConstructionAddons

        Me.DateCreated = Now
        ' A new object starts with DateChanged equal to DateCreated. Nothing in this class updates
        ' DateChanged later.
        Me.DateChanged = Me.DateCreated
        Me.UniqueID = Utilities.CreateUniqueID()
    End Sub
#End Region
#Region "Public Methoden - Interface Implementierung"
#End Region

#Region "Methoden"
    ''' <summary>
    ''' Returns True for exactly the six listed types. Every other value, including the enum default
    ''' if it is not among them, gives False.
    ''' </summary>
    Public Function IsVerticalConstruction() As Boolean
        Select Case Me.CounstructionType
            Case ENUMConstructionType.EXTERNAL_WALL, ENUMConstructionType.EXTERNAL_WALL_TO_EARTH, ENUMConstructionType.INTERNAL_WALL,
                ENUMConstructionType.ROOF, ENUMConstructionType.EXTERNAL_WALL_REAR_VENTILATED, ENUMConstructionType.ROOF_REAR_VENTILATED
                IsVerticalConstruction = True
            Case Else
                IsVerticalConstruction = False
        End Select
    End Function
#End Region
End Class

' Describes the allowed values for one material measure and persists it as XML.
' ECTMaterialMeasurePossibilities carries a type code, an optional Min and Max and an optional
' ECTMaterialMeasurePossibilitiesPossibleValues, which in turn wraps a plain array of Single
' values. ECTMaterialAddonsQuantity holds instances of the first class as its Thickness and Width.
' Both classes repeat the same persistence pattern: a shared XmlSerializer per class created on
' first use, string and file round trips, Boolean overloads that catch exceptions and hand them
' back, and a shallow Clone. Min and Max reach the XML only when their Specified flags are True.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

<Serializable()> _
<ComClass(ECTMaterialMeasurePossibilities.ClassId, _
                 ECTMaterialMeasurePossibilities.InterfaceId, _
                 ECTMaterialMeasurePossibilities.EventsId)> _
Public Class ECTMaterialMeasurePossibilities

#Region " COM GUIDs "
    ''' <summary>
    ''' Fixed COM identity read by the ComClass attribute above; clients registered against these
    ''' values lose access if they change.
    ''' </summary>
    Public Const ClassId As String = "2A8AC46C-013A-4013-B57E-06CC9308920D"
    Public Const InterfaceId As String = "0FEE99E0-3982-4F18-B59B-472284582D41"
    Public Const EventsId As String = "F9DC5DC5-EF74-43CF-A960-82AD298BDC67"
#End Region

    ''' <summary>
    ''' Type code from ENUMMaterialMeasurePossibilitiesType, serialized by enum member name.
    ''' </summary>
    Private typeField As ENUMMaterialMeasurePossibilitiesType
    Private minField As Single
    ''' <summary>
    ''' Paired flags for Min and Max. XmlSerializer writes Min or Max only when its flag is True,
    ''' and sets the flag to True when the XML it reads contains that element, so a bound of 0 can
    ''' be told apart from no bound.
    ''' </summary>
    Private minFieldSpecified As Boolean
    Private maxField As Single
    Private maxFieldSpecified As Boolean
    Private possibleValuesField As ECTMaterialMeasurePossibilitiesPossibleValues

    ''' <summary>
    ''' Brackets are needed because Type is a Visual Basic keyword; the XML element is still named
    ''' Type.
    ''' </summary>
    Public Property [Type]() As ENUMMaterialMeasurePossibilitiesType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As ENUMMaterialMeasurePossibilitiesType)
            Me.typeField = value
        End Set
    End Property

    Public Property Min() As Single
        Get
            Return Me.minField
        End Get
        Set(ByVal value As Single)
            Me.minField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML, but XmlSerializer still consults it by its
    ''' MinSpecified name. Setting Min alone does not set this flag, so callers must set both for
    ''' Min to be saved. Example: Min = 2.5 with MinSpecified False serializes with no Min element,
    ''' and loading that XML gives Min 0 again.
    ''' </summary>
    <XmlIgnore()> _
    Public Property MinSpecified() As Boolean
        Get
            Return Me.minFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.minFieldSpecified = value
        End Set
    End Property

    Public Property Max() As Single
        Get
            Return Me.maxField
        End Get
        Set(ByVal value As Single)
            Me.maxField = value
        End Set
    End Property

    ''' <summary>
    ''' Same rule as MinSpecified, applied to Max.
    ''' </summary>
    <XmlIgnore()> _
    Public Property MaxSpecified() As Boolean
        Get
            Return Me.maxFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.maxFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing leaves the PossibleValues element out of the XML entirely.
    ''' </summary>
    Public Property PossibleValues() As ECTMaterialMeasurePossibilitiesPossibleValues
        Get
            Return Me.possibleValuesField
        End Get
        Set(ByVal value As ECTMaterialMeasurePossibilitiesPossibleValues)
            Me.possibleValuesField = value
        End Set
    End Property

#Region " Persistence Support "
    ''' <summary>
    ''' One serializer per class, shared by all instances and created on first use because
    ''' constructing it is costly.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTMaterialMeasurePossibilities))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Produces the XML text for this instance with ECTMaterialMeasurePossibilities as the root
    ''' element; SaveToFile writes the same text and Deserialize reads it back.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim lXml As String
        Dim lStreamReader As StreamReader = Nothing
        Dim lMemoryStream As MemoryStream = Nothing
        Try
            lMemoryStream = New MemoryStream()
            Serializer.Serialize(lMemoryStream, Me)
            ' Rewind so ReadToEnd starts at the first written byte instead of the end.
            lMemoryStream.Seek(0, SeekOrigin.Begin)
            lStreamReader = New StreamReader(lMemoryStream)
            lXml = lStreamReader.ReadToEnd()
        Finally
            If (lStreamReader IsNot Nothing) Then
                lStreamReader.Dispose()
            End If
            If (lMemoryStream IsNot Nothing) Then
                lMemoryStream.Dispose()
            End If
        End Try
        Return lXml
    End Function

    ''' <summary>
    ''' Catches every exception: returns False, leaves obj Nothing and passes the exception out
    ''' rather than throwing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialMeasurePossibilities, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTMaterialMeasurePossibilities.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The exception is discarded here; only the returned Boolean reports failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialMeasurePossibilities) As Boolean
        Return ECTMaterialMeasurePossibilities.Deserialize(xml, obj, Nothing)
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTMaterialMeasurePossibilities
        Dim lStringReader As StringReader = Nothing
        Try
            lStringReader = New StringReader(xml)
            ' An XmlReader over a StringReader parses the in-memory text. Nothing as input throws
            ' before parsing, and XML whose root does not match this class throws during
            ' Deserialize.
            Return CType(ECTMaterialMeasurePossibilities.Serializer.Deserialize(XmlReader.Create(lStringReader)), ECTMaterialMeasurePossibilities)
        Finally
            If (lStringReader IsNot Nothing) Then
                lStringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns False with the caught exception instead of throwing; it calls the Overridable
    ''' SaveToFile, so a derived override is used.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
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
        Dim lStreamWriter As StreamWriter = Nothing
        Try
            Dim lXml As String = Me.Serialize()
            Dim info As FileInfo = New FileInfo(fileName)
            ' Overwrites any existing file at this path.
            lStreamWriter = info.CreateText()
            lStreamWriter.WriteLine(lXml)
            lStreamWriter.Close()
        Finally
            If (lStreamWriter IsNot Nothing) Then
                CType(lStreamWriter, IDisposable).Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Non-throwing load that returns the parsed object through obj, or Nothing plus the exception
    ''' on failure.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Global.TORRODOR.ECTClasslib.ECTMaterialMeasurePossibilities, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Global.TORRODOR.ECTClasslib.ECTMaterialMeasurePossibilities) As Boolean
        Return ECTMaterialMeasurePossibilities.LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Global.TORRODOR.ECTClasslib.ECTMaterialMeasurePossibilities
        Dim lFileStream As FileStream = Nothing
        Dim lStreamReader As StreamReader = Nothing
        Try
            ' Opens read-only; the file must already exist.
            lFileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            lStreamReader = New StreamReader(lFileStream)
            Dim lXml As String = lStreamReader.ReadToEnd()
            ' Both streams are closed before parsing, so the file handle is released before
            ' Deserialize runs; the Finally block covers the paths where reading throws.
            lStreamReader.Close()
            lFileStream.Close()
            Return ECTMaterialMeasurePossibilities.Deserialize(lXml)
        Finally
            If (lFileStream IsNot Nothing) Then
                CType(lFileStream, IDisposable).Dispose()
            End If
            If (lStreamReader IsNot Nothing) Then
                CType(lStreamReader, IDisposable).Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Shallow copy: the clone and the original share one PossibleValues object.
    ''' </summary>
    Public Overridable Function Clone() As ECTMaterialMeasurePossibilities
        Return CType(Me.MemberwiseClone(), ECTMaterialMeasurePossibilities)
    End Function
#End Region


End Class

''' <summary>
''' Wrapper around the list of discrete values a measure may take. XmlSerializer writes it under its
''' own root when it is persisted alone, and as a child element when it is nested in
''' ECTMaterialMeasurePossibilities.
''' </summary>
<Serializable()> _
<ComClass(ECTMaterialMeasurePossibilitiesPossibleValues.ClassId, _
                 ECTMaterialMeasurePossibilitiesPossibleValues.InterfaceId, _
                 ECTMaterialMeasurePossibilitiesPossibleValues.EventsId)> _
Public Class ECTMaterialMeasurePossibilitiesPossibleValues

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "260DA870-394D-41C8-A9F6-AD952022D451"
    Public Const InterfaceId As String = "B8AE349B-8884-4B9D-9725-67E5109AD389"
    Public Const EventsId As String = "C9D585E9-5480-4D42-830E-64244B8A1DBF"
#End Region

    ''' <summary>
    ''' The array is stored by reference: the getter returns the same array, so changing an element
    ''' through it changes this object.
    ''' </summary>
    Private valuesField() As Single

    Public Property Values() As Single()
        Get
            Return Me.valuesField
        End Get
        Set(ByVal value As Single())
            Me.valuesField = value
        End Set
    End Property

#Region " Persistence Support "
    ''' <summary>
    ''' Same lazily created shared serializer as the other classes, built for this type only.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTMaterialMeasurePossibilitiesPossibleValues))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Serializes this wrapper on its own, with ECTMaterialMeasurePossibilitiesPossibleValues as
    ''' the root element.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim lXml As String
        Dim lStreamReader As StreamReader = Nothing
        Dim lMemoryStream As MemoryStream = Nothing
        Try
            lMemoryStream = New MemoryStream()
            Serializer.Serialize(lMemoryStream, Me)
            lMemoryStream.Seek(0, SeekOrigin.Begin)
            lStreamReader = New StreamReader(lMemoryStream)
            lXml = lStreamReader.ReadToEnd()
        Finally
            If (lStreamReader IsNot Nothing) Then
                lStreamReader.Dispose()
            End If
            If (lMemoryStream IsNot Nothing) Then
                lMemoryStream.Dispose()
            End If
        End Try
        Return lXml
    End Function

    ''' <summary>
    ''' Same catch-and-report contract as the other Deserialize overloads: False, obj Nothing and
    ''' the exception handed back on failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialMeasurePossibilitiesPossibleValues, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTMaterialMeasurePossibilitiesPossibleValues.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialMeasurePossibilitiesPossibleValues) As Boolean
        Return ECTMaterialMeasurePossibilitiesPossibleValues.Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' Throws on malformed XML or on a root element that does not match this class.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTMaterialMeasurePossibilitiesPossibleValues
        Dim lStringReader As StringReader = Nothing
        Try
            lStringReader = New StringReader(xml)
            Return CType(ECTMaterialMeasurePossibilitiesPossibleValues.Serializer.Deserialize(XmlReader.Create(lStringReader)), ECTMaterialMeasurePossibilitiesPossibleValues)
        Finally
            If (lStringReader IsNot Nothing) Then
                lStringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Non-throwing save; any I/O or serialization failure comes back through exception.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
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
        Dim lStreamWriter As StreamWriter = Nothing
        Try
            ' Serializing first means a serialization failure happens before the file is created
            ' or overwritten.
            Dim lXml As String = Me.Serialize()
            Dim info As FileInfo = New FileInfo(fileName)
            lStreamWriter = info.CreateText()
            lStreamWriter.WriteLine(lXml)
            lStreamWriter.Close()
        Finally
            If (lStreamWriter IsNot Nothing) Then
                CType(lStreamWriter, IDisposable).Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Non-throwing load; obj is Nothing whenever False is returned.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Global.TORRODOR.ECTClasslib.ECTMaterialMeasurePossibilitiesPossibleValues, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Global.TORRODOR.ECTClasslib.ECTMaterialMeasurePossibilitiesPossibleValues) As Boolean
        Return ECTMaterialMeasurePossibilitiesPossibleValues.LoadFromFile(fileName, obj, Nothing)
    End Function

    ''' <summary>
    ''' Reads the entire file as text and hands it to Deserialize(xml).
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As Global.TORRODOR.ECTClasslib.ECTMaterialMeasurePossibilitiesPossibleValues
        Dim lFileStream As FileStream = Nothing
        Dim lStreamReader As StreamReader = Nothing
        Try
            lFileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            lStreamReader = New StreamReader(lFileStream)
            Dim lXml As String = lStreamReader.ReadToEnd()
            lStreamReader.Close()
            lFileStream.Close()
            Return ECTMaterialMeasurePossibilitiesPossibleValues.Deserialize(lXml)
        Finally
            If (lFileStream IsNot Nothing) Then
                CType(lFileStream, IDisposable).Dispose()
            End If
            If (lStreamReader IsNot Nothing) Then
                CType(lStreamReader, IDisposable).Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the array reference, not its elements, so the clone and the original
    ''' share one Values array.
    ''' </summary>
    Public Overridable Function Clone() As ECTMaterialMeasurePossibilitiesPossibleValues
        Return CType(Me.MemberwiseClone(), ECTMaterialMeasurePossibilitiesPossibleValues)
    End Function
#End Region

End Class

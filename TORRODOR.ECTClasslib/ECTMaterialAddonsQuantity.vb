' Holds one material add-on's quantity data and converts it to and from XML text or files. The
' data is lengths, a per-pallet count, unit weight, joint sizes, binder dimensions, two base units
' and two nested measure-range objects for thickness and width. All persistence goes through one
' shared XmlSerializer that is built on first use. Serialize and Deserialize(xml) do the
' conversion, and SaveToFile and LoadFromFile add file I/O on top of them. The Boolean overloads
' wrap those in a try/catch, so callers get True/False plus the caught exception instead of a
' throw, and Clone gives a shallow copy.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

<Serializable(), ComClass(ECTMaterialAddonsQuantity.ClassId, _
                 ECTMaterialAddonsQuantity.InterfaceId, _
                 ECTMaterialAddonsQuantity.EventsId)> _
Public Class ECTMaterialAddonsQuantity

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "7EB282D0-DFA1-471E-9C94-AF52CD4E7752"
    Public Const InterfaceId As String = "0B589901-6F7D-4224-B446-BB22DDA9C9EE"
    Public Const EventsId As String = "A6885373-267D-46D6-949D-6CC3A7F2DC39"
#End Region

    ''' <summary>
    ''' Each Single field is always written to XML, even at its default of 0, because no matching
    ''' Specified flag exists for it.
    ''' </summary>
    Private lengthField As Single
    Private unitsPerPalletField As Single
    Private unitWeightField As Single
    Private horizontalJointHeightField As Single
    Private verticalJointWidthField As Single
    ''' <summary>
    ''' Enum fields serialize as the enum member name, so renaming an ENUMMaterialBaseUnit member
    ''' stops older XML from loading.
    ''' </summary>
    Private unitField As ENUMMaterialBaseUnit
    Private tenderUnitField As ENUMMaterialBaseUnit
    Private binderDiameterField As Single
    Private binderLengthD1Field As Single
    ''' <summary>
    ''' Nested objects; when Nothing, XmlSerializer leaves their element out and they stay Nothing
    ''' after loading.
    ''' </summary>
    Private thicknessField As ECTMaterialMeasurePossibilities
    Private widthField As ECTMaterialMeasurePossibilities

    Public Property Length() As Single
        Get
            Return Me.lengthField
        End Get
        Set
            Me.lengthField = Value
        End Set
    End Property

    Public Property UnitsPerPallet() As Single
        Get
            Return Me.unitsPerPalletField
        End Get
        Set
            Me.unitsPerPalletField = Value
        End Set
    End Property

    Public Property UnitWeight() As Single
        Get
            Return Me.unitWeightField
        End Get
        Set
            Me.unitWeightField = Value
        End Set
    End Property

    Public Property HorizontalJointHeight() As Single
        Get
            Return Me.horizontalJointHeightField
        End Get
        Set
            Me.horizontalJointHeightField = Value
        End Set
    End Property

    Public Property VerticalJointWidth() As Single
        Get
            Return Me.verticalJointWidthField
        End Get
        Set
            Me.verticalJointWidthField = Value
        End Set
    End Property

    Public Property Unit() As ENUMMaterialBaseUnit
        Get
            Return Me.unitField
        End Get
        Set
            Me.unitField = Value
        End Set
    End Property

    Public Property TenderUnit() As ENUMMaterialBaseUnit
        Get
            Return Me.tenderUnitField
        End Get
        Set
            Me.tenderUnitField = Value
        End Set
    End Property

    Public Property BinderDiameter() As Single
        Get
            Return Me.binderDiameterField
        End Get
        Set
            Me.binderDiameterField = Value
        End Set
    End Property

    Public Property BinderLengthD1() As Single
        Get
            Return Me.binderLengthD1Field
        End Get
        Set
            Me.binderLengthD1Field = Value
        End Set
    End Property

    Public Property Thickness() As ECTMaterialMeasurePossibilities
        Get
            Return Me.thicknessField
        End Get
        Set
            Me.thicknessField = Value
        End Set
    End Property

    Public Property Width() As ECTMaterialMeasurePossibilities
        Get
            Return Me.widthField
        End Get
        Set
            Me.widthField = Value
        End Set
    End Property

#Region " Persistence Support "
    ''' <summary>
    ''' Shared by every instance and created on first use only, since constructing an XmlSerializer
    ''' for a type is costly.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTMaterialAddonsQuantity))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Renders this instance as an XML document string with ECTMaterialAddonsQuantity as the root
    ''' element.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim lXml As String
        Dim lStreamReader As StreamReader = Nothing
        Dim lMemoryStream As MemoryStream = Nothing
        Try
            lMemoryStream = New MemoryStream()
            Serializer.Serialize(lMemoryStream, Me)
            ' The serializer leaves the position at the end of the stream; without rewinding,
            ' ReadToEnd would return an empty string.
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
    ''' Never throws. On success obj holds the result and exception is Nothing. On any failure
    ''' (Nothing, malformed or mismatched XML) obj stays Nothing, the exception is handed back and
    ''' the result is False.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsQuantity, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTMaterialAddonsQuantity.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The caught exception is discarded here; only the Boolean reports failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsQuantity) As Boolean
        Return ECTMaterialAddonsQuantity.Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' Throws on bad input; the root element and child elements of the XML must match the names
    ''' this class serializes to.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTMaterialAddonsQuantity
        Dim lStringReader As StringReader = Nothing
        Try
            lStringReader = New StringReader(xml)
            Return CType(ECTMaterialAddonsQuantity.Serializer.Deserialize(XmlReader.Create(lStringReader)), ECTMaterialAddonsQuantity)
        Finally
            If (lStringReader IsNot Nothing) Then
                lStringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Wraps the throwing SaveToFile; because that overload is Overridable, a derived class's
    ''' override is what runs here.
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
            ' Serializing before touching the file means a serialization failure leaves any
            ' existing file untouched.
            Dim lXml As String = Me.Serialize()
            Dim info As FileInfo = New FileInfo(fileName)
            ' CreateText creates the file or overwrites an existing one, writing UTF-8 text.
            lStreamWriter = info.CreateText()
            ' WriteLine appends a line break after the XML; trailing whitespace after the root
            ' element is still valid XML for Deserialize.
            lStreamWriter.WriteLine(lXml)
            lStreamWriter.Close()
        Finally
            If (lStreamWriter IsNot Nothing) Then
                CType(lStreamWriter, IDisposable).Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Non-throwing load: obj is Nothing and exception is set when the file is missing, unreadable
    ''' or not valid XML for this class.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Global.TORRODOR.ECTClasslib.ECTMaterialAddonsQuantity, ByRef exception As System.Exception) As Boolean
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

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As Global.TORRODOR.ECTClasslib.ECTMaterialAddonsQuantity) As Boolean
        Return ECTMaterialAddonsQuantity.LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As Global.TORRODOR.ECTClasslib.ECTMaterialAddonsQuantity
        Dim lFileStream As FileStream = Nothing
        Dim lStreamReader As StreamReader = Nothing
        Try
            ' FileMode.Open requires the file to exist; a missing file throws
            ' FileNotFoundException.
            lFileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            lStreamReader = New StreamReader(lFileStream)
            Dim lXml As String = lStreamReader.ReadToEnd()
            ' The streams are closed before parsing, so the file is released while Deserialize
            ' runs; the Finally block covers the case where reading throws.
            lStreamReader.Close()
            lFileStream.Close()
            Return ECTMaterialAddonsQuantity.Deserialize(lXml)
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
    ''' MemberwiseClone copies fields one by one, so the clone shares the same Thickness and Width
    ''' objects with the original; changing one of them through either copy affects both.
    ''' </summary>
    Public Overridable Function Clone() As ECTMaterialAddonsQuantity
        Return CType(Me.MemberwiseClone(), ECTMaterialAddonsQuantity)
    End Function
#End Region

End Class

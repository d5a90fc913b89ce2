' Holds one layer of a construction add-on as a plain data object and converts it to and from XML.
' XmlSerializer reads and writes the layer's scalar settings and two arrays (materials and
' cut-to-fall areas) through the public properties; the private fields only back them. One shared
' XmlSerializer, built on first use, serves both directions. Serialize and the string Deserialize
' do the real conversion, and the file methods add file I/O on top of them. The Boolean overloads
' wrap the throwing ones and report failure through ByRef arguments instead of exceptions.
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.IO
''' <summary>
''' Serializable covers runtime serialization only; the XML output comes from XmlSerializer below.
''' ComClass exposes the public members to COM under the three GUID constants.
''' </summary>
<Serializable()> _
<ComClass(ECTConstructionAddonsLayer.ClassId, ECTConstructionAddonsLayer.InterfaceId, ECTConstructionAddonsLayer.EventsId)> _
Public Class ECTConstructionAddonsLayer

#Region "COM GUIDs"
    ''' <summary>
    ''' Fixed COM identities for the class, its interface and its events; changing any of them
    ''' breaks clients registered against the old values.
    ''' </summary>
    Public Const ClassId As String = "9B708153-54F3-460C-8BDB-4652BB03DF2F"
    Public Const InterfaceId As String = "95FA831B-D88A-47B6-89C3-DFE8E77CC826"
    Public Const EventsId As String = "C5220F25-3049-4FCE-879C-0B806A5330CF"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create instances when reading XML,
    ''' and COM activation needs one too. Every field starts at its default: Nothing, 0, False or
    ''' the enum's zero value.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

#Region "Fields"
    ''' <summary>
    ''' Backing fields only: XmlSerializer works through the public properties, so renaming a
    ''' property changes the XML element name while renaming a field does not.
    ''' </summary>
    Private nameField As String
    Private layerTypeField As ENUMLayerType
    Private thicknessField As Single
    Private materialsField As ECTConstructionAddonsLayersMaterial()
    Private isCutToFallLayerField As Boolean
    Private calcThermicField As ENUMCalcThermicType
    Private cutToFallAreasField As ECTConstructionAddonsLayersCutToFallArea()
    Private epsilon1Field As Single
    Private epsilon2Field As Single
    Private epsilon1TypeField As ENUMEpsilonType
    Private epsilon2TypeField As ENUMEpsilonType
    Private deltaTField As Single
    Private deltaTTypeField As ENUMdeltaTType
    Private meanTemperatureTypeField As ENUMMeanTemperatureType
    Private inhomogeneousSettingsField As ECTConstructionAddonsLayersInhomogeneousSettings
#End Region

#Region "Properties"
    Public Property [Name] As String
        Get
            Return nameField
        End Get
        Set(ByVal value As String)
            nameField = value
        End Set
    End Property

    Public Property LayerType As ENUMLayerType
        Get
            Return layerTypeField
        End Get
        Set(ByVal value As ENUMLayerType)
            layerTypeField = value
        End Set
    End Property

    Public Property Thickness As Single
        Get
            Return thicknessField
        End Get
        Set(ByVal value As Single)
            thicknessField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a wrapper element named after the property, holding one unqualified Item element
    ''' per entry. With IsNullable False, a Nothing entry produces no element, so it is lost on a
    ''' round trip. Entry order is kept in the XML and when reading back.
    ''' </summary>
    <XmlArrayItem("Item", Form:=XmlSchemaForm.Unqualified, IsNullable:=False), _
     XmlArray(Form:=XmlSchemaForm.Unqualified)> _
    Public Property Materials As ECTConstructionAddonsLayersMaterial()
        Get
            Return materialsField
        End Get
        Set(ByVal value As ECTConstructionAddonsLayersMaterial())
            materialsField = value
        End Set
    End Property

    Public Property IsCutToFallLayer As Boolean
        Get
            Return isCutToFallLayerField
        End Get
        Set(ByVal value As Boolean)
            isCutToFallLayerField = value
        End Set
    End Property

    Public Property CalcThermic As ENUMCalcThermicType
        Get
            Return calcThermicField
        End Get
        Set(ByVal value As ENUMCalcThermicType)
            calcThermicField = value
        End Set
    End Property

    ''' <summary>
    ''' Same XML shape as Materials: a wrapper element holding Item elements, with Nothing entries
    ''' omitted.
    ''' </summary>
    <XmlArrayItem("Item", Form:=XmlSchemaForm.Unqualified, IsNullable:=False), _
     XmlArray(Form:=XmlSchemaForm.Unqualified)> _
    Public Property CutToFallAreas As ECTConstructionAddonsLayersCutToFallArea()
        Get
            Return cutToFallAreasField
        End Get
        Set(ByVal value As ECTConstructionAddonsLayersCutToFallArea())
            cutToFallAreasField = value
        End Set
    End Property

    Public Property Epsilon1 As Single
        Get
            Return epsilon1Field
        End Get
        Set(ByVal value As Single)
            epsilon1Field = value
        End Set
    End Property

    Public Property Epsilon2 As Single
        Get
            Return epsilon2Field
        End Get
        Set(ByVal value As Single)
            epsilon2Field = value
        End Set
    End Property

    Public Property Epsilon1Type As ENUMEpsilonType
        Get
            Return epsilon1TypeField
        End Get
        Set(ByVal value As ENUMEpsilonType)
            epsilon1TypeField = value
        End Set
    End Property

    Public Property Epsilon2Type As ENUMEpsilonType
        Get
            Return epsilon2TypeField
        End Get
        Set(ByVal value As ENUMEpsilonType)
            epsilon2TypeField = value
        End Set
    End Property

    Public Property deltaT As Single
        Get
            Return deltaTField
        End Get
        Set(ByVal value As Single)
            deltaTField = value
        End Set
    End Property

    Public Property deltaTType As ENUMdeltaTType
        Get
            Return deltaTTypeField
        End Get
        Set(ByVal value As ENUMdeltaTType)
            deltaTTypeField = value
        End Set
    End Property

    Public Property [MeanTemperatureType] As ENUMMeanTemperatureType
        Get
            Return meanTemperatureTypeField
        End Get
        Set(ByVal value As ENUMMeanTemperatureType)
            meanTemperatureTypeField = value
        End Set
    End Property

    Public Property InhomogeneousSettings As ECTConstructionAddonsLayersInhomogeneousSettings
        Get
            Return inhomogeneousSettingsField
        End Get
        Set(ByVal value As ECTConstructionAddonsLayersInhomogeneousSettings)
            inhomogeneousSettingsField = value
        End Set
    End Property
#End Region

#Region "Serialization"

    '対象のXmlSerializerオブジェクトを格納するための変数
    Private Shared sSerializer As XmlSerializer

    ' Serializeメソッドで使用するXmlSerializerオブジェクトを取得する
    ' Serializerプロパティ
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' XmlSerializerオブジェクトを作成している
            ' 作成済みの場合は、作成済みのオブジェクトを返す
            If sSerializer Is Nothing Then
                ' Built once and cached in sSerializer because creating an XmlSerializer for a
                ' type is costly; every later Serialize and Deserialize call in this class reuses
                ' it.
                Dim t As Type = GetType(ECTConstructionAddonsLayer)
                sSerializer = New XmlSerializer(t)
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' インスタンスの内容をXML文字列にシリアル化する
    ''' </summary>
    ''' <returns>シリアル化したXML文字列。</returns>
    Public Overridable Function Serialize() As String
        ' Writes the XML into an in-memory stream, rewinds it and reads it back as text, so the
        ' result is the whole document as the serializer produced it, declaration included.
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Dim xml As String
        Try
            ' XmlSerializerオブジェクトを作成
            ' StreamReaderオブジェクトを作成する
            ms = New MemoryStream()
            ' シリアル化し、XMLファイルに保存する
            Serializer.Serialize(ms, Me)
            ' Serialize leaves the position at the end of the written bytes; without rewinding,
            ' ReadToEnd would return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            ' できあがったXMLを文字列として取得する
            xml = sr.ReadToEnd()
        Finally
            ' 開いた場合は閉じる
            If Not sr Is Nothing Then
                ' Disposing the StreamReader also closes the MemoryStream under it, so the second
                ' Dispose on ms has no further effect; it matters only when the reader was never
                ' created.
                sr.Dispose()
            End If
            If Not ms Is Nothing Then
                ms.Dispose()
            End If
        End Try
        Return xml
    End Function

    ''' <summary>
    ''' 指定された文字列を逆シリアル化してオブジェクトを作成する。
    ''' </summary>
    ''' <param name="xml">革シリアル化する文字列</param>
    ''' <param name="obj">作成されたオブジェクト。失敗した場合はNothing。</param>
    ''' <param name="exception">例外が発生した場合は発生した例外。</param>
    ''' <returns>逆シリアル化に成功した場合はTrue。失敗した場合はFalse。</returns>
    Public Shared Function Deserialize(ByVal xml As String, _
            ByRef obj As ECTConstructionAddonsLayer, _
            ByRef exception As Exception) As Boolean
        ' Both outputs are cleared first, so on failure obj is Nothing and exception holds the
        ' cause; on success exception stays Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            ' Any error raised while reading or converting the XML becomes a False return instead
            ' of propagating.
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 指定された文字列を逆シリアル化してオブジェクトを作成する。
    ''' </summary>
    ''' <param name="xml">革シリアル化する文字列</param>
    ''' <param name="obj">作成されたオブジェクト。失敗した場合はNothing。</param>
    ''' <returns>逆シリアル化に成功した場合はTrue。失敗した場合はFalse。</returns>
    Public Shared Function Deserialize(ByVal xml As String, _
            ByRef obj As ECTConstructionAddonsLayer) As Boolean
        ' Passing the literal Nothing to the ByRef exception parameter throws the captured
        ' exception away; the caller sees only the Boolean and obj.
        Return Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' 指定された文字列を逆シリアル化してオブジェクトを作成する。
    ''' </summary>
    ''' <param name="xml">革シリアル化する文字列</param>
    ''' <returns>作成されたオブジェクト</returns>
    Public Shared Function Deserialize(ByVal xml As String _
            ) As ECTConstructionAddonsLayer
        ' Throws on failure rather than returning False. A Nothing xml makes the StringReader
        ' constructor throw before anything is parsed.
        Dim sr As StringReader = Nothing
        Dim reader As XmlReader
        Dim obj As ECTConstructionAddonsLayer
        Try
            ' XmlSerializerオブジェクトを作成
            ' XmlReaderオブジェクトを作成する
            sr = New StringReader(xml)
            ' With no XmlRoot attribute on the class, the document's root element must be
            ' ECTConstructionAddonsLayer, or the serializer throws InvalidOperationException.
            reader = XmlReader.Create(sr)
            ' XMLファイルから読み込み、逆シリアル化する
            obj = CType(Serializer.Deserialize(reader), ECTConstructionAddonsLayer)
        Finally
            ' 開いている場合は閉じる
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
        Return obj
    End Function

    ''' <summary>
    ''' インスタンスの内容XMLファイルにシリアル化する
    ''' </summary>
    ''' <param name="fileName">保存するXMLのパス</param>
    ''' <param name="exception">例外が発生した場合は発生した例外。</param>
    ''' <returns>シリアル化に成功した場合はTrue。失敗した場合はFalse。</returns>
    Public Overridable Function SaveToFile(ByVal fileName As String, _
            ByRef exception As Exception) As Boolean
        ' Wraps the throwing SaveToFile: any error from serializing, creating the file or writing
        ' it comes back through exception together with False.
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' インスタンスの内容XMLファイルにシリアル化する
    ''' </summary>
    ''' <param name="fileName">保存するXMLのパス</param>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        ' The object is serialized to a string before the file is opened, so a serialization error
        ' leaves any existing file untouched.
        Dim sw As StreamWriter = Nothing
        Dim fi As FileInfo
        Try
            ' XMLにシリアル化する
            Dim xml As String = Serialize()
            ' ファイルを開く
            fi = New FileInfo(fileName)
            ' CreateText creates the file or overwrites an existing one and writes UTF-8 text.
            sw = fi.CreateText()
            ' 保存する
            sw.WriteLine(xml)
            ' WriteLine adds a line terminator after the XML, so the file ends with a newline that
            ' Serialize's string lacks. Close flushes on the normal path; the Dispose in Finally
            ' covers the path where writing throws.
            sw.Close()
        Finally
            ' ファイルを閉じる
            If Not sw Is Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' XMLファイルから情報を読み込んでオブジェクトを作成する。
    ''' </summary>
    ''' <param name="fileName">読み込むXMLのパス</param>
    ''' <param name="obj">作成されたオブジェクト。失敗した場合はNothing。</param>
    ''' <param name="exception">例外が発生した場合は発生した例外。</param>
    ''' <returns>逆シリアル化に成功した場合はTrue。失敗した場合はFalse。</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As ECTConstructionAddonsLayer, _
        ByRef exception As Exception) As Boolean
        ' Same contract as the three-argument Deserialize: obj is Nothing and exception is set
        ' whenever False is returned.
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

    ''' <summary>
    ''' XMLファイルから情報を読み込んでオブジェクトを作成する。
    ''' </summary>
    ''' <param name="fileName">読み込むXMLのパス</param>
    ''' <param name="obj">作成されたオブジェクト。失敗した場合はNothing。</param>
    ''' <returns>逆シリアル化に成功した場合はTrue。失敗した場合はFalse。</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String, _
        ByRef obj As ECTConstructionAddonsLayer) As Boolean
        ' The exception is thrown away, as in the two-argument Deserialize.
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    ''' <summary>
    ''' XMLファイルから情報を読み込んでオブジェクトを作成する。
    ''' </summary>
    ''' <param name="fileName">読み込むXMLのパス</param>
    ''' <returns>作成されたオブジェクト</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String _
        ) As ECTConstructionAddonsLayer
        ' Reads the whole file into a string and closes it, then passes the text to the string
        ' Deserialize. The file is therefore released before parsing starts, and parse errors
        ' propagate unchanged.
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Dim obj As ECTConstructionAddonsLayer
        Try
            ' ファイルを開く
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            ' XMLファイルをオブジェクトに逆シリアル化する
            Dim xml As String = sr.ReadToEnd()
            ' Closing sr also closes fs, so the explicit fs.Close and the Dispose calls in Finally
            ' have no further effect here. The Finally matters only when opening or reading
            ' throws.
            sr.Close()
            fs.Close()

            obj = Deserialize(xml)
        Finally
            ' ファイルを閉じる
            If Not fs Is Nothing Then
                fs.Dispose()
            End If
            If Not sr Is Nothing Then
                sr.Dispose()
            End If
        End Try
        Return obj
    End Function


#End Region

#Region "Methods"
    ''' <summary>
    '''   Creates a shallow copy of the object.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstructionAddonsLayer
        ' MemberwiseClone copies field values only. The Materials and CutToFallAreas arrays and
        ' the InhomogeneousSettings object stay shared with the original, so changing an element
        ' through the clone changes it in the original too.
        Return DirectCast(MemberwiseClone(), ECTConstructionAddonsLayer)
    End Function

    Public Sub AddMaterial(ByVal pMaterial As ECTConstructionAddonsLayersMaterial)
        ' Passes the Materials property itself to Tools.AddToCollection; the array may still be
        ' Nothing on a new instance. If the helper's parameter is ByRef, VB writes the resulting
        ' array back through the Materials setter.
        Tools.AddToCollection(Me.Materials, pMaterial)
    End Sub

    Public Sub AddCutToFallArea(ByVal pCutToFallArea As ECTConstructionAddonsLayersCutToFallArea)
        ' Same pattern as AddMaterial, applied to the CutToFallAreas array.
        Tools.AddToCollection(Me.CutToFallAreas, pCutToFallArea)
    End Sub

#End Region

End Class

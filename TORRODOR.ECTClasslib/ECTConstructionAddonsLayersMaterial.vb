' Describes one material entry of a construction add-on layer: a material identifier, an outline
' held as an array of polygon points, a binder identifier with a count, and an air-gap setting. It
' follows the same XML pattern as the layer. A shared XmlSerializer, created lazily, drives
' Serialize and the string Deserialize, and the file methods read or write whole files around
' those two. The Boolean overloads catch exceptions and report them through ByRef arguments.
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.IO
''' <summary>
''' Serializable concerns runtime serialization only; ComClass publishes the public members to COM
''' under the GUID constants below.
''' </summary>
<Serializable()> _
<ComClass(ECTConstructionAddonsLayersMaterial.ClassId, ECTConstructionAddonsLayersMaterial.InterfaceId, ECTConstructionAddonsLayersMaterial.EventsId)> _
Public Class ECTConstructionAddonsLayersMaterial

#Region "COM GUIDs"
    ''' <summary>
    ''' COM identities for this class; changing any of these values breaks clients registered
    ''' against the old ones.
    ''' </summary>
    Public Const ClassId As String = "35A57C65-5CAB-4F08-980A-FE199305AF9A"
    Public Const InterfaceId As String = "6FF04849-ED78-4D6A-8AE9-A308A6D603B2"
    Public Const EventsId As String = "5D80E8F1-5A2C-4532-AB43-4865445B4E05"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The public parameterless constructor is what XmlSerializer and COM use to create instances;
    ''' every field starts at its default value.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

#Region "Fields"
    ''' <summary>
    ''' Only the public properties are read and written by XmlSerializer; these fields merely back
    ''' them.
    ''' </summary>
    Private materialUniqueIDField As String
    Private polygonField As ECTPolygonPoint()
    Private binderMaterialUniqueIDField As String
    Private binderCountField As Single
    Private airgapField As ENUMAirgapType
#End Region

#Region "Properties"
    Public Property MaterialUniqueID As String
        Get
            Return materialUniqueIDField
        End Get
        Set(ByVal value As String)
            materialUniqueIDField = value
        End Set
    End Property

    ''' <summary>
    ''' The attribute order differs from the layer class but has no effect. Output is a Polygon
    ''' wrapper with one unqualified Item per point, Nothing points omitted, and array order kept in
    ''' both directions.
    ''' </summary>
    <XmlArray(Form:=XmlSchemaForm.Unqualified), _
     XmlArrayItem("Item", Form:=XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property Polygon As ECTPolygonPoint()
        Get
            Return polygonField
        End Get
        Set(ByVal value As ECTPolygonPoint())
            polygonField = value
        End Set
    End Property

    Public Property BinderMaterialUniqueID As String
        Get
            Return binderMaterialUniqueIDField
        End Get
        Set(ByVal value As String)
            binderMaterialUniqueIDField = value
        End Set
    End Property

    Public Property BinderCount As Single
        Get
            Return binderCountField
        End Get
        Set(ByVal value As Single)
            binderCountField = value
        End Set
    End Property

    Public Property Airgap As ENUMAirgapType
        Get
            Return airgapField
        End Get
        Set(ByVal value As ENUMAirgapType)
            airgapField = value
        End Set
    End Property
#End Region

#Region "Serialization"

    ' 対象のXmlSerializerオブジェクトを格納するための変数
    Private Shared sSerializer As XmlSerializer

    ' Serializeメソッドで使用するXmlSerializerオブジェクトを取得する
    ' Serializerプロパティ
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' XmlSerializerオブジェクトを作成している
            ' 作成済みの場合は、作成済みのオブジェクトを返す
            If sSerializer Is Nothing Then
                ' This cache is separate from the one in ECTConstructionAddonsLayer: each class
                ' builds and keeps its own serializer for its own root element.
                Dim t As Type = GetType(ECTConstructionAddonsLayersMaterial)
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
        ' Serializes into memory, rewinds and reads the bytes back as a string.
        Dim sr As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Dim xml As String
        Try
            ' XmlSerializerオブジェクトを作成
            ' StreamReaderオブジェクトを作成する
            ms = New MemoryStream()
            ' シリアル化し、XMLファイルに保存する
            Serializer.Serialize(ms, Me)
            ' Without the rewind to position 0, ReadToEnd would start at the end of the stream and
            ' return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            sr = New StreamReader(ms)
            ' できあがったXMLを文字列として取得する
            xml = sr.ReadToEnd()
        Finally
            ' 開いた場合は閉じる
            If Not sr Is Nothing Then
                ' The reader's Dispose also closes ms; disposing ms afterwards only matters if the
                ' reader was never created.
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
            ByRef obj As ECTConstructionAddonsLayersMaterial, _
            ByRef exception As Exception) As Boolean
        ' Outputs are cleared before the attempt, so a False return always comes with obj set to
        ' Nothing.
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            ' Every exception is caught and handed back, so callers of this overload never see a
            ' throw.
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
            ByRef obj As ECTConstructionAddonsLayersMaterial) As Boolean
        ' The literal Nothing given for the ByRef exception means the cause of a failure is
        ' discarded.
        Return Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' 指定された文字列を逆シリアル化してオブジェクトを作成する。
    ''' </summary>
    ''' <param name="xml">革シリアル化する文字列</param>
    ''' <returns>作成されたオブジェクト</returns>
    Public Shared Function Deserialize(ByVal xml As String _
            ) As ECTConstructionAddonsLayersMaterial
        ' Lets exceptions propagate; the root element of xml must be
        ' ECTConstructionAddonsLayersMaterial, the default name for this type.
        Dim sr As StringReader = Nothing
        Dim reader As XmlReader
        Dim obj As ECTConstructionAddonsLayersMaterial
        Try
            ' XmlSerializerオブジェクトを作成
            ' XmlReaderオブジェクトを作成する
            sr = New StringReader(xml)
            ' The XmlReader reads straight from the in-memory string, so no file or stream stays
            ' open beyond this call.
            reader = XmlReader.Create(sr)
            ' XMLファイルから読み込み、逆シリアル化する
            obj = CType(Serializer.Deserialize(reader), ECTConstructionAddonsLayersMaterial)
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
        ' Turns any failure of the throwing SaveToFile into False plus the caught exception.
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
        ' Serializes first, then creates or overwrites the file, so a serialization error never
        ' truncates an existing file.
        Dim sw As StreamWriter = Nothing
        Dim fi As FileInfo
        Try
            ' XMLにシリアル化する
            Dim xml As String = Serialize()
            ' ファイルを開く
            fi = New FileInfo(fileName)
            ' FileInfo.CreateText truncates an existing file and writes UTF-8 text.
            sw = fi.CreateText()
            ' 保存する
            sw.WriteLine(xml)
            ' The XML is followed by a line terminator from WriteLine. Close flushes; the Finally
            ' Dispose releases the file if writing threw.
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
        ByRef obj As ECTConstructionAddonsLayersMaterial, _
        ByRef exception As Exception) As Boolean
        ' obj stays Nothing unless loading succeeds completely.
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
        ByRef obj As ECTConstructionAddonsLayersMaterial) As Boolean
        ' As with the two-argument Deserialize, the exception is dropped.
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    ''' <summary>
    ''' XMLファイルから情報を読み込んでオブジェクトを作成する。
    ''' </summary>
    ''' <param name="fileName">読み込むXMLのパス</param>
    ''' <returns>作成されたオブジェクト</returns>
    Public Shared Function LoadFromFile(ByVal fileName As String _
        ) As ECTConstructionAddonsLayersMaterial
        ' The file is read fully and closed before parsing, so parse errors never leave it open. A
        ' missing file throws from the FileStream constructor.
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Dim obj As ECTConstructionAddonsLayersMaterial
        Try
            ' ファイルを開く
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            ' XMLファイルをオブジェクトに逆シリアル化する
            Dim xml As String = sr.ReadToEnd()
            ' Closing the reader closes the FileStream too; the later Close and Dispose calls
            ' repeat that harmlessly.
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
    Public Overridable Function Clone() As ECTConstructionAddonsLayersMaterial
        ' Shallow copy: the Polygon array is shared, so changing one of its elements through
        ' either object shows in both; the strings and scalar fields are copied.
        Return DirectCast(MemberwiseClone(), ECTConstructionAddonsLayersMaterial)
    End Function

    Public Sub AddPolygonPoint(ByVal pPolygonPoint As ECTPolygonPoint)
        ' Passes the Polygon property, which may be Nothing on a new instance, to the helper; if
        ' that parameter is ByRef, VB assigns the result back through the Polygon setter.
        Tools.AddToCollection(Me.Polygon, pPolygonPoint)
    End Sub


#End Region

End Class

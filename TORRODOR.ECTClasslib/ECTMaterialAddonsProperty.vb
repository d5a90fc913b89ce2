' Holds three values (a string PropertyId, a Single Value and an ENUMMaterialBaseUnit) and
' converts them to and from XML text or files. Serialize and Deserialize work on strings through
' one cached serializer. SaveToFile writes that string to a file, and LoadFromFile reads a file's
' text and passes it to Deserialize. Each operation has a throwing form and Boolean forms that
' return the exception through a ByRef argument instead.
Option Strict On
Option Explicit On 
Imports System
Imports System.IO
Imports System.Xml.Serialization

<System.Serializable(), _
Microsoft.VisualBasic.ComClass("C4F8D841-179D-4603-9677-C7F730FDF878", "4C080BB2-6092-46f5-A9CD-541173645048", "BD8C47AA-D5B0-4d58-AE4B-AF3D422617DF")> _
Public Class ECTMaterialAddonsProperty

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "C4F8D841-179D-4603-9677-C7F730FDF878"
    Public Const InterfaceId As String = "4C080BB2-6092-46f5-A9CD-541173645048"
    Public Const EventsId As String = "BD8C47AA-D5B0-4d58-AE4B-AF3D422617DF"
#End Region

#Region "A micro traditional XML serializer"

    ''' <summary>
    ''' PropertyId is left out of the XML when it is Nothing.
    ''' </summary>
    Public Property PropertyId As String
    ''' <summary>
    ''' Value and ValueBaseUnit are value types, so the serializer always writes them, even when
    ''' they hold their defaults; the enum is written by member name.
    ''' </summary>
    Public Property Value As Single
    Public Property ValueBaseUnit As ENUMMaterialBaseUnit

    ''' <summary>
    ''' The serializer is created once on first access and shared by all instances and Shared calls,
    ''' since building an XmlSerializer is costly.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer((GetType(ECTMaterialAddonsProperty)))
            End If
            Return sSerializer
        End Get
    End Property
    Private Shared sSerializer As XmlSerializer


    ''' <summary>
    ''' Rewinding the memory stream before reading is needed, or ReadToEnd would start at the end
    ''' and return an empty string.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sri As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream
            Serializer.Serialize(ms, Me)
            ms.Seek(0, SeekOrigin.Begin)
            sri = New StreamReader(ms)
            Serialize = sri.ReadToEnd()
        Finally
            If sri IsNot Nothing Then
                sri.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Clears obj and exception before trying, so a caller can test the Boolean and find obj as
    ''' Nothing and the cause in exception after a failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsProperty, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsProperty) As Boolean
        Dim exception As Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws on malformed XML, on a wrong root element, or when ValueBaseUnit holds a name that is
    ''' not a member of the enum.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTMaterialAddonsProperty
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ECTMaterialAddonsProperty)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function


    ''' <summary>
    ''' This overload wraps the Sub below, catching any exception and returning it through the ByRef
    ''' argument.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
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
    ''' CreateText overwrites an existing file, and the trailing line break from WriteLine is
    ''' ignored when the XML is parsed again.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As StreamWriter = Nothing
        Try
            Dim xml As String = Serialize()
            Dim fileInf As FileInfo = New FileInfo(fileName)
            sw = fileInf.CreateText()
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' On any failure, such as a missing file or bad XML, obj stays Nothing and the exception is
    ''' returned instead of thrown.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddonsProperty, ByRef exception As Exception) As Boolean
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


    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddonsProperty) As Boolean
        Dim exception As Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' Opening with FileMode.Open throws if the file does not exist; the stream is closed before
    ''' parsing, so a Deserialize error does not hold the file.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTMaterialAddonsProperty
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim xmlStr As String = sr.ReadToEnd()
            sr.Close() : fs.Close()
            LoadFromFile = Deserialize(xmlStr)
        Finally
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' All members are value types or strings, and strings cannot be changed in place, so this
    ''' shallow copy behaves as an independent object.
    ''' </summary>
    Public Overridable Function Clone() As ECTMaterialAddonsProperty
        Clone = CType(MemberwiseClone(), ECTMaterialAddonsProperty)
    End Function


#End Region

   
End Class

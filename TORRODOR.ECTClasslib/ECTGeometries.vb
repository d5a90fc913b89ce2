' Holds an array of ECTGeometry objects in Item and converts the whole set to and from XML text,
' either in memory or through a file. Saving runs Serialize to get a string and then writes it to
' a file. Loading reads a file's text and hands it to Deserialize, which parses it with the same
' cached serializer. Each read or write comes in a throwing form and in Boolean forms that catch
' the exception and pass it back through a ByRef argument.
Option Strict On
Option Explicit On 
Imports System
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The ComClass attribute repeats the same three GUID strings that the constants below hold.
''' </summary>
<System.Serializable(), _
Microsoft.VisualBasic.ComClass("D13A95A5-C77A-487E-A3A2-CDB3E70A24B7", "5DB43941-54B3-4613-8A8F-2638AE570E36", "F0E7C441-9B99-460A-8167-7E4ACF64146B")> _
Public Class ECTGeometries

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "D13A95A5-C77A-487E-A3A2-CDB3E70A24B7"
    Public Const InterfaceId As String = "5DB43941-54B3-4613-8A8F-2638AE570E36"
    Public Const EventsId As String = "F0E7C441-9B99-460A-8167-7E4ACF64146B"
#End Region

#Region "A micro traditional XML serializer"

    ''' <summary>
    ''' Without an XmlArray attribute, the serializer writes this array as an Item element that
    ''' wraps one element per geometry; when the array is Nothing, the element is left out.
    ''' </summary>
    Public Property Item As ECTGeometry()

    ''' <summary>
    ''' The serializer is built on first use and then shared by every instance and every Shared call
    ''' of this class, because building an XmlSerializer for a type is costly.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer((GetType(ECTGeometries)))
            End If
            Return sSerializer
        End Get
    End Property
    Private Shared sSerializer As XmlSerializer


    ''' <summary>
    ''' Serializes into a memory stream, rewinds it and reads it back as text; without the Seek the
    ''' reader would start at the end and return an empty string.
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
    ''' obj and exception are cleared first, so on failure the caller sees obj as Nothing and gets
    ''' the exception instead of a throw; on success, exception stays Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometries, ByRef exception As Exception) As Boolean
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

    ''' <summary>
    ''' Same as the overload above, but the exception is discarded and only True or False reaches
    ''' the caller.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometries) As Boolean
        Dim exception As Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' Throws on malformed XML or on a root element that does not match this type; the Boolean
    ''' overloads rely on that throw to report failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTGeometries
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ECTGeometries)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function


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
    ''' FileInfo.CreateText creates the file or overwrites an existing one; WriteLine adds a line
    ''' break after the XML, which the parser ignores on load.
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


    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometries, ByRef exception As Exception) As Boolean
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


    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometries) As Boolean
        Dim exception As Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' FileMode.Open throws if the file does not exist; the text is read and the file closed before
    ''' parsing, so a Deserialize failure does not keep the file open.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTGeometries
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
    ''' MemberwiseClone is shallow: the copy shares the same Item array, so changing an element
    ''' through one object shows through the other.
    ''' </summary>
    Public Overridable Function Clone() As ECTGeometries
        Clone = CType(MemberwiseClone(), ECTGeometries)
    End Function


#End Region


End Class

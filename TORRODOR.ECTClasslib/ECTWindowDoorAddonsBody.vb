' Two serializable, COM-visible data classes: a window or door addon body holding sizes, material
' identifiers, window bar and glass settings, and an array of materials, each of which holds a
' thickness and an array of polygon points. Each class turns itself into XML text through its own
' shared XmlSerializer, builds an instance back from such text, and stores or reads that text in a
' file. SaveToFile calls Serialize and then writes the text, and LoadFromFile reads the whole file
' and then calls Deserialize. The Boolean overloads wrap the throwing versions, catch every
' exception and hand it back by reference.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices

''' <summary>
''' Root object for XML persistence; its nested materials are written inside the same document
''' because the Materials property is serialized as a child array.
''' </summary>
<System.Serializable(), _
ComClass("54593CCA-392B-4067-A41E-1AFE43E4073F", "CE43150E-4F0F-4AE7-B51C-42D6D028A27F", "1E2B995B-675B-4E31-983B-A696D822B932")> _
Public Class ECTWindowDoorAddonsBody

#Region "Guids"
    ''' <summary>
    ''' These three constants repeat the class, interface and events identifiers given to the
    ''' ComClass attribute above, so any change must be made in both places.
    ''' </summary>
    Public Const ClassId As String = "54593CCA-392B-4067-A41E-1AFE43E4073F"
    Public Const InterfaceId As String = "CE43150E-4F0F-4AE7-B51C-42D6D028A27F"
    Public Const EventsId As String = "1E2B995B-675B-4E31-983B-A696D822B932"
#End Region ' Guids

    Public Property InputType As ENUMInputType

    Public Property IsReferenceWindow As Boolean

    Public Property Eingabetyp_gWert As ENUMInputType

    Public Property Width As Single

    Public Property Height As Single

    Public Property GlasMaterialUniqueID As String

    Public Property GlasThickness As Single

    Public Property FrameMaterialUniqueID As String

    Public Property FrameThickness As Single

    Public Property FrameWidth As Single

    Public Property SillWidth As Single

    Public Property LintelWidth As Single

    Public Property WindowbarMaterialUniqueID As String

    Public Property WindowbarThickness As Single

    Public Property VerticalWindowbarCount As Single

    Public Property VerticalWindowbarWidth As Single

    Public Property HorizontalWindowbarCount As Single

    Public Property HorizontalWindowbarWidth As Single

    Public Property Glasratio As Single

    Public Property Glasperimeter_FreeInput_Checked As Boolean

    Public Property Glasperimeter_FreeInput_Value As Single

    Public Property Glasperimeter_Calculated As Single

    Public Property Roofwindow As Boolean

    Public Property OtherTransparentPart As Boolean

    ''' <summary>
    ''' The array is written as one element that holds an "Item" child per material; with IsNullable
    ''' False, null entries are left out instead of being written as nil elements.
    ''' </summary>
    <XmlArray(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlArrayItem("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property Materials As ECTWindowDoorAddonsBodyMaterial()

    Public Property ReferenceWindowDoorUniqueID As String

#Region "Methods"
    ''' <summary>
    ''' Holds the serializer once it is built, since building an XmlSerializer for a type is costly;
    ''' creation is not synchronized, so concurrent first calls may each build one and the last
    ''' assignment stays.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTWindowDoorAddonsBody))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Returns the whole object graph, materials and polygons included, as one XML string.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim buffer As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            buffer = New MemoryStream()
            Serializer.Serialize(buffer, Me)
            ' Writing leaves the stream position at its end, so without rewinding ReadToEnd would
            ' return an empty string.
            buffer.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(buffer)
            Serialize = reader.ReadToEnd()
        Finally
            ' Disposing the reader also closes the memory stream, so the second Dispose only acts
            ' if the reader was never created.
            If reader IsNot Nothing Then reader.Dispose()
            If buffer IsNot Nothing Then buffer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Resets obj and exception first, so on failure the caller gets obj Nothing, the caught
    ''' exception and False; for example malformed XML ends here through the
    ''' InvalidOperationException that XmlSerializer throws.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTWindowDoorAddonsBody, _
                            ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTWindowDoorAddonsBody.Deserialize(xml)
            Deserialize = True
        Catch ex As System.Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    ''' <summary>
    ''' Passes Nothing for the exception argument, so the reason for a failure is dropped and only
    ''' the Boolean result remains.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTWindowDoorAddonsBody) As Boolean
        Return ECTWindowDoorAddonsBody.Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' Throws on failure: a null string makes the StringReader constructor throw, and text that
    ''' does not match this type's XML shape makes the serializer throw.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String) As ECTWindowDoorAddonsBody
        Dim reader As StringReader = Nothing

        Try
            reader = New StringReader(xml)
            Deserialize = DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), ECTWindowDoorAddonsBody)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same wrapping pattern as the Boolean Deserialize: the exception is set to Nothing first and
    ''' returned by reference when writing fails.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            SaveToFile = True
        Catch ex As System.Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function

    ''' <summary>
    ''' CreateText creates the file or overwrites an existing one, and writes UTF-8 text; WriteLine
    ''' adds a line break after the XML, which the loader reads back as trailing whitespace.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim writer As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize()
            Dim ECTWindowDoorAddonsBodyfile As New FileInfo(fileName)
            writer = ECTWindowDoorAddonsBodyfile.CreateText()
            writer.WriteLine(xml)
            ' The explicit Close flushes the text before the Finally block; the later Dispose on
            ' an already closed writer has no further effect.
            writer.Close()
        Finally
            If writer IsNot Nothing Then writer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets obj to Nothing before trying, so a missing or unreadable file, or invalid XML, leaves
    ''' obj Nothing and returns False with the exception.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTWindowDoorAddonsBody, _
                            ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTWindowDoorAddonsBody) As Boolean
        Return ECTWindowDoorAddonsBody.LoadFromFile(fileName, obj, Nothing)
    End Function

    ''' <summary>
    ''' FileMode.Open requires the file to exist, otherwise FileNotFoundException is thrown before
    ''' any parsing.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ECTWindowDoorAddonsBody
        Dim file As FileStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(file)
            Dim xml As String = reader.ReadToEnd()
            ' The file is read fully and closed before parsing, so the file handle is released
            ' even while Deserialize runs or throws.
            reader.Close()
            file.Close()

            LoadFromFile = Deserialize(xml)
        Finally
            If file IsNot Nothing Then file.Dispose()
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' MemberwiseClone copies references, so the clone and the original share the same Materials
    ''' array and the same material objects.
    ''' </summary>
    Public Overridable Function Clone() As ECTWindowDoorAddonsBody
        Return DirectCast(MemberwiseClone(), ECTWindowDoorAddonsBody)
    End Function

    Public Sub AddMaterial(ByVal pMaterial As ECTWindowDoorAddonsBodyMaterial)
        Tools.AddToCollection(Materials, pMaterial)
    End Sub
#End Region ' Methods

End Class

''' <summary>
''' One material entry of a body: an identifier, a thickness and an outline given as polygon points;
''' it can also be saved and loaded as its own XML document.
''' </summary>
<System.Serializable(), _
ComClass("20036A45-0BD9-4455-B115-0ED6D33C9D88", "8EDB7E5E-C11F-422c-A586-CA20D02369ED", "B9CA9B59-5F52-4173-9257-CA63897719ED")> _
Public Class ECTWindowDoorAddonsBodyMaterial

#Region "Guids"
    Public Const ClassId As String = "20036A45-0BD9-4455-B115-0ED6D33C9D88"
    Public Const InterfaceId As String = "8EDB7E5E-C11F-422c-A586-CA20D02369ED"
    Public Const EventsId As String = "B9CA9B59-5F52-4173-9257-CA63897719ED"
#End Region ' Guids

    Public Property MaterialUniqueID As String

    Public Property Thickness As Single

    ''' <summary>
    ''' Serialized like the body's Materials: one array element with an "Item" child per point, with
    ''' null points left out.
    ''' </summary>
    <XmlArray(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlArrayItem("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property Polygon As ECTPolygonPoint()

#Region "Methods"
    ''' <summary>
    ''' Separate from the body's cache because each XmlSerializer is built for a single root type.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTWindowDoorAddonsBodyMaterial))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Same memory stream round trip as the body's Serialize, but the root element is this material
    ''' alone.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim buffer As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            buffer = New MemoryStream()
            Serializer.Serialize(buffer, Me)
            buffer.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(buffer)
            Serialize = reader.ReadToEnd()
        Finally
            If reader IsNot Nothing Then reader.Dispose()
            If buffer IsNot Nothing Then buffer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Follows the body's Boolean pattern: obj and exception are cleared first and failure is
    ''' reported by returning False.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTWindowDoorAddonsBodyMaterial, _
                            ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTWindowDoorAddonsBodyMaterial.Deserialize(xml)
            Deserialize = True
        Catch ex As System.Exception
            exception = ex
            Deserialize = False
        End Try
    End Function

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTWindowDoorAddonsBodyMaterial) As Boolean
        Return ECTWindowDoorAddonsBodyMaterial.Deserialize(xml, obj, Nothing)
    End Function

    Public Overloads Shared Function Deserialize(ByVal xml As String) As ECTWindowDoorAddonsBodyMaterial
        Dim reader As StringReader = Nothing

        Try
            reader = New StringReader(xml)
            Deserialize = DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), ECTWindowDoorAddonsBodyMaterial)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            SaveToFile = True
        Catch ex As System.Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function

    ''' <summary>
    ''' Like the body's version, this overwrites an existing file and appends a line break after the
    ''' XML.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim writer As StreamWriter = Nothing

        Try
            Dim xml As String = Serialize()
            Dim ECTWindowDoorAddonsBodyMaterialfile As New FileInfo(fileName)
            writer = ECTWindowDoorAddonsBodyMaterialfile.CreateText()
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If writer IsNot Nothing Then writer.Dispose()
        End Try
    End Sub

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTWindowDoorAddonsBodyMaterial, _
                            ByRef exception As System.Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch ex As System.Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTWindowDoorAddonsBodyMaterial) As Boolean
        Return ECTWindowDoorAddonsBodyMaterial.LoadFromFile(fileName, obj, Nothing)
    End Function

    ''' <summary>
    ''' Reads the whole file as text before parsing, and throws when the file is missing or its XML
    ''' does not describe a material.
    ''' </summary>
    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As ECTWindowDoorAddonsBodyMaterial
        Dim file As FileStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(file)
            Dim xml As String = reader.ReadToEnd()
            reader.Close()
            file.Close()

            LoadFromFile = Deserialize(xml)
        Finally
            If file IsNot Nothing Then file.Dispose()
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Shallow copy: the clone shares the Polygon array and its point objects with the original.
    ''' </summary>
    Public Overridable Function Clone() As ECTWindowDoorAddonsBodyMaterial
        Return DirectCast(MemberwiseClone(), ECTWindowDoorAddonsBodyMaterial)
    End Function

    Public Sub AddPolygonPoint(ByVal pPoint As ECTPolygonPoint)
        Tools.AddToCollection(Polygon, pPoint)
    End Sub

    ''' <summary>
    ''' Builds a new point from the two coordinates and then takes the same Tools.AddToCollection
    ''' path as the overload that takes a point, so both overloads add to the Polygon array the same
    ''' way.
    ''' </summary>
    Public Sub AddPolygonPoint(ByVal pX As Single, ByVal pY As Single)
        Dim polygonPoint As New ECTPolygonPoint()
        polygonPoint.X = pX
        polygonPoint.Y = pY
        Tools.AddToCollection(Polygon, polygonPoint)
    End Sub
#End Region ' Methods

End Class

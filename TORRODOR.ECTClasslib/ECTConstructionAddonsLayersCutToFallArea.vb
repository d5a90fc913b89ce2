' Holds the inputs for one cut-to-fall area entry and round-trips them as XML, either to a string
' or to a file. All instances share one XmlSerializer, which is built the first time it is needed.
' SaveToFile serializes to a string and writes it out, and LoadFromFile reads the whole file and
' hands the text to Deserialize(String). The Boolean overloads wrap those throwing versions,
' returning False with the caught exception instead. Read-only properties compute a shape area
' from Typ, height and base length, and scale it by Count; XmlSerializer writes only settable
' properties, so these areas are never stored in the XML.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Runtime.InteropServices



''' <summary>
''' The three constants below repeat the GUIDs given to ComClass and are kept equal to them. With no
''' explicit constructor, the implicit public parameterless one serves both COM and XmlSerializer.
''' </summary>
<Serializable(), ComClass("45B76810-3CE1-45D2-8A2E-08D20FB3FB18", "D311A04D-147D-436B-8F48-3B5782FE74CA", "E0317079-F189-4ACB-93E0-01C37CB51830")>
Public Class ECTConstructionAddonsLayersCutToFallArea
    ' Interface IDs
    Public Const ClassId As String = "45B76810-3CE1-45D2-8A2E-08D20FB3FB18"
    Public Const InterfaceId As String = "D311A04D-147D-436B-8F48-3B5782FE74CA"
    Public Const EventsId As String = "E0317079-F189-4ACB-93E0-01C37CB51830"
    
    ' Properties
    Public Property CutToFallID As Short
    Public Property Typ As ENUMCutToFallAreaType
    Public Property Name As String
    Public Property Count As Single
    Public Property BaseLengthOfShapeElement As Single
    Public Property HeightOfShapeElement As Single
    Public Property Slope As Single
    Public Property Thickness As Single
    Public Property SlopeInputType As ENUMCutToFallAreaType
    

    
    ' Serialization routines
    Private Shared sSerializer As XmlSerializer
    ''' <summary>
    ''' Built on first access and then reused by every instance, because constructing an
    ''' XmlSerializer for a type is costly. The field stays Nothing until the first Serialize or
    ''' Deserialize call.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionAddonsLayersCutToFallArea))
            End If
            
            Return sSerializer
        End Get
    End Property
    
    Public Overridable Function Serialize() As String
        
        Dim ms As MemoryStream = Nothing
        Dim sr As StreamReader = Nothing
        
        Try
            ms = New MemoryStream()
            
            Serializer.Serialize(ms, Me)
            ' Rewinds after writing, because the serializer leaves the position at the end;
            ' without this, ReadToEnd would return an empty string.
            ms.Seek(0, SeekOrigin.Begin)
            
            sr = New StreamReader(ms)
            
            Return sr.ReadToEnd()
        Finally
            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' Clears obj before trying, so on any failure the caller gets Nothing and False, with the
    ''' caught exception in exception, rather than a stale object. Nothing is rethrown.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ECTConstructionAddonsLayersCutToFallArea, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        
        Try
            obj = ECTConstructionAddonsLayersCutToFallArea.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(xml As String, ByRef obj As ECTConstructionAddonsLayersCutToFallArea) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(xml As String) As ECTConstructionAddonsLayersCutToFallArea
        Dim sr As StringReader = Nothing
        
        Try
            sr = New StringReader(xml)
            
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(sr)),ECTConstructionAddonsLayersCutToFallArea)
        Finally
            If Not sr Is Nothing Then sr.Dispose()
        End Try
    End Function
    
    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Overridable Sub SaveToFile(fileName As String)
        Dim sw As StreamWriter = Nothing
        
        Try
            ' Serializes before the file is opened, so a serialization error leaves any existing
            ' file untouched. CreateText then creates or truncates the file, and WriteLine adds a
            ' line break after the XML, which Deserialize accepts as trailing whitespace.
            Dim xml As String = Serialize()
            
            Dim info As FileInfo = New FileInfo(fileName)
            
            sw = info.CreateText()
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If Not sw Is Nothing Then sw.Dispose()
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ECTConstructionAddonsLayersCutToFallArea, ByRef exception As Exception) As Boolean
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
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ECTConstructionAddonsLayersCutToFallArea) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(fileName As String) As ECTConstructionAddonsLayersCutToFallArea
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        
        Try
            ' FileMode.Open throws if the file is missing. The whole text is read and both streams
            ' are closed before parsing, so the file is not held open while Deserialize runs or
            ' fails.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()
            
            sr.Close()
            fs.Close()
            
            Return ECTConstructionAddonsLayersCutToFallArea.Deserialize(xml)
        Finally
            If Not fs Is Nothing Then fs.Dispose()
            If Not sr Is Nothing Then sr.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' Shallow copy; every field here is a value type or an immutable string, so the copy is fully
    ''' independent of the original.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstructionAddonsLayersCutToFallArea
        Return CType(MemberwiseClone(),ECTConstructionAddonsLayersCutToFallArea)
    End Function    
    

    ' calculated Properties
    
    
    Public ReadOnly Property AreaTotal As Single
        Get
            ' Total for Count identical shapes: an area of 3 with Count 4 gives 12, and a Count of
            ' 0 gives 0. Count is a Single, so fractional counts scale proportionally.
            Return Me.area * Me.Count
        End Get
    End Property
    
    Public ReadOnly Property area As Single
        Get
            Dim area_Renamed As Single 
            ' Type A uses the full height-times-base product, and B and C take half of it: height
            ' 2 and base 3 give 6 for A and 3 for B or C. An undefinied value, and any value not
            ' listed, leaves area_Renamed at its default of 0.
            Select Case Me.Typ
                Case ENUMCutToFallAreaType.undefinied
                    area_Renamed = 0
                Case ENUMCutToFallAreaType.A
                    area_Renamed = Me.HeightOfShapeElement * Me.BaseLengthOfShapeElement
                Case ENUMCutToFallAreaType.B
                    area_Renamed = Me.HeightOfShapeElement * Me.BaseLengthOfShapeElement / 2
                Case ENUMCutToFallAreaType.C
                    area_Renamed = Me.HeightOfShapeElement * Me.BaseLengthOfShapeElement / 2
            End Select
                
            Return area_Renamed
        End Get
    End Property

End Class

' Holds a layer's entry type and orientation together with an array of material entries, and
' round-trips each class as XML through strings and files. Each class lazily builds and caches its
' own XmlSerializer. The serializer for the settings class also maps the nested material type, so
' one document carries the settings and every material entry. In both classes, SaveToFile goes
' through Serialize and LoadFromFile goes through Deserialize(String), and the Boolean overloads
' catch and report failures instead of throwing. Clone on the settings is shallow, so a clone
' shares its material array with the original.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' As in the Materials class below, these constants duplicate the ComClass GUIDs and are kept equal
''' to them.
''' </summary>
<Serializable(), ComClass("E6958025-E93A-4F7D-B50B-99BF678E775D", "C7D886AB-4CA7-426A-A035-46AE4AD1BCCE", "352D4BB8-7201-4D3B-9B9F-6BD902CBF1D7")>
Public Class ECTConstructionAddonsLayersInhomogeneousSettings
    ' Interface IDs
    Public Const ClassId As String = "E6958025-E93A-4F7D-B50B-99BF678E775D"
    Public Const InterfaceId As String = "C7D886AB-4CA7-426A-A035-46AE4AD1BCCE"
    Public Const EventsId As String = "352D4BB8-7201-4D3B-9B9F-6BD902CBF1D7"
    
    ' Properties
    Public Property EntryType As ENUMEntryType
    Public Property Orientation As ENUMOrientation
    ''' <summary>
    ''' Written as one child element per array entry, using the public settable properties of each
    ''' material entry. The Materials class's own Serialize method is not involved.
    ''' </summary>
    Public Property Material As ECTConstructionAddonsLayersInhomogeneousSettingsMaterials()

  
    
    ' Serialization routines
    Private Shared sSerializer As XmlSerializer
    ''' <summary>
    ''' Cached per class: this field is separate from the one in the Materials class, and the
    ''' serializer built here already covers the nested material type.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionAddonsLayersInhomogeneousSettings))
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
            ' Rewinds the memory stream before reading it back; otherwise the reader starts at the
            ' end and returns an empty string. StreamReader then decodes the bytes the serializer
            ' wrote.
            ms.Seek(0, SeekOrigin.Begin)
            
            sr = New StreamReader(ms)
            
            Return sr.ReadToEnd()
        Finally
            ' Disposing the reader also disposes the memory stream, so the second Dispose only
            ' matters when the reader was never created.
            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' Resets both out values first, so after a False return obj is Nothing and exception holds the
    ''' cause, whatever the caller passed in.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ECTConstructionAddonsLayersInhomogeneousSettings, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        
        Try
            obj = ECTConstructionAddonsLayersInhomogeneousSettings.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' Same as the three-argument form, but the exception is discarded; only the Boolean result
    ''' tells the caller it failed.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ECTConstructionAddonsLayersInhomogeneousSettings) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(xml As String) As ECTConstructionAddonsLayersInhomogeneousSettings
        Dim sr As StringReader = Nothing
        
        Try
            ' A Nothing xml makes the StringReader constructor throw ArgumentNullException.
            ' Malformed XML, or a root element for another type, makes Deserialize throw
            ' InvalidOperationException.
            sr = New StringReader(xml)
            
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(sr)),ECTConstructionAddonsLayersInhomogeneousSettings)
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
            ' Builds the XML string before touching the file, so a failure here does not truncate
            ' an existing file. CreateText overwrites any previous content.
            Dim xml As String = Serialize()
            
            Dim info As FileInfo = New FileInfo(fileName)
            
            sw = info.CreateText()
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If Not sw Is Nothing Then sw.Dispose()
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ECTConstructionAddonsLayersInhomogeneousSettings, ByRef exception As Exception) As Boolean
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
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ECTConstructionAddonsLayersInhomogeneousSettings) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(fileName As String) As ECTConstructionAddonsLayersInhomogeneousSettings
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        
        Try
            ' Opens read-only and fails if the file does not exist. The text is fully read and the
            ' streams are closed before parsing, so a parse error does not leave the file locked.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()
            
            sr.Close()
            fs.Close()
            
            Return ECTConstructionAddonsLayersInhomogeneousSettings.Deserialize(xml)
        Finally
            If Not fs Is Nothing Then fs.Dispose()
            If Not sr Is Nothing Then sr.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' Shallow copy: the clone shares the same Material array and its element objects, so changing
    ''' an entry through one is visible through the other. Assign a new array, or clone the
    ''' elements, to separate them.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstructionAddonsLayersInhomogeneousSettings
        Return CType(MemberwiseClone(),ECTConstructionAddonsLayersInhomogeneousSettings)
    End Function


End Class

''' <summary>
''' Element type of the settings' Material array. It can also be serialized, saved and loaded on its
''' own with the same methods as the settings class, using its own cached serializer.
''' </summary>
<Serializable(), ComClass("9778D9D8-8915-404E-B686-C4E94E0E4E7E", "EA82BCE3-CC28-4749-AEB6-54C75F45FAF3", "748E71E1-A3AF-4A18-8989-D3DA6991560C")>
Public Class ECTConstructionAddonsLayersInhomogeneousSettingsMaterials
    ' Interface IDs
    Public Const ClassId As String = "9778D9D8-8915-404E-B686-C4E94E0E4E7E"
    Public Const InterfaceId As String = "EA82BCE3-CC28-4749-AEB6-54C75F45FAF3"
    Public Const EventsId As String = "748E71E1-A3AF-4A18-8989-D3DA6991560C"
    
    ' Properties
    Public Property AbsoluteValue As Single
    Public Property ProcentualValue As Single
    Public Property EffectiveProcentual As Single
    Public Property MaterialUniqueID As String
    

    
    ' Serialization routines
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionAddonsLayersInhomogeneousSettingsMaterials))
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
            ' Same rewind as in the settings class, needed so ReadToEnd starts at the first byte
            ' written.
            ms.Seek(0, SeekOrigin.Begin)
            
            sr = New StreamReader(ms)
            
            Return sr.ReadToEnd()
        Finally
            If Not sr Is Nothing Then sr.Dispose()
            If Not ms Is Nothing Then ms.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' Never throws for bad input; a False return comes with obj set to Nothing and the caught
    ''' exception in exception.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As ECTConstructionAddonsLayersInhomogeneousSettingsMaterials, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        
        Try
            obj = ECTConstructionAddonsLayersInhomogeneousSettingsMaterials.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    
    Public Shared Function Deserialize(xml As String, ByRef obj As ECTConstructionAddonsLayersInhomogeneousSettingsMaterials) As Boolean
        Dim exception As Exception = Nothing
        Return Deserialize(xml, obj, exception)
    End Function
    
    Public Shared Function Deserialize(xml As String) As ECTConstructionAddonsLayersInhomogeneousSettingsMaterials
        Dim sr As StringReader = Nothing
        
        Try
            sr = New StringReader(xml)
            
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(sr)),ECTConstructionAddonsLayersInhomogeneousSettingsMaterials)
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
            ' Serialization runs before CreateText, so an existing file is only replaced once the
            ' XML string exists. The trailing line break from WriteLine is ignored on reload.
            Dim xml As String = Serialize()
            
            Dim info As FileInfo = New FileInfo(fileName)
            
            sw = info.CreateText()
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If Not sw Is Nothing Then sw.Dispose()
        End Try
    End Sub
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ECTConstructionAddonsLayersInhomogeneousSettingsMaterials, ByRef exception As Exception) As Boolean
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
    
    Public Shared Function LoadFromFile(fileName As String, ByRef obj As ECTConstructionAddonsLayersInhomogeneousSettingsMaterials) As Boolean
        Dim exception As Exception = Nothing
        Return LoadFromFile(fileName, obj, exception)
    End Function
    
    Public Shared Function LoadFromFile(fileName As String) As ECTConstructionAddonsLayersInhomogeneousSettingsMaterials
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        
        Try
            ' Missing files throw from the FileStream constructor here, and LoadFromFile(fileName,
            ' obj, exception) turns that into a False return.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim xml As String = sr.ReadToEnd()
            
            sr.Close()
            fs.Close()
            
            Return ECTConstructionAddonsLayersInhomogeneousSettingsMaterials.Deserialize(xml)
        Finally
            If Not fs Is Nothing Then fs.Dispose()
            If Not sr Is Nothing Then sr.Dispose()
        End Try
    End Function
    
    ''' <summary>
    ''' Every field is a Single or an immutable string, so this shallow copy is independent of the
    ''' original. The settings class's Clone does not call it for the entries of its array.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstructionAddonsLayersInhomogeneousSettingsMaterials
        Return CType(MemberwiseClone(),ECTConstructionAddonsLayersInhomogeneousSettingsMaterials)
    End Function
      
End Class

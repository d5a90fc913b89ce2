Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Root of a material set. Its XML holds the materials under Item.
''' Clone copies only the reference to the Item array, so
''' original and copy share the same ECTMaterial objects.
''' </summary>
<Serializable()> _
<ComClass(ECTMaterials.ClassId, ECTMaterials.InterfaceId, ECTMaterials.EventsId)> _
Public Class ECTMaterials

#Region "COM GUIDs"
   ' These  GUIDs provide the COM identity for this class 
   ' and its COM interfaces. If you change them, existing 
   ' clients will no longer be able to access the class.
   Public Const ClassId As String = "4E915F6A-366D-4FE2-8B24-9CEAEFB33D97"
   Public Const InterfaceId As String = "BE8AD8CD-A08D-4EE1-BC6F-443EB9BCC665"
   Public Const EventsId As String = "B51AB5BF-783E-4365-AB48-81490E7DE02A"
#End Region

   ''' <summary>
   ''' Nothing when no materials were set or read. A Nothing array is left out of the XML and reads
   ''' back as Nothing, so check it before looping.
   ''' </summary>
   Private itemField() As ECTMaterial

   '''<remarks/>
   Public Property Item() As ECTMaterial()
      Get
         Return Me.itemField
      End Get
      Set(ByVal Value As ECTMaterial())
         Me.itemField = Value
      End Set
   End Property

#Region "Serialation"

   ' A static seralizer is used for all instances of this class
   Private Shared sSerializer As XmlSerializer
   ''' <summary>
   ''' The serializer is built on first use and shared by all instances, because constructing an
   ''' XmlSerializer is costly.
   ''' </summary>
   Private Shared ReadOnly Property Serializer() As XmlSerializer
      Get
         If (sSerializer Is Nothing) Then
            sSerializer = New XmlSerializer(GetType(ECTMaterials))
         End If
         Return sSerializer
      End Get
   End Property

   '-------------------------------------------------------------------------------  
   ' Serialize
   '------------------------------------------------------------------------------- 
   Public Overridable Function Serialize() As String

      ' Used to serialize the object as XML
      ' Generally this would not be overriden by derived classes
      Dim stm As MemoryStream = Nothing
      Dim sr As StreamReader = Nothing

      Try
         stm = New MemoryStream
         Serializer.Serialize(stm, Me)

         ' Reset the stream and copy its contents
         ' to a new, readable stream.
         stm.Seek(0, SeekOrigin.Begin)
         ' The Seek above moves back to the start. Without it, ReadToEnd would return an empty
         ' string.
         sr = New StreamReader(stm)

         ' Return the XML document as a string
         Return sr.ReadToEnd()

      Finally
         ' Disposing the reader also closes the memory stream, so the second Dispose is harmless.
         If Not (sr Is Nothing) Then
            sr.Dispose()
         End If

         If Not (stm Is Nothing) Then
            stm.Dispose()
         End If
      End Try

   End Function

   '-------------------------------------------------------------------------------  
   ' Deserialize
   '------------------------------------------------------------------------------- 
   Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterials, ByRef exception As Exception) As Boolean

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      exception = Nothing
      ' obj is cleared first, so a failure never leaves an earlier value in it.
      obj = Nothing

      Try

         obj = Deserialize(xml)
         Return True

      Catch ex As Exception
         ' Malformed XML, Nothing as input, or a different root element all end here with False.
         exception = ex
      End Try

      Return False

   End Function

   '-------------------------------------------------------------------------------  
   ' Deserialize
   '------------------------------------------------------------------------------- 
   Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterials) As Boolean

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      Return Deserialize(xml, obj, Nothing)

   End Function

   ''' <summary>
   ''' Throws on any parse failure. The Boolean overloads catch it.
   ''' </summary>
   Public Shared Function Deserialize(ByVal xml As String) As ECTMaterials

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      Dim stm As StringReader = Nothing

      Try
         stm = New StringReader(xml)
         Return CType(Serializer.Deserialize(XmlReader.Create(stm)), ECTMaterials)

      Finally
         If Not (stm Is Nothing) Then
            stm.Dispose()
         End If
      End Try

   End Function

#End Region

#Region "File Methods"

   '-------------------------------------------------------------------------------  
   ' SaveToFile
   '------------------------------------------------------------------------------- 
   Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean

      ' Writes the XML document to a file
      ' Generally this would not be overriden by derived classes
      exception = Nothing

      Try
         SaveToFile(fileName)
         Return True

      Catch ex As Exception
         exception = ex
      End Try

      Return False

   End Function

   ''' <summary>
   ''' Replaces the whole file with the XML plus a trailing line break.
   ''' </summary>
   Public Overridable Sub SaveToFile(ByVal fileName As String)

      ' Saves an object to file as XML
      ' Generally this would not be overriden by derived classes
      Dim serialData As String
      Dim sw As StreamWriter = Nothing

      Try

         ' Get the serialized data
         serialData = Serialize()

         ' Create the file
         Dim fi As FileInfo = New FileInfo(fileName)
         ' The XML is produced before this call truncates the file, so a serialization error keeps
         ' the old content.
         sw = fi.CreateText()

         ' Write the data
         sw.WriteLine(serialData)
         sw.Close()

      Finally
         If Not (sw Is Nothing) Then
            sw.Dispose()
         End If
      End Try

   End Sub

   ''' <summary>
   ''' obj is Nothing and exception is set on any failure, including a missing file.
   ''' </summary>
   Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterials, ByRef exception As Exception) As Boolean

      ' Loads an object from file
      exception = Nothing
      obj = Nothing

      Try
         obj = LoadFromFile(fileName)
         Return True

      Catch ex As Exception
         exception = ex
      End Try

      Return False

   End Function

   Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterials) As Boolean

      ' Loads an object from file

      Return LoadFromFile(fileName, obj, Nothing)

   End Function

   Public Shared Function LoadFromFile(ByVal fileName As String) As ECTMaterials

      ' Loads an object from file
      Dim fs As FileStream = Nothing
      Dim sr As StreamReader = Nothing

      Try
         ' Read the XML document back in
         fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
         sr = New StreamReader(fs)
         Dim xml As String = sr.ReadToEnd()
         sr.Close()
         ' The file is released before parsing starts. The later Dispose calls have no effect.
         fs.Close()
         Return Deserialize(xml)

      Finally
         If Not (fs Is Nothing) Then
            fs.Dispose()
         End If

         If Not (sr Is Nothing) Then
            sr.Dispose()
         End If
      End Try

   End Function

#End Region

#Region "ICloneable Members"

   '-------------------------------------------------------------------------------  
   ' Clone
   '------------------------------------------------------------------------------- 
   Public Overridable Function Clone() As ECTMaterials

      ' Shallow copy
      ' Generally this would not be overriden by derived classes
      Return CType(Me.MemberwiseClone(), ECTMaterials)

   End Function

#End Region

End Class

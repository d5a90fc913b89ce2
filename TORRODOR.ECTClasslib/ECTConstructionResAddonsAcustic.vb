Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' XML, file and clone support for an acoustic result add-on. The class declares no data members,
''' so Serialize writes an empty root element.
''' </summary>
<Serializable()> _
<ComClass(ECTConstructionResAddonsAcustic.ClassId, ECTConstructionResAddonsAcustic.InterfaceId, ECTConstructionResAddonsAcustic.EventsId)> _
Public Class ECTConstructionResAddonsAcustic

#Region "COM GUIDs"
   ' These  GUIDs provide the COM identity for this class 
   ' and its COM interfaces. If you change them, existing 
   ' clients will no longer be able to access the class.
   Public Const ClassId As String = "986D5B4D-EA9A-46D7-9E20-2FAC0BF0BA69"
   Public Const InterfaceId As String = "18F71CC9-0EE7-46F4-9D06-20F3E7374EA4"
   Public Const EventsId As String = "9B389096-B6F6-4498-87F3-47005CD7E084"
#End Region

#Region "Serialation"

   ' A static seralizer is used for all instances of this class
   Private Shared sSerializer As XmlSerializer
   ''' <summary>
   ''' The serializer is built on first use and shared by all instances. Constructing an
   ''' XmlSerializer is costly, so every later call reuses this one.
   ''' </summary>
   Private Shared ReadOnly Property Serializer() As XmlSerializer
      Get
         If (sSerializer Is Nothing) Then
            sSerializer = New XmlSerializer(GetType(ECTConstructionResAddonsAcustic))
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
         ' Serialize leaves the stream positioned at its end. The Seek above is what lets
         ' ReadToEnd return the XML instead of an empty string.
         sr = New StreamReader(stm)

         ' Return the XML document as a string
         Return sr.ReadToEnd()

      Finally
         ' Disposing the reader also closes the memory stream, so the second Dispose below has no
         ' further effect.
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
   Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddonsAcustic, ByRef exception As Exception) As Boolean

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      exception = Nothing
      ' obj is cleared before the attempt, so a failed call never leaves a value from an earlier
      ' call in it.
      obj = Nothing

      Try

         obj = ECTConstructionResAddonsAcustic.Deserialize(xml)
         Return True

      Catch ex As Exception
         ' Any failure ends here, including malformed XML or Nothing passed as xml. The caller
         ' gets False and the exception instead of a throw.
         exception = ex
      End Try

      Return False

   End Function

   '-------------------------------------------------------------------------------   
   ' Deserialize
   '------------------------------------------------------------------------------- 
   Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddonsAcustic) As Boolean

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      Return ECTConstructionResAddonsAcustic.Deserialize(xml, obj, Nothing)

   End Function

   ''' <summary>
   ''' Throws on malformed XML, on a root element of another type, and on Nothing. The Boolean
   ''' overloads wrap this one.
   ''' </summary>
   Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionResAddonsAcustic

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      Dim stm As StringReader = Nothing

      Try
         stm = New StringReader(xml)
         Return CType(ECTConstructionResAddonsAcustic.Serializer.Deserialize(XmlReader.Create(stm)), ECTConstructionResAddonsAcustic)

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
   ''' Overwrites fileName with the XML followed by a line break. Errors propagate to the caller.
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
         ' Serialize has already run at this point. CreateText truncates an existing file, so a
         ' serialization failure leaves an old file unchanged.
         sw = fi.CreateText()

         ' Write the data
         sw.WriteLine(serialData)
         ' Close flushes the text to disk. The Dispose in Finally matters only when an earlier
         ' step threw.
         sw.Close()

      Finally
         If Not (sw Is Nothing) Then
            sw.Dispose()
         End If
      End Try

   End Sub

   ''' <summary>
   ''' obj is Nothing and exception is set on any failure, such as a missing file or unreadable XML.
   ''' </summary>
   Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddonsAcustic, ByRef exception As Exception) As Boolean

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

   Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddonsAcustic) As Boolean

      ' Loads an object from file

      Return LoadFromFile(fileName, obj, Nothing)

   End Function

   ''' <summary>
   ''' FileMode.Open requires the file to exist, so a missing file throws FileNotFoundException
   ''' here.
   ''' </summary>
   Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionResAddonsAcustic

      ' Loads an object from file
      Dim fs As FileStream = Nothing
      Dim sr As StreamReader = Nothing

      Try
         ' Read the XML document back in
         fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
         sr = New StreamReader(fs)
         Dim xml As String = sr.ReadToEnd()
         sr.Close()
         ' Both are closed before parsing, so the file is released before the XML is turned into
         ' an object. The Dispose calls below then have no effect.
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
   Public Overridable Function Clone() As ECTConstructionResAddonsAcustic

      ' Shallow copy
      ' Generally this would not be overriden by derived classes
      Return CType(Me.MemberwiseClone(), ECTConstructionResAddonsAcustic)

   End Function

#End Region

End Class

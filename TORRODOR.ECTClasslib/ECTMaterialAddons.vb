Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Container for a material's add-on groups and lists.
''' Clone copies references only, so original and copy share every nested
''' object and both arrays.
''' </summary>
<Serializable()> _
<ComClass(ECTMaterialAddons.ClassId, ECTMaterialAddons.InterfaceId, ECTMaterialAddons.EventsId)> _
Public Class ECTMaterialAddons

#Region "COM GUIDs"
   ' These  GUIDs provide the COM identity for this class 
   ' and its COM interfaces. If you change them, existing 
   ' clients will no longer be able to access the class.
   Public Const ClassId As String = "1BC44794-0750-45CE-A56B-26951B26A826"
   Public Const InterfaceId As String = "9D1FA47F-3B45-4409-96C0-42F11E2B710A"
   Public Const EventsId As String = "B3D1939C-7B27-48E1-BB3F-65CB02CBA5E7"
#End Region

   ''' <summary>
   ''' These stay Nothing unless set by the caller, by the XML or by the ECTMaterial constructor.
   ''' This class has no constructor that creates them, so a directly constructed instance has all
   ''' four empty.
   ''' </summary>
   Private quantityField As ECTMaterialAddonsQuantity
   Private physicsField As ECTMaterialAddonsPhysics
   Private oekoBaustoffeField As ECTMaterialAddonsOekoBaustoffe
   Private displayField As ECTMaterialAddonsDisplay

   ''' <summary>
   ''' Written as a Properties element holding one unqualified Item element per entry. With
   ''' IsNullable False, Nothing entries are not written: an array of 3 with a Nothing in the middle
   ''' reads back with 2 entries.
   ''' </summary>
   Private propertiesField() As ECTMaterialAddonsProperty
   ''' <summary>
   ''' Same layout as Properties, wrapped in a Types element. Nothing entries are dropped on save,
   ''' so positions in the array are not preserved across a round trip.
   ''' </summary>
   Private typesField() As ECTMaterialAddonsMaterialType

   '''<remarks/>
   Public Property Quantity() As ECTMaterialAddonsQuantity
      Get
         Return Me.quantityField
      End Get
      Set(ByVal Value As ECTMaterialAddonsQuantity)
         Me.quantityField = Value
      End Set
   End Property

   '''<remarks/>
   Public Property Physics() As ECTMaterialAddonsPhysics
      Get
         Return Me.physicsField
      End Get
      Set(ByVal Value As ECTMaterialAddonsPhysics)
         Me.physicsField = Value
      End Set
   End Property

   '''<remarks/>
    Public Property OekoBaustoffe() As ECTMaterialAddonsOekoBaustoffe
      Get
         Return Me.oekoBaustoffeField
      End Get
      Set(ByVal Value As ECTMaterialAddonsOekoBaustoffe)
         Me.oekoBaustoffeField = Value
      End Set
   End Property

   '''<remarks/>
   Public Property Display() As ECTMaterialAddonsDisplay
      Get
         Return Me.displayField
      End Get
      Set(ByVal Value As ECTMaterialAddonsDisplay)
         Me.displayField = Value
      End Set
   End Property

   '''<remarks/>
   <System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
   <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
   Public Property Properties() As ECTMaterialAddonsProperty()
      Get
         Return Me.propertiesField
      End Get
      Set(ByVal Value As ECTMaterialAddonsProperty())
         Me.propertiesField = Value
      End Set
   End Property

   '''<remarks/>
   <System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
   <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
   Public Property Types() As ECTMaterialAddonsMaterialType()
      Get
         Return Me.typesField
      End Get
      Set(ByVal Value As ECTMaterialAddonsMaterialType())
         Me.typesField = Value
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
            sSerializer = New XmlSerializer(GetType(ECTMaterialAddons))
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
         ' The Seek above rewinds the stream. Without it, ReadToEnd returns an empty string.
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
   Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddons, ByRef exception As Exception) As Boolean

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      exception = Nothing
      ' obj is cleared first, so a failed call never hands back a stale object.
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
   Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddons) As Boolean

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      Return Deserialize(xml, obj, Nothing)

   End Function

   ''' <summary>
   ''' Throws on any parse failure. The Boolean overloads catch it.
   ''' </summary>
   Public Shared Function Deserialize(ByVal xml As String) As ECTMaterialAddons

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      Dim stm As StringReader = Nothing

      Try
         stm = New StringReader(xml)
         Return CType(Serializer.Deserialize(XmlReader.Create(stm)), ECTMaterialAddons)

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
         ' Serialize ran first. A failure there leaves an existing file untouched, because only
         ' this call truncates it.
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
   Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddons, ByRef exception As Exception) As Boolean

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

   Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddons) As Boolean

      ' Loads an object from file

      Return LoadFromFile(fileName, obj, Nothing)

   End Function

   Public Shared Function LoadFromFile(ByVal fileName As String) As ECTMaterialAddons

      ' Loads an object from file
      Dim fs As FileStream = Nothing
      Dim sr As StreamReader = Nothing

      Try
         ' Read the XML document back in
         fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
         sr = New StreamReader(fs)
         Dim xml As String = sr.ReadToEnd()
         sr.Close()
         ' The file is released before parsing. The Dispose calls below then have no effect.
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
   Public Overridable Function Clone() As ECTMaterialAddons

      ' Shallow copy
      ' Generally this would not be overriden by derived classes
      Return CType(Me.MemberwiseClone(), ECTMaterialAddons)

   End Function

#End Region

End Class

Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' A material with identity, group, timestamps and its add-on tree.
''' Clone copies field values only, so original and copy
''' share one Addons object and keep the same UniqueID.
''' </summary>
<Serializable()> _
<ComClass(ECTMaterial.ClassId, ECTMaterial.InterfaceId, ECTMaterial.EventsId)> _
Public Class ECTMaterial

#Region "COM GUIDs"
   ' These  GUIDs provide the COM identity for this class 
   ' and its COM interfaces. If you change them, existing 
   ' clients will no longer be able to access the class.
   Public Const ClassId As String = "57472775-5437-4FED-846A-42EEF9193AC5"
   Public Const InterfaceId As String = "0A46148D-D344-48EE-A5F6-7E7E08C3A421"
   Public Const EventsId As String = "9B3C7E09-3F5F-4603-AFE1-BD868030372A"
#End Region

   Private nameField As String
   Private uniqueIDField As String
   ''' <summary>
   ''' Starts at 0, because the constructor sets no group.
   ''' </summary>
   Private materialGroupUniqueIDField As Integer
   Private dateCreatedField As Date
   Private dateChangedField As Date
   Private manufactorersIDField As String
   Private addonsField As ECTMaterialAddons

   '''<remarks/>
   Public Property Name() As String
      Get
         Return Me.nameField
      End Get
      Set(ByVal Value As String)
         Me.nameField = Value
      End Set
   End Property

   '''<remarks/>
   Public Property UniqueID() As String
      Get
         Return Me.uniqueIDField
      End Get
      Set(ByVal Value As String)
         Me.uniqueIDField = Value
      End Set
   End Property

   '''<remarks/>
   Public Property MaterialGroupUniqueID() As Integer
      Get
         Return Me.materialGroupUniqueIDField
      End Get
      Set(ByVal Value As Integer)
         Me.materialGroupUniqueIDField = Value
      End Set
   End Property

   '''<remarks/>
   Public Property DateCreated() As Date
      Get
         Return Me.dateCreatedField
      End Get
      Set(ByVal Value As Date)
         Me.dateCreatedField = Value
      End Set
   End Property

   '''<remarks/>
   Public Property DateChanged() As Date
      Get
         Return Me.dateChangedField
      End Get
      Set(ByVal Value As Date)
         Me.dateChangedField = Value
      End Set
   End Property

   '''<remarks/>
   Public Property ManufactorersID() As String
      Get
         Return Me.manufactorersIDField
      End Get
      Set(ByVal Value As String)
         Me.manufactorersIDField = Value
      End Set
   End Property

   ''' <summary>
   ''' Every nested add-on level is filled by the constructor. Callers that assign Nothing here or
   ''' deeper must check before reading through it.
   ''' </summary>
   Public Property Addons() As ECTMaterialAddons

      Get
         Return Me.addonsField
      End Get
      Set(ByVal Value As ECTMaterialAddons)
         Me.addonsField = Value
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
            sSerializer = New XmlSerializer(GetType(ECTMaterial))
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
   Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterial, ByRef exception As Exception) As Boolean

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
   Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterial) As Boolean

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      Return Deserialize(xml, obj, Nothing)

   End Function

   ''' <summary>
   ''' Throws on any parse failure. The Boolean overloads catch it.
   ''' </summary>
   Public Shared Function Deserialize(ByVal xml As String) As ECTMaterial

      ' Used to deserialize an object from XML
      ' Generally this would not be overriden by derived classes
      Dim stm As StringReader = Nothing

      Try
         stm = New StringReader(xml)
         Return CType(Serializer.Deserialize(XmlReader.Create(stm)), ECTMaterial)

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
   Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterial, ByRef exception As Exception) As Boolean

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

   Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterial) As Boolean

      ' Loads an object from file

      Return LoadFromFile(fileName, obj, Nothing)

   End Function

   Public Shared Function LoadFromFile(ByVal fileName As String) As ECTMaterial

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
   Public Overridable Function Clone() As ECTMaterial

      ' Shallow copy
      ' Generally this would not be overriden by derived classes
      Return CType(Me.MemberwiseClone(), ECTMaterial)

   End Function

#End Region

   ''' <summary>
   ''' XmlSerializer runs this constructor before applying the XML. A value missing from the XML
   ''' keeps the default set here, so a material read without UniqueID gets a fresh ID and the
   ''' current time. An Addons element in the XML replaces this whole default tree.
   ''' </summary>
   Public Sub New()
      ' Builds every nested add-on object, so paths such as
      ' Addons.Quantity.Thickness.PossibleValues need no check for Nothing on a new material. The
      ' Properties and Types arrays are left Nothing.
      Me.Addons = New ECTMaterialAddons()
      Me.Addons.Display = New ECTMaterialAddonsDisplay()
      Me.Addons.Quantity = New ECTMaterialAddonsQuantity()
      Me.Addons.Quantity.Thickness = New ECTMaterialMeasurePossibilities()
      Me.Addons.Quantity.Thickness.PossibleValues = New ECTMaterialMeasurePossibilitiesPossibleValues()
      Me.Addons.Quantity.Width = New ECTMaterialMeasurePossibilities()
      Me.Addons.Quantity.Width.PossibleValues = New ECTMaterialMeasurePossibilitiesPossibleValues()
      Me.Addons.OekoBaustoffe = New ECTMaterialAddonsOekoBaustoffe()
      Me.Addons.Physics = New ECTMaterialAddonsPhysics()

      Me.DateCreated = Now()
      ' DateCreated is copied instead of calling Now again, so a new material always starts with
      ' both dates exactly equal.
      Me.DateChanged = Me.DateCreated
      ' Each constructed instance gets its own ID. Clone does not run this constructor, so a copy
      ' keeps its source's ID.
      Me.UniqueID() = Utilities.CreateUniqueID
   End Sub

End Class

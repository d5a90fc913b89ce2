' Holds a whole library of building data (materials, windows and doors, constructions,
' construction results, geometries, zones, project data and a schema version) as arrays that
' XmlSerializer writes and reads as one XML document. Serialize and the string form of Deserialize
' do the real work; SaveToFile and LoadFromFile add file I/O around them, and the ByRef overloads
' wrap those again to return True or False plus the caught exception instead of throwing. After
' loading, SetReferences must run to turn the construction and window/door IDs stored in geometry
' areas into object links, because those links are not serialized. The Add methods grow the arrays
' one element at a time, and AddECTClasslib merges a second library through them.
Option Strict On

Option Explicit On

Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO
Imports System.ComponentModel

''' <summary>
''' ComClass exposes the class to COM with the three GUID constants below as its class, interface
''' and events identifiers, so changing any of them changes the COM identity that callers register
''' against.
''' </summary>
<Serializable(), _
Microsoft.VisualBasic.ComClass(ECTClasslib.ClassId, ECTClasslib.InterfaceId, ECTClasslib.EventsId)> _
Public Class ECTClasslib

#Region "ClassData"
	Public Const ClassId As String = "4B30347E-F2F5-49C5-8BB6-303371FE126F"
	Public Const InterfaceId As String = "1A02411B-EEC8-4CCC-B245-71625B28901F"
	Public Const EventsId As String = "EBF3DAD8-6026-40C3-9B55-C9FFC7338D3A"

#End Region 'ClassData

#Region "Variables"
	Private eCTMaterialsField() As ECTMaterial
	Private eCTWindowDoorsField() As ECTWindowDoor
	Private eCTConstructionsField() As ECTConstruction
	Private eCTConstructionsResField() As ECTConstructionRes
	Private eCTGeometriesField() As ECTGeometry
	Private eCTZonesField() As ECTZone
	Private eCTProjectDataField As ECTProjectData
	Private schemaVersionField As ENUMSchemaVersion
#End Region 'Variables

#Region "Properties"

	''' <summary>
	''' Each array property below is written as a wrapper element named after the property, with one
	''' unqualified Item child per entry.
	''' </summary>
	<System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
	<System.Xml.Serialization.XmlArrayAttribute()> _
	Public Property ECTMaterials() As ECTMaterial()
		Get
			Return Me.eCTMaterialsField
		End Get
		Set(ByVal value As ECTMaterial())
			Me.eCTMaterialsField = value
		End Set
	End Property

	<System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
	<System.Xml.Serialization.XmlArrayAttribute()> _
	Public Property ECTWindowDoors() As ECTWindowDoor()
		Get
			Return Me.eCTWindowDoorsField
		End Get
		Set(ByVal value As ECTWindowDoor())
			Me.eCTWindowDoorsField = value
		End Set
	End Property

	<System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
	<System.Xml.Serialization.XmlArrayAttribute()> _
	Public Property ECTConstructions() As ECTConstruction()
		Get
			Return Me.eCTConstructionsField
		End Get
		Set(ByVal value As ECTConstruction())
			Me.eCTConstructionsField = value
		End Set
	End Property

	<System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
	<System.Xml.Serialization.XmlArrayAttribute()> _
	Public Property ECTConstructionsRes() As ECTConstructionRes()
		Get
			Return Me.eCTConstructionsResField
		End Get
		Set(ByVal value As ECTConstructionRes())
			Me.eCTConstructionsResField = value
		End Set
	End Property

	<System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
	<System.Xml.Serialization.XmlArrayAttribute()> _
	Public Property ECTGeometries() As ECTGeometry()
		Get
			Return Me.eCTGeometriesField
		End Get
		Set(ByVal value As ECTGeometry())
			Me.eCTGeometriesField = value

		End Set
	End Property

	<System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
	<System.Xml.Serialization.XmlArrayAttribute()> _
	Public Property ECTZones() As ECTZone()
		Get
			Return Me.eCTZonesField
		End Get
		Set(ByVal value As ECTZone())
			Me.eCTZonesField = value
		End Set
	End Property

	Public Property ECTProjectData() As ECTProjectData
		Get
			Return Me.eCTProjectDataField
		End Get
		Set(ByVal value As ECTProjectData)
			Me.eCTProjectDataField = value
		End Set
	End Property

	Public Property SchemaVersion() As ENUMSchemaVersion
		Get
			Return Me.schemaVersionField
		End Get
		Set(ByVal value As ENUMSchemaVersion)
			Me.schemaVersionField = value
		End Set
	End Property


#End Region 'Properties

#Region "Serialization"

	''' <summary>
	''' Built on first use and then kept in sSerializer for every later call and every instance,
	''' because constructing an XmlSerializer for a type is costly.
	''' </summary>
	Private Shared ReadOnly Property Serializer() As XmlSerializer
		Get
			If sSerializer Is Nothing Then
				sSerializer = New XmlSerializer(GetType(ECTClasslib))
			End If
			Return sSerializer
		End Get
	End Property
	Private Shared sSerializer As XmlSerializer

	''' <summary>
	''' Writes this object through the shared serializer into a memory stream, then rewinds to the
	''' start before reading; without the Seek the reader would start where writing ended and return
	''' an empty string.
	''' </summary>
	Public Overridable Function Serialize() As String

		Dim xml As String
		Dim reader As StreamReader = Nothing
		Dim stream As Stream = Nothing
		Try
			'Serialize the object to a memory stream
			stream = New MemoryStream
			Serializer.Serialize(stream, Me)

			'Reset the stream, and read the object out as an XML string
			stream.Seek(0, System.IO.SeekOrigin.Begin)
			reader = New StreamReader(stream)
			xml = reader.ReadToEnd()
		Finally
			' Disposing the StreamReader also closes the stream it wraps, so the second Dispose
			' only repeats a close and does no harm.
			If reader IsNot Nothing Then reader.Dispose()
			If stream IsNot Nothing Then stream.Dispose()
		End Try

		Return xml
	End Function

	''' <summary>
	''' Both ByRef outputs are reset to Nothing first, so on failure the caller gets obj Nothing,
	''' the caught exception and False, and on success exception stays Nothing.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTClasslib, ByRef [exception] As Exception) As Boolean
		[exception] = Nothing
		obj = Nothing
		Try
			obj = ECTClasslib.Deserialize(xml)
			Return True
		Catch ex As Exception
			[exception] = ex
			Return False
		End Try
	End Function

	''' <summary>
	''' Same as the overload above but drops the exception, so the caller sees only True or False.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTClasslib) As Boolean
		Dim exception As Exception = Nothing
		Return Deserialize(xml, obj, exception)


	End Function

	''' <summary>
	''' Throws if the XML is malformed or its root does not match this type. The returned library
	''' has no Construction or WindowDoor links until SetReferences runs.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String) As ECTClasslib
		Dim reader As StringReader = Nothing
		Try
			reader = New StringReader(xml)
			Dim obj As ECTClasslib = DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), ECTClasslib)
			Return obj
		Finally
			If reader IsNot Nothing Then reader.Dispose()
		End Try

	End Function

	''' <summary>
	''' Any failure in serializing or writing comes back as False plus the exception instead of
	''' being thrown.
	''' </summary>
	Public Overridable Function SaveToFile(ByVal fileName As String, ByRef [exception] As Exception) As Boolean
		[exception] = Nothing
		Try
			SaveToFile(fileName)
			Return True
		Catch ex As Exception
			[exception] = ex
			Return False
		End Try
	End Function

	''' <summary>
	''' Serializes before the file is created, so a serialization error leaves an existing file
	''' untouched. CreateText then creates or overwrites the file, and WriteLine adds a line break
	''' after the XML.
	''' </summary>
	Public Overridable Sub SaveToFile(ByVal fileName As String)

		Dim writer As StreamWriter = Nothing
		Try
			Dim xml As String = Serialize()
			Dim file As FileInfo = New FileInfo(fileName)
			writer = file.CreateText
			writer.WriteLine(xml)
			writer.Close()
		Finally
			If writer IsNot Nothing Then
				writer.Dispose()
			End If

		End Try
	End Sub
#End Region 'Serialization

#Region "LoadFromFile"
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTClasslib, ByRef [exception] As Exception) As Boolean
		[exception] = Nothing
		obj = Nothing
		Try
			obj = ECTClasslib.LoadFromFile(fileName)
			Return True
		Catch ex As Exception
			[exception] = ex
			Return False
		End Try

	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTClasslib) As Boolean
		Dim exception As Exception = Nothing
		Return LoadFromFile(fileName, obj, exception)

	End Function

	''' <summary>
	''' Opens the file read-only and reads it whole, closing both streams before parsing, so the
	''' file is released even when Deserialize then throws. The Finally disposes them again, which
	''' is harmless after Close.
	''' </summary>
	Public Shared Function LoadFromFile(ByVal fileName As String) As ECTClasslib
		Dim file As FileStream = Nothing
		Dim reader As StreamReader = Nothing
		Try
			file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
			reader = New StreamReader(file)
			Dim xml As String = reader.ReadToEnd()
			reader.Close()
			file.Close()
			Return ECTClasslib.Deserialize(xml)
		Finally
			If file IsNot Nothing Then file.Dispose()
			If reader IsNot Nothing Then reader.Dispose()

		End Try
	End Function
#End Region 'LoadFromFile

#Region "Methods"
	''' <summary>
	''' MemberwiseClone makes a shallow copy. Both objects share the same arrays and elements until
	''' an Add method on one side swaps in a new array, so editing an element, or replacing one in
	''' place through AddECTMaterial, shows up in both.
	''' </summary>
	Public Overridable Function Clone() As ECTClasslib
		Return DirectCast(Me.MemberwiseClone(), ECTClasslib)
	End Function

	''' <summary>
	''' Walks each geometry, each of its areas and each window/door entry of an area, and sets
	''' Construction and WindowDoor by looking up the stored unique IDs in this library through
	''' ECTClasslibUtils. A Nothing or empty array at any level is skipped. Rerun it after adding
	''' constructions, windows/doors or geometries so the links match the arrays.
	''' </summary>
	Public Sub SetReferences()
		Dim x As Integer
		Dim y As Integer
		Dim z As Integer
		Dim lClasslibUtils As ECTClasslibUtils
		lClasslibUtils = New ECTClasslibUtils
		If Me.ECTGeometries IsNot Nothing AndAlso Me.ECTGeometries.Length > 0 Then
			For x = 0 To Me.ECTGeometries.Length - 1
				If Me.ECTGeometries(x).ECTGeometryAreas IsNot Nothing AndAlso Me.ECTGeometries(x).ECTGeometryAreas.Length > 0 Then
					For y = 0 To Me.ECTGeometries(x).ECTGeometryAreas.Length - 1
						' The lookup runs for every area, and whatever it returns replaces the
						' earlier link, so a stale link does not survive a rerun.
						Me.ECTGeometries(x).ECTGeometryAreas(y).Construction = lClasslibUtils.FindECTConstructionByUniqueID(Me, Me.ECTGeometries(x).ECTGeometryAreas(y).ECTConstructionUniqueID)
						If Me.ECTGeometries(x).ECTGeometryAreas(y).WindowsDoors IsNot Nothing AndAlso Me.ECTGeometries(x).ECTGeometryAreas(y).WindowsDoors.Length > 0 Then
							For z = 0 To Me.ECTGeometries(x).ECTGeometryAreas(y).WindowsDoors.Length - 1
								Me.ECTGeometries(x).ECTGeometryAreas(y).WindowsDoors(z).WindowDoor = lClasslibUtils.FindECTWindowDoorByUniqueID(Me, Me.ECTGeometries(x).ECTGeometryAreas(y).WindowsDoors(z).ECTWindowDoorUniqueID)
							Next
						End If
					Next
				End If
			Next
		End If
	End Sub

#End Region 'Methods

#Region "added Helping methods"

	''' <summary>
	''' Builds a text from the assembly's CodeBase, its assembly version and the name of the
	''' SchemaVersion enum value. If reading any of these throws, the exception message is returned
	''' in place of the version text.
	''' </summary>
	Public Function Version() As String
		Dim myAsm As System.Reflection.Assembly
		Dim strVersion As String = ""
		Dim ex As Exception

		myAsm = System.Reflection.Assembly.GetAssembly(Me.GetType)
		Try
			strVersion = "Name:" & myAsm.CodeBase & " Version :" & myAsm.GetName.Version.ToString & "SchemaVersion:" & CType(Me.SchemaVersion, System.Enum).ToString
		Catch ex
			strVersion = ex.Message
		End Try

		Version = strVersion
	End Function

	''' <summary>
	''' Merges one material by UniqueID. An unknown ID is appended. A known ID is replaced in place
	''' only when the new DateChanged is strictly later; otherwise the sub returns without a change.
	''' Example: with [A dated 2, B dated 5], adding B dated 7 replaces index 1, adding B dated 5
	''' leaves B unchanged, and adding C grows the array to three with C at index 2. Only the first
	''' matching entry is compared.
	''' </summary>
	Public Sub AddECTMaterial(ByVal pMaterial As ECTMaterial)
		Dim x As Integer
		Dim y As Integer
		Dim lIsAlreadyAdded As Boolean
		Dim ArrMaterials() As ECTMaterial
		Dim oMaterial As ECTMaterial

		' ReDim on a Nothing list creates a one-element array, and slot 0 is filled at the end.
		If Me.ECTMaterials Is Nothing Then
			ReDim Me.ECTMaterials(0)
			y = 0
		Else
			lIsAlreadyAdded = False
			y = -1
			For x = 0 To Me.ECTMaterials.Length - 1
				oMaterial = Me.ECTMaterials(x)
				If oMaterial.UniqueID = pMaterial.UniqueID Then
					lIsAlreadyAdded = True
					If oMaterial.DateChanged >= pMaterial.DateChanged Then
						Exit Sub
					Else
						y = x
						Exit For
					End If
				End If
			Next
			If lIsAlreadyAdded = False Then
				ArrMaterials = Me.ECTMaterials
				' ReDim Preserve copies the entries into an array one slot longer, which is then
				' assigned back before y points at its last index.
				ReDim Preserve ArrMaterials(UBound(Me.ECTMaterials) + 1)
				Me.ECTMaterials = ArrMaterials
				y = UBound(Me.ECTMaterials)
			End If
		End If
		If y <> -1 Then
			Me.ECTMaterials(y) = pMaterial
		End If
	End Sub

	''' <summary>
	''' Always appends and never checks UniqueID, so a construction that is already present is
	''' stored twice.
	''' </summary>
	Public Sub AddECTConstruction(ByVal pECTConstruction As ECTConstruction)
		Dim ArrConstruction() As ECTConstruction
		If Me.ECTConstructions Is Nothing Then
			ReDim Me.ECTConstructions(0)
		Else
			ArrConstruction = Me.ECTConstructions
			ReDim Preserve ArrConstruction(UBound(Me.ECTConstructions) + 1)
			Me.ECTConstructions = ArrConstruction
		End If
		Me.ECTConstructions(UBound(Me.ECTConstructions)) = pECTConstruction
	End Sub
	''' <summary>
	''' Uses the same merge rule as AddECTMaterial, keyed on UniqueID and DateChanged.
	''' </summary>
	Public Sub AddECTWindowDoor(ByVal pECTWindowDoor As ECTWindowDoor)
		Dim x As Integer
		Dim y As Integer
		Dim lIsAlreadyAdded As Boolean
		Dim ArrDoors() As ECTWindowDoor
		Dim oDoor As ECTWindowDoor
		If Me.ECTWindowDoors Is Nothing Then
			ReDim Me.ECTWindowDoors(0)
			y = 0
		Else
			lIsAlreadyAdded = False
			y = -1
			For x = 0 To Me.ECTWindowDoors.Length - 1
				oDoor = Me.ECTWindowDoors(x)
				If oDoor.UniqueID = pECTWindowDoor.UniqueID Then
					lIsAlreadyAdded = True
					If oDoor.DateChanged >= pECTWindowDoor.DateChanged Then
						Exit Sub
					Else
						y = x
						Exit For
					End If
				End If
			Next
			If lIsAlreadyAdded = False Then
				ArrDoors = Me.ECTWindowDoors
				ReDim Preserve ArrDoors(UBound(Me.ECTWindowDoors) + 1)
				Me.ECTWindowDoors = ArrDoors
				y = UBound(Me.ECTWindowDoors)
			End If
		End If
		If y <> -1 Then
			Me.ECTWindowDoors(y) = pECTWindowDoor
		End If
	End Sub

	''' <summary>
	''' Appends without a duplicate check. The new geometry's area links are not refreshed here.
	''' </summary>
	Public Sub AddECTGeometry(ByVal pECTGeometry As ECTGeometry)
		Dim ArrGeometries() As ECTGeometry
		If Me.ECTGeometries Is Nothing Then
			ReDim Me.ECTGeometries(0)
		Else
			ArrGeometries = Me.ECTGeometries
			ReDim Preserve ArrGeometries(UBound(Me.ECTGeometries) + 1)
			Me.ECTGeometries = ArrGeometries
		End If
		Me.ECTGeometries(UBound(Me.ECTGeometries)) = pECTGeometry
	End Sub
	''' <summary>
	''' Appends without a duplicate check, the same as constructions and geometries.
	''' </summary>
	Public Sub AddECTZone(ByVal pECTZone As ECTZone)
		Dim ArrECTZones() As ECTZone
		If Me.ECTZones Is Nothing Then
			ReDim Me.ECTZones(0)
		Else
			ArrECTZones = Me.ECTZones
			ReDim Preserve ArrECTZones(UBound(Me.ECTZones) + 1)
			Me.ECTZones = ArrECTZones

		End If
		Me.ECTZones(UBound(Me.ECTZones)) = pECTZone
	End Sub
	''' <summary>
	''' Changes only the given zone, not this library's arrays. It appends a new assigned-unit entry
	''' that holds pUniqueID even when that ID is already assigned, and the zone does not have to be
	''' in ECTZones.
	''' </summary>
	Public Sub AddAssignedECTGeometryUnitToECTZone(ByVal pECTZone As ECTZone, ByVal pUniqueID As String)

		Dim ArrAssignedUnits As ECTZoneAssignedECTGeometryUnit()

		If pECTZone.AssignedECTGeometryUnits Is Nothing Then
			ReDim pECTZone.AssignedECTGeometryUnits(0)
		Else
			With pECTZone
				ArrAssignedUnits = .AssignedECTGeometryUnits
				ReDim Preserve ArrAssignedUnits(UBound(pECTZone.AssignedECTGeometryUnits) + 1)
				.AssignedECTGeometryUnits = ArrAssignedUnits
			End With
		End If
		pECTZone.AssignedECTGeometryUnits(UBound(pECTZone.AssignedECTGeometryUnits)) = New ECTZoneAssignedECTGeometryUnit With {.ECTGeometryUnitUniqueId = pUniqueID}

	End Sub
	''' <summary>
	''' Merges another library into this one. Materials and windows/doors follow the
	''' UniqueID/DateChanged rule, while constructions, geometries and zones are appended even when
	''' already present. Elements are shared by reference, not copied, and ECTConstructionsRes,
	''' project data and schema version are not taken over.
	''' </summary>
	Public Sub AddECTClasslib(ByVal pECTClasslib As ECTClasslib)
		If pECTClasslib.ECTMaterials IsNot Nothing Then
			For Each lMaterial As ECTMaterial In pECTClasslib.ECTMaterials
				AddECTMaterial(lMaterial)
			Next
		End If

		If pECTClasslib.ECTConstructions IsNot Nothing Then
			For Each lConstruction As ECTConstruction In pECTClasslib.ECTConstructions
				AddECTConstruction(lConstruction)
			Next
		End If
		If pECTClasslib.ECTWindowDoors IsNot Nothing Then
			For Each lECTWindowDoor As ECTWindowDoor In pECTClasslib.ECTWindowDoors
				AddECTWindowDoor(lECTWindowDoor)
			Next
		End If
		If pECTClasslib.ECTGeometries IsNot Nothing Then
			For Each lECTGeometry As ECTGeometry In pECTClasslib.ECTGeometries
				AddECTGeometry(lECTGeometry)
			Next
		End If
		If pECTClasslib.ECTZones IsNot Nothing Then
			For Each lECTZone As ECTZone In pECTClasslib.ECTZones
				AddECTZone(lECTZone)
			Next
		End If
	End Sub
#End Region

End Class

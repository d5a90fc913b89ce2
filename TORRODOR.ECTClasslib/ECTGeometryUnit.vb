' Describes one geometry unit: its name, identifier, type, heating flag, temperature and room
' dimensions. It also carries two growable arrays, one of ECTGeometryUnitVolume entries and one of
' ECTGeometryGenericParameter entries, and converts the whole tree to and from XML text and files.
' AddVolume and AddGenericParameter grow the arrays one entry at a time. The Serialize,
' Deserialize, SaveToFile and LoadFromFile overloads offer throwing forms and Boolean forms that
' report the caught exception through a ByRef argument. One shared XmlSerializer, created on first
' use, handles every call.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.IO

<Serializable(), ComClass(ECTGeometryUnit.ClassId, ECTGeometryUnit.InterfaceId, ECTGeometryUnit.EventsId)>  _
Public Class ECTGeometryUnit

#Region  "GUID-Konstanten"
	Public Const ClassId As String = "124B9FF0-2C57-4042-AFAC-EB0FAE1295C6"
	Public Const InterfaceId As String = "022C70B5-F6D7-40CF-9E66-047C7E6B66B7"
	Public Const EventsId As String = "BFCACBB3-4F28-4D86-95B5-AA21D656AB7E"
#End Region

#Region  "Eigenschaften"
	Private nameField As String
	Private uniqueIDField As String
	Private typeField As ENUMECTGeometryUnitType
	Private volumesField() As ECTGeometryUnitVolume
	Private heatedField As Boolean
	Private temperatureField As Single
	Private depthToGroundField As Single
	Private roomLengthField As Single
	Private roomWidthField As Single
	Private roomHeightField As Single
	Private roomAreaField As Single
	Private roomHeightMiddleAboveGroundField As Single
	Private genericParametersField() As ECTGeometryGenericParameter

	'Aussentemperatur:  UniqueID = "ECTGEOMETRYUNIT_AUSSEN_UNIQUEID"
	'						  Name = entfällt (wird ggf. lokalisiert)
	'						  Type = ENUMECTGeometryUnitType.enECTGeometryUnitTypeAussen
	'						Volume = keine Volumes
	'				GenericParameters = als Parameter enthält die "Value" die Temperatur in °C als Singleformatierte Dezimalzahl
	Public Const ECTGEOMETRYUNIT_AUSSEN_UNIQUEID As String = "ECTGEOMETRYUNIT_AUSSEN_UNIQUEID"

	Public Property Name() As String
		Get
			Return nameField
		End Get
		Set(ByVal value As String)
			nameField = value
		End Set
	End Property

	Public Property UniqueID() As String
		Get
			Return uniqueIDField
		End Get
		Set(ByVal value As String)
			uniqueIDField = value
		End Set
	End Property

	''' <summary>
	''' The brackets are needed because Type is a Visual Basic keyword; callers and the XML still
	''' see the name Type.
	''' </summary>
	Public Property [Type]() As ENUMECTGeometryUnitType
		Get
			Return typeField
		End Get
		Set(ByVal value As ENUMECTGeometryUnitType)
			typeField = value
		End Set
	End Property

	''' <summary>
	''' The array is written as a Volumes element with one unqualified child element named Item per
	''' entry. A Nothing array writes no element, and reading such XML leaves the property Nothing,
	''' which AddVolume treats as empty.
	''' </summary>
	<XmlArray(Form:=XmlSchemaForm.Unqualified), XmlArrayItem("Item", Form:=XmlSchemaForm.Unqualified, IsNullable:=False)>  _
	Public Property Volumes() As ECTGeometryUnitVolume()
		Get
			Return volumesField
		End Get
		Set(ByVal value As ECTGeometryUnitVolume())
			volumesField = value
		End Set
	End Property

	Public Property Heated() As Boolean
		Get
			Return heatedField
		End Get
		Set(ByVal value As Boolean)
			heatedField = value
		End Set
	End Property

	Public Property Temperature() As Single
		Get
			Return temperatureField
		End Get
		Set(ByVal value As Single)
			temperatureField = value
		End Set
	End Property

	Public Property DepthToGround() As Single
		Get
			Return depthToGroundField
		End Get
		Set(ByVal value As Single)
			depthToGroundField = value
		End Set
	End Property

	Public Property RoomLength() As Single
		Get
			Return roomLengthField
		End Get
		Set(ByVal value As Single)
			roomLengthField = value
		End Set
	End Property

	Public Property RoomWidth() As Single
		Get
			Return roomWidthField
		End Get
		Set(ByVal value As Single)
			roomWidthField = value
		End Set
	End Property

	Public Property RoomHeight() As Single
		Get
			Return roomHeightField
		End Get
		Set(ByVal value As Single)
			roomHeightField = value
		End Set
	End Property

	Public Property RoomArea() As Single
		Get
			Return roomAreaField
		End Get
		Set(ByVal value As Single)
			roomAreaField = value
		End Set
	End Property

	Public Property RoomHeightMiddleAboveGround() As Single
		Get
			Return roomHeightMiddleAboveGroundField
		End Get
		Set(ByVal value As Single)
			roomHeightMiddleAboveGroundField = value
		End Set
	End Property

	''' <summary>
	''' Uses the same layout as Volumes, with each parameter written as an Item child of a
	''' GenericParameters element.
	''' </summary>
	<XmlArrayItem("Item", Form:=XmlSchemaForm.Unqualified, IsNullable:=False), XmlArray(Form:=XmlSchemaForm.Unqualified)>  _
	Public Property GenericParameters() As ECTGeometryGenericParameter()
		Get
			Return genericParametersField
		End Get
		Set(ByVal value As ECTGeometryGenericParameter())
			genericParametersField = value
		End Set
	End Property
#End Region

#Region  "Serialisieren/Deserialisieren"
	' This structure demonstrates how to save and load the object's data using
	' the Xml Serialization facilities in the .NET Framework.
	' Reference:  ms-help://MS.VSCC.v90/MS.MSDNQTR.v90.en/dnxml/html/xml07212002.htm

	' The XmlSerializer that will be used to serialize and deserialize the data
	Private Shared sSerializer As XmlSerializer

	' Accessor for the instance of the XmlSerializer object
	Private Shared ReadOnly Property Serializer() As XmlSerializer
		Get
			If sSerializer Is Nothing Then
				' The serializer reflects over the whole type tree, so nested volumes and
				' parameters are written and read here, not through those classes' own Serialize
				' or Deserialize methods.
				sSerializer = New XmlSerializer(GetType(ECTGeometryUnit))
			End If
			Return sSerializer
		End Get
	End Property

	' Serialize this object to XML
	Overridable Function Serialize() As String
		Dim stream As MemoryStream = Nothing
		Dim reader As StreamReader = Nothing

		Try
			'Stream zuweisen
			stream = New MemoryStream

			' Serialize this value type to a stream
			Serializer.Serialize(stream, Me)
			' Rewinding is required because serializing leaves the position at the end, and
			' ReadToEnd would otherwise return an empty string.
			stream.Seek(0, SeekOrigin.Begin)

			reader = New StreamReader(stream)

			Serialize = reader.ReadToEnd()
		Finally
			If Not reader Is Nothing Then
				reader.Dispose()
			End If

			If Not stream Is Nothing Then
				stream.Dispose()
			End If
		End Try
	End Function

	' Deserialize this object from XML
	Public Shared Function Deserialize(ByVal xml As String, _
					   ByRef obj As ECTGeometryUnit, _
					   ByRef exception As Exception) As Boolean
		exception = Nothing
		' Clearing obj first guarantees callers receive Nothing, never a stale object, when
		' parsing fails.
		obj = Nothing

		Try
			obj = ECTGeometryUnit.Deserialize(xml)
			Deserialize = True
		Catch ex As Exception
			exception = ex
			Deserialize = False
		End Try
	End Function

	Public Shared Function Deserialize(ByVal xml As String, _
					   ByRef obj As ECTGeometryUnit) As Boolean
		Dim exception As Exception = Nothing

		' This calls the three-argument overload; the caught exception is discarded, so the caller
		' only learns success or failure.
		Deserialize = Deserialize(xml, obj, exception)
	End Function

	Public Shared Function Deserialize(ByVal xml As String) As ECTGeometryUnit
		Dim reader As StringReader = Nothing

		Try
			' Deserialize this value type to a stream
			reader = New StringReader(xml)

			' Throws on malformed XML or on a root element that is not an ECTGeometryUnit; the
			' Boolean overloads turn this into False.
			Deserialize = CType(ECTGeometryUnit.Serializer.Deserialize(XmlReader.Create(reader)), ECTGeometryUnit)
		Finally
			If Not reader Is Nothing Then
				reader.Dispose()
			End If
		End Try
	End Function

	' Save the data object to a file after serializing it to XML
	Overridable Function SaveToFile(ByVal fileName As String, _
					ByRef exception As Exception) As Boolean
		exception = Nothing

		Try
			Me.SaveToFile(fileName)
			SaveToFile = True
		Catch ex As Exception
			exception = ex
			SaveToFile = False
		End Try
	End Function

	Overridable Sub SaveToFile(ByVal fileName As String)
		Dim writer As StreamWriter = Nothing

		Try
			' Serializing before opening the file means a failure here leaves an existing file as
			' it was.
			Dim xml As String = Me.Serialize()
			Dim file As New FileInfo(fileName)

			' CreateText overwrites any existing file of that name.
			writer = file.CreateText()
			writer.WriteLine(xml)
			writer.Close()
		Finally
			If Not writer Is Nothing Then
				writer.Dispose()
			End If
		End Try
	End Sub

	' Load the data object from a file after deserializing from XML
	Public Shared Function LoadFromFile(ByVal fileName As String, _
						ByRef obj As ECTGeometryUnit, _
						ByRef exception As Exception) As Boolean
		exception = Nothing
		obj = Nothing

		Try
			obj = ECTGeometryUnit.LoadFromFile(fileName)
			LoadFromFile = True
		Catch ex As Exception
			exception = ex
			LoadFromFile = False
		End Try
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String, _
					ByRef obj As ECTGeometryUnit) As Boolean
		Dim exception As Exception = Nothing

		LoadFromFile = ECTGeometryUnit.LoadFromFile(fileName, obj, exception)
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String) As ECTGeometryUnit
		Dim file As FileStream = Nothing
		Dim reader As StreamReader = Nothing

		Try
			' A missing file throws here because FileMode.Open does not create one.
			file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
			reader = New StreamReader(file)

			Dim xml As String = reader.ReadToEnd()

			' The file is released before parsing, so a parse error cannot keep it locked; the
			' later Dispose calls are then harmless repeats.
			reader.Close()
			file.Close()

			LoadFromFile = ECTGeometryUnit.Deserialize(xml)
		Finally
			If Not file Is Nothing Then
				file.Dispose()
			End If

			If Not reader Is Nothing Then
				reader.Dispose()
			End If
		End Try
	End Function
#End Region

#Region  "Methoden"
	Overridable Function Clone() As ECTGeometryUnit
		' The clone is shallow: it shares the Volumes and GenericParameters arrays and their
		' elements with the original. AddVolume and AddGenericParameter replace the array rather
		' than growing it in place. Adding to the clone afterwards therefore leaves the original's
		' array unchanged, but editing a shared volume affects both.
		Clone = CType(Me.MemberwiseClone, ECTGeometryUnit)
	End Function

	''' <summary>
	''' Each call grows the array by exactly one slot and stores the new entry last, keeping
	''' insertion order and copying the whole array every time. With two volumes (UBound 1), the
	''' array is resized to indexes 0 to 2 and the new volume goes to index 2. With Nothing, the
	''' result is a one-element array holding only the new volume. Duplicates and Nothing arguments
	''' are stored as given.
	''' </summary>
	Public Sub AddVolume(ByVal pECTGeometryUnitVolume As ECTGeometryUnitVolume)
		Dim aVolume() As ECTGeometryUnitVolume
		If Volumes Is Nothing Then
			ReDim aVolume(0)
			Volumes = aVolume
		Else
			aVolume = Volumes
			' ReDim Preserve allocates a new array and copies the old items, so assigning it back
			' through the property is what makes the growth visible.
			ReDim Preserve aVolume(0 To UBound(Volumes) + 1)
			Volumes = aVolume
		End If
		Volumes(UBound(Volumes)) = pECTGeometryUnitVolume
	End Sub

	''' <summary>
	''' Uses the same one-slot growth as AddVolume, applied to GenericParameters; for example, three
	''' parameters (UBound 2) become four, and the new one sits at index 3.
	''' </summary>
	Public Sub AddGenericParameter(ByVal pECTGenericGeometryParameter As ECTGeometryGenericParameter)
		Dim aParameter() As ECTGeometryGenericParameter
		If GenericParameters Is Nothing Then
			ReDim aParameter(0)
			GenericParameters = aParameter
		Else
			aParameter = GenericParameters
			ReDim Preserve aParameter(0 To UBound(GenericParameters) + 1)
			GenericParameters = aParameter
		End If
		GenericParameters(UBound(GenericParameters)) = pECTGenericGeometryParameter
	End Sub
#End Region
End Class

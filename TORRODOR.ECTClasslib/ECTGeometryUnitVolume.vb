' Describes one volume part of a geometry unit: a name, a type, a sign and a parameter text, both
' kept as strings, a volume figure, and an array of generic parameters. The class converts itself
' to and from XML text and files through one shared XmlSerializer. Serialize feeds SaveToFile, and
' LoadFromFile reads a file's text and hands it to Deserialize. Each has Boolean overloads that
' catch the exception and return it through a ByRef argument. Inside an ECTGeometryUnit, volumes
' are serialized as part of the unit's XML rather than through these methods.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.IO

<Serializable(), ComClass(ECTGeometryUnitVolume.ClassId, ECTGeometryUnitVolume.InterfaceId, ECTGeometryUnitVolume.EventsId)>  _
Public Class ECTGeometryUnitVolume

#Region  "GUID-Konstanten"
	Public Const ClassId As String = "1D6665F6-6C15-4C5A-B089-35284C445895"
	Public Const InterfaceId As String = "6A18994A-78A9-4C01-AC06-26311AC1127C"
	Public Const EventsId As String = "B84C264D-5449-43A4-BF18-AF015B115E5D"
#End Region

#Region  "Eigenschaften"
	Private nameField As String
	Private typeField As ENUMECTGeometryVolumeType
	Private signField As String
	Private parametersField As String
	Private volumeField As Single
	Private genericParametersField() As ECTGeometryGenericParameter

	'Name des Geometrieteils
	Public Property Name() As String
		Get
			Return nameField
		End Get
		Set(ByVal value As String)
			nameField = value
		End Set
	End Property

	Public Property [Type]() As ENUMECTGeometryVolumeType
		Get
			Return typeField
		End Get
		Set(ByVal value As ENUMECTGeometryVolumeType)
			typeField = value
		End Set
	End Property

	'Vorzeichen
	Public Property Sign() As String
		Get
			Return signField
		End Get
		Set(ByVal value As String)
			signField = value
		End Set
	End Property

	''' <summary>
	''' Held as a single free-form string; the class itself neither parses nor validates it.
	''' </summary>
	Public Property Parameters() As String
		Get
			Return parametersField
		End Get
		Set(ByVal value As String)
			parametersField = value
		End Set
	End Property

	'Bruttovolumen des Korpers
	Public Property Volume() As Single
		Get
			Return volumeField
		End Get
		Set(ByVal value As Single)
			volumeField = value
		End Set
	End Property

	''' <summary>
	''' Written as a GenericParameters element with one unqualified Item child per entry; a Nothing
	''' array writes no element and reads back as Nothing.
	''' </summary>
	<XmlArray(Form:=XmlSchemaForm.Unqualified), XmlArrayItem("Item", Form:=XmlSchemaForm.Unqualified, IsNullable:=False)>  _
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
				' Used only when a volume is serialized on its own; the XML root then is
				' ECTGeometryUnitVolume rather than a unit.
				sSerializer = New XmlSerializer(GetType(ECTGeometryUnitVolume))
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
			' Serializing leaves the stream at its end; without this Seek, ReadToEnd would return
			' an empty string.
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
				   ByRef obj As ECTGeometryUnitVolume, _
				   ByRef exception As Exception) As Boolean
		exception = Nothing
		' Clearing obj first ensures a failed parse never hands back a partial or stale object.
		obj = Nothing

		Try
			obj = ECTGeometryUnitVolume.Deserialize(xml)
			Deserialize = True
		Catch ex As Exception
			exception = ex
			Deserialize = False
		End Try
	End Function

	Public Shared Function Deserialize(ByVal xml As String, _
				   ByRef obj As ECTGeometryUnitVolume) As Boolean
		Dim exception As Exception = Nothing

		' The name with arguments calls the three-argument overload; the exception it captures is
		' thrown away here.
		Deserialize = Deserialize(xml, obj, exception)
	End Function

	Public Shared Function Deserialize(ByVal xml As String) As ECTGeometryUnitVolume
		Dim reader As StringReader = Nothing

		Try
			' Deserialize this value type to a stream
			reader = New StringReader(xml)

			' Throws on malformed XML or a mismatched root element; a Nothing string already fails
			' when the StringReader is built.
			Deserialize = CType(ECTGeometryUnitVolume.Serializer.Deserialize(XmlReader.Create(reader)), ECTGeometryUnitVolume)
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
			' The XML is produced before the file is touched, so a serialization error leaves an
			' existing file intact.
			Dim xml As String = Me.Serialize()
			Dim file As New FileInfo(fileName)

			' CreateText replaces any existing file; WriteLine appends a line break after the XML.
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
						ByRef obj As ECTGeometryUnitVolume, _
						ByRef exception As Exception) As Boolean
		exception = Nothing
		obj = Nothing

		Try
			obj = ECTGeometryUnitVolume.LoadFromFile(fileName)
			LoadFromFile = True
		Catch ex As Exception
			exception = ex
			LoadFromFile = False
		End Try
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String, _
					ByRef obj As ECTGeometryUnitVolume) As Boolean
		Dim exception As Exception = Nothing

		LoadFromFile = ECTGeometryUnitVolume.LoadFromFile(fileName, obj, exception)
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String) As ECTGeometryUnitVolume
		Dim file As FileStream = Nothing
		Dim reader As StreamReader = Nothing

		Try
			' FileMode.Open needs an existing file; otherwise this throws, and the Boolean
			' overloads report False.
			file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
			reader = New StreamReader(file)

			Dim xml As String = reader.ReadToEnd()

			' Closing before parsing releases the file even if Deserialize throws; the Finally
			' block's Dispose calls then do nothing more.
			reader.Close()
			file.Close()

			LoadFromFile = ECTGeometryUnitVolume.Deserialize(xml)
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
	Overridable Function Clone() As ECTGeometryUnitVolume
		' The clone is shallow and shares the GenericParameters array and its items.
		' AddGenericParameter replaces that array, so adding to the clone later leaves the
		' original unchanged, but editing a shared parameter changes both.
		Clone = CType(Me.MemberwiseClone, ECTGeometryUnitVolume)
	End Function

	''' <summary>
	''' Appends one entry, keeping insertion order. Nothing becomes a one-element array; two entries
	''' (UBound 1) grow to indexes 0 to 2, with the new one at index 2.
	''' </summary>
	Public Sub AddGenericParameter(ByVal pECTGenericGeometryParameter As ECTGeometryGenericParameter)
		Dim aParameter() As ECTGeometryGenericParameter
		If GenericParameters Is Nothing Then
			ReDim aParameter(0)
			GenericParameters = aParameter
		Else
			aParameter = GenericParameters
			' ReDim Preserve builds a new array and copies the items, so each call costs a full
			' copy, and the assignment back through the property is what stores the result.
			ReDim Preserve aParameter(0 To UBound(GenericParameters) + 1)
			GenericParameters = aParameter
		End If
		GenericParameters(UBound(GenericParameters)) = pECTGenericGeometryParameter
	End Sub
#End Region

End Class

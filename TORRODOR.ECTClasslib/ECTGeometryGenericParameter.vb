' Holds one generic parameter as a pair of strings, an identifier and a value, and converts it to
' and from XML text and files through one shared XmlSerializer. Serialize produces the XML string,
' and SaveToFile writes that string to disk. LoadFromFile reads a file's text and passes it to
' Deserialize, which parses it back into an object. Each operation has a throwing form and Boolean
' forms that catch the exception and return it through a ByRef argument instead. Instances also
' sit as array items inside ECTGeometryUnit and ECTGeometryUnitVolume.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.IO

''' <summary>
''' The three constants below give ComClass the COM class, interface and events identifiers;
''' changing them changes the type's COM identity.
''' </summary>
<Serializable(), ComClass(ECTGeometryGenericParameter.ClassId, ECTGeometryGenericParameter.InterfaceId, ECTGeometryGenericParameter.EventsId)>  _
Public Class ECTGeometryGenericParameter

#Region  "GUID-Konstanten"
	Public Const ClassId As String = "3D178B03-C5A2-4F1F-B5A9-4C319AC62400"
	Public Const InterfaceId As String = "5329FC09-6976-4D54-A952-5AFE21940E7B"
	Public Const EventsId As String = "6C453972-1633-42D6-ACF1-D8E7795D2A5A"
#End Region

#Region  "Eigenschaften"
	Private uniqueIDField As String
	Private valueField As String

	Public Property UniqueID() As String
		Get
			Return uniqueIDField
		End Get
		Set(ByVal value As String)
			uniqueIDField = value
		End Set
	End Property

	Public Property Value() As String
		Get
			Return valueField
		End Get
		Set(ByVal value As String)
			valueField = value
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
			' Built on first use and then reused by every later serialize and deserialize call of
			' this class.
			If sSerializer Is Nothing Then
				sSerializer = New XmlSerializer(GetType(ECTGeometryGenericParameter))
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
			' Serializing leaves the position at the end of the stream; without rewinding,
			' ReadToEnd would return an empty string.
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
					   ByRef obj As ECTGeometryGenericParameter, _
					   ByRef exception As Exception) As Boolean
		' Both ByRef arguments are cleared first, so on failure obj is Nothing and exception holds
		' the cause, and on success exception is Nothing.
		exception = Nothing
		obj = Nothing

		Try
			obj = ECTGeometryGenericParameter.Deserialize(xml)
			Deserialize = True
		Catch ex As Exception
			exception = ex
			Deserialize = False
		End Try
	End Function

	Public Shared Function Deserialize(ByVal xml As String, _
					   ByRef obj As ECTGeometryGenericParameter) As Boolean
		Dim exception As Exception = Nothing

		' Inside the function, the name followed by arguments calls the three-argument overload
		' rather than setting the return variable; the exception it fills is dropped, so callers
		' only see False.
		Deserialize = Deserialize(xml, obj, exception)
	End Function

	Public Shared Function Deserialize(ByVal xml As String) As ECTGeometryGenericParameter
		Dim reader As StringReader = Nothing

		Try
			' Deserialize this value type to a stream
			reader = New StringReader(xml)

			' Throws on malformed XML or on a root element that does not match this type; a
			' Nothing string already fails in the StringReader constructor.
			Deserialize = CType(ECTGeometryGenericParameter.Serializer.Deserialize(XmlReader.Create(reader)), ECTGeometryGenericParameter)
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
			' The XML is built before the file is opened, so a serialization failure leaves an
			' existing file untouched.
			Dim xml As String = Me.Serialize()
			Dim file As New FileInfo(fileName)

			' CreateText creates the file or overwrites an existing one; WriteLine adds a line
			' break after the XML.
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
						ByRef obj As ECTGeometryGenericParameter, _
						ByRef exception As Exception) As Boolean
		exception = Nothing
		obj = Nothing

		Try
			obj = ECTGeometryGenericParameter.LoadFromFile(fileName)
			LoadFromFile = True
		Catch ex As Exception
			exception = ex
			LoadFromFile = False
		End Try
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String, _
					ByRef obj As ECTGeometryGenericParameter) As Boolean
		Dim exception As Exception = Nothing

		LoadFromFile = ECTGeometryGenericParameter.LoadFromFile(fileName, obj, exception)
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String) As ECTGeometryGenericParameter
		Dim file As FileStream = Nothing
		Dim reader As StreamReader = Nothing

		Try
			' FileMode.Open requires the file to exist; a missing file throws here, and the
			' Boolean overloads turn that into False.
			file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
			reader = New StreamReader(file)

			Dim xml As String = reader.ReadToEnd()

			' Both are closed before parsing, so the file is released even if Deserialize then
			' throws.
			reader.Close()
			file.Close()

			LoadFromFile = ECTGeometryGenericParameter.Deserialize(xml)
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
	Overridable Function Clone() As ECTGeometryGenericParameter
		' MemberwiseClone copies the two string references; strings are immutable, so changing a
		' property on the copy never affects the original.
		Clone = CType(Me.MemberwiseClone, ECTGeometryGenericParameter)
	End Function

	Sub New()
		MyBase.New()
	End Sub

	Sub New(ByVal pUniqueID As String, ByVal pValue As String)
		MyBase.New()
		UniqueID = pUniqueID
		Value = pValue
	End Sub
#End Region

End Class

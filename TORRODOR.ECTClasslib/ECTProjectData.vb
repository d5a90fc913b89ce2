' Holds a building's project record (name, postcode, town, creation date and the two Single values
' theta_e and theta_m_e) and converts it to and from XML with XmlSerializer. Serialize produces an
' XML string, and SaveToFile writes that string to disk. LoadFromFile reads a file's whole text
' and hands it to Deserialize, so strings and files share one format. Each overload taking a ByRef
' exception wraps the throwing version, returning False and handing back the caught exception
' instead of throwing. One XmlSerializer, built on first use, is shared by every instance.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO
Imports System.ComponentModel

''' <summary>
''' ComClass takes the three constants below as class, interface and events identifiers, so COM
''' clients bound to these values stop matching if any of them changes.
''' </summary>
<Serializable(), _
Microsoft.VisualBasic.ComClass(ECTProjectData.ClassId, ECTProjectData.InterfaceId, ECTProjectData.EventsId)> _
Public Class ECTProjectData

#Region "ClassData"
	Public Const ClassId As String = "F9FE51BA-CA31-485A-AF0F-9601883409D4"
	Public Const InterfaceId As String = "CD0C2FC1-895C-4BC5-BB44-F62F08A8EBED"
	Public Const EventsId As String = "D418132B-418D-406D-8640-F2D955BA6953"
#End Region 'ClassData

#Region "Variables"
	Private nameField As String 'building name
	Private postcodeField As String 'postal code
	Private townField As String 'town name
	Private dateCreatedField As Date
	Private theta_eField As Single
	Private theta_m_eField As Single
#End Region 'Variables

#Region "Properties"
	Public Property Name() As String
		Get
			Return Me.nameField
		End Get
		Set(ByVal value As String)
			Me.nameField = value
		End Set
	End Property

	Public Property Postcode() As String
		Get
			Return Me.postcodeField
		End Get
		Set(ByVal value As String)
			Me.postcodeField = value
		End Set
	End Property

	Public Property Town() As String
		Get
			Return Me.townField
		End Get
		Set(ByVal value As String)
			Me.townField = value
		End Set
	End Property

	Public Property DateCreated() As Date
		Get
			Return Me.dateCreatedField
		End Get
		Set(ByVal value As Date)
			Me.dateCreatedField = value
		End Set
	End Property

	''' <summary>
	''' XmlSerializer writes public read/write properties as elements named after them, so renaming
	''' a property changes the XML and stops older files from mapping onto it.
	''' </summary>
	Public Property theta_e() As Single
		Get
			Return Me.theta_eField
		End Get
		Set(ByVal value As Single)
			Me.theta_eField = value
		End Set
	End Property

	Public Property theta_m_e() As Single
		Get
			Return Me.theta_m_eField
		End Get
		Set(ByVal value As Single)
			Me.theta_m_eField = value
		End Set
	End Property

#End Region 'Properties

#Region "Serialization"

	''' <summary>
	''' Built on first access and then reused from sSerializer, so the serializer for this type is
	''' created only once rather than per call.
	''' </summary>
	Private Shared ReadOnly Property Serializer() As XmlSerializer
		Get
			If sSerializer Is Nothing Then
				sSerializer = New XmlSerializer(GetType(ECTProjectData))
			End If
			Return sSerializer
		End Get
	End Property
	Private Shared sSerializer As XmlSerializer

	''' <summary>
	''' The serializer writes into a MemoryStream, leaving the position at the end. Without the Seek
	''' back to 0, ReadToEnd would return an empty string.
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
			If reader IsNot Nothing Then reader.Dispose()
			If stream IsNot Nothing Then stream.Dispose()
		End Try

		Return xml
	End Function

	''' <summary>
	''' obj is cleared before the attempt, so after a failure it is Nothing rather than a leftover
	''' value, and exception holds the cause.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTProjectData, ByRef [exception] As Exception) As Boolean
		[exception] = Nothing
		obj = Nothing
		Try
			obj = ECTProjectData.Deserialize(xml)
			Return True
		Catch ex As Exception
			[exception] = ex
			Return False
		End Try
	End Function

	''' <summary>
	''' Keeps only success or failure; the caught exception is dropped.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTProjectData) As Boolean
		Dim exception As Exception = Nothing
		Return Deserialize(xml, obj, exception)
	End Function

	''' <summary>
	''' Malformed XML or a root element that does not match this type makes the serializer throw,
	''' and a Nothing argument makes StringReader throw.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String) As ECTProjectData
		Dim reader As StringReader = Nothing
		Try
			reader = New StringReader(xml)
			Dim obj As ECTProjectData = DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), ECTProjectData)
			Return obj
		Finally
			If reader IsNot Nothing Then reader.Dispose()
		End Try
	End Function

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
	''' CreateText creates the file or overwrites an existing one. WriteLine adds a line break after
	''' the XML, which parsing on load ignores as trailing whitespace.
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
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTProjectData, ByRef [exception] As Exception) As Boolean
		[exception] = Nothing
		obj = Nothing
		Try
			obj = ECTProjectData.LoadFromFile(fileName)
			Return True
		Catch ex As Exception
			[exception] = ex
			Return False
		End Try
	End Function

	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTProjectData) As Boolean
		Dim exception As Exception = Nothing
		Return LoadFromFile(fileName, obj, exception)
	End Function

	''' <summary>
	''' FileMode.Open needs an existing file; a missing one throws. The whole text is read before
	''' parsing.
	''' </summary>
	Public Shared Function LoadFromFile(ByVal fileName As String) As ECTProjectData
		Dim file As FileStream = Nothing
		Dim reader As StreamReader = Nothing
		Try
			file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
			reader = New StreamReader(file)
			Dim xml As String = reader.ReadToEnd()
			reader.Close()
			file.Close()
			Return ECTProjectData.Deserialize(xml)
		Finally
			If file IsNot Nothing Then file.Dispose()
			If reader IsNot Nothing Then reader.Dispose()
		End Try
	End Function
#End Region 'LoadFromFile

#Region "Methods"
	''' <summary>
	''' Strings are shared between the copies but cannot be modified, so setting a property on one
	''' copy leaves the other unchanged.
	''' </summary>
	Public Overridable Function Clone() As ECTProjectData
		'Tiefe Kopie wird nicht benötigt, da alle Elemente auf der 1. Ebe
		'value türpen sind.
		Return DirectCast(Me.MemberwiseClone(), ECTProjectData)
	End Function
#End Region 'Methods

End Class

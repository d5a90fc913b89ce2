' Defines two XML-serializable, COM-visible data classes for geometry. ECTGeometryArea describes
' one area: its IDs, a construction referenced by ID, the BruttoArea shapes, window/door entries,
' generic parameters, several Single measurements and a picture stored as bytes. ECTGeometryShape
' is one named, typed shape with parameter text and an area value. Each class has its own cached
' XmlSerializer and the same chain of Serialize, Deserialize, SaveToFile and LoadFromFile methods
' as ECTClasslib, where the Boolean overloads catch exceptions and the plain ones let them
' propagate. The Construction link of an area is never serialized; ECTClasslib.SetReferences fills
' it from ECTConstructionUniqueID.
Option Strict Off
Option Explicit On

#Region " ECTGeometryArea "

''' <summary>
''' ComClass publishes this class to COM with the three GUID constants below as its class, interface
''' and events identifiers.
''' </summary>
<Serializable()> _
<ComClass(ECTGeometryArea.ClassId, ECTGeometryArea.InterfaceId, ECTGeometryArea.EventsId)> _
Public Class ECTGeometryArea

#Region "Class Methods"
	Public Const ClassId As String = "C477576D-FBE7-4B1A-9CBD-5B2502F26F25"
	Public Const InterfaceId As String = "10E042AA-F4D4-44FC-9E6C-94E8F2C94BBA"
	Public Const EventsId As String = "1EAE0323-55D9-4A58-ACA7-8F9D456CF615"
#End Region


	Public Property Name() As String
		Get
			Name = nameField
		End Get
		Set(ByVal value As String)
			nameField = value
		End Set
	End Property

	Public Property UniqueID() As String
		Get
			UniqueID = uniqueIDField
		End Get
		Set(ByVal value As String)
			uniqueIDField = value
		End Set
	End Property

	''' <summary>
	''' Stored ID of the construction this area uses. ECTClasslib.SetReferences looks it up and
	''' assigns the matching object to Construction.
	''' </summary>
	Public Property ECTConstructionUniqueID() As String
		Get
			ECTConstructionUniqueID = eCTConstructionUniqueIDField
		End Get
		Set(ByVal value As String)
			eCTConstructionUniqueIDField = value
		End Set
	End Property

	''' <summary>
	''' IDs of two geometry units, kept as plain strings; no method in this class resolves them to
	''' objects.
	''' </summary>
	Public Property ECTGeometryUnit1UniqueID() As String
		Get
			ECTGeometryUnit1UniqueID = eCTGeometryUnit1UniqueIDField
		End Get
		Set(ByVal value As String)
			eCTGeometryUnit1UniqueIDField = value
		End Set
	End Property

	Public Property ECTGeometryUnit2UniqueID() As String
		Get
			ECTGeometryUnit2UniqueID = eCTGeometryUnit2UniqueIDField
		End Get
		Set(ByVal value As String)
			eCTGeometryUnit2UniqueIDField = value
		End Set
	End Property

	''' <summary>
	''' Written as a wrapper element with one unqualified Item child per shape. AddBruttoArea grows
	''' this array.
	''' </summary>
	<System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
	<System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
	Public Property BruttoArea() As ECTGeometryShape()
		Get
			BruttoArea = bruttoAreaField
		End Get
		Set(ByVal value As ECTGeometryShape())
			bruttoAreaField = value
		End Set
	End Property

	<System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
	<System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
	Public Property WindowsDoors() As ECTGeometryAreaWindowDoor()
		Get
			WindowsDoors = windowsDoorsField
		End Get
		Set(ByVal value As ECTGeometryAreaWindowDoor())
			windowsDoorsField = value
		End Set
	End Property

	''' <summary>
	''' Single values are written as elements, and one missing from the XML stays at its default of
	''' 0 after Deserialize.
	''' </summary>
	Public Property PerimeterToGround() As Single
		Get
			PerimeterToGround = perimeterToGroundField
		End Get
		Set(ByVal value As Single)
			perimeterToGroundField = value
		End Set
	End Property

	Public Property Orientation() As Single
		Get
			Orientation = orientationField
		End Get
		Set(ByVal value As Single)
			orientationField = value
		End Set
	End Property

	Public Property Pitch() As Single
		Get
			Pitch = pitchField
		End Get
		Set(ByVal value As Single)
			pitchField = value
		End Set
	End Property

	Public Property BoundingDim1() As Single
		Get
			BoundingDim1 = boundingDim1Field
		End Get
		Set(ByVal value As Single)
			boundingDim1Field = value
		End Set
	End Property

	Public Property BoundingDim2() As Single
		Get
			BoundingDim2 = boundingDim2Field
		End Get
		Set(ByVal value As Single)
			boundingDim2Field = value
		End Set
	End Property

	<System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
	<System.Xml.Serialization.XmlArrayItemAttribute("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
	Public Property GenericParameters() As ECTGeometryGenericParameter()
		Get
			GenericParameters = genericParametersField
		End Get
		Set(ByVal value As ECTGeometryGenericParameter())
			genericParametersField = value
		End Set
	End Property

	''' <summary>
	''' XmlSerializer writes a byte array as base64 text, so the picture takes about four characters
	''' of XML for every three bytes.
	''' </summary>
	Public Property ShapePicture() As Byte()
		Get
			ShapePicture = shapePictureField
		End Get
		Set(ByVal value As Byte())
			shapePictureField = value
		End Set
	End Property

	''' <summary>
	''' A serializer cached for this type only, separate from the one in ECTClasslib, and built the
	''' first time it is asked for.
	''' </summary>
	Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
		Get
			If (sSerializer Is Nothing) Then
				sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ECTGeometryArea))
			End If
			Return sSerializer
		End Get
	End Property

	''' <summary>
	''' Serializes this area alone as the root of its own document. The Return inside Try still runs
	''' Finally, so the reader and stream are disposed only after the text has been read.
	''' </summary>
	Public Overridable Function Serialize() As String
		Dim ms As System.IO.MemoryStream = Nothing
		Dim sr As System.IO.StreamReader = Nothing
		Try
			ms = New System.IO.MemoryStream
			ECTGeometryArea.Serializer.Serialize(ms, Me)
			ms.Seek(0, System.IO.SeekOrigin.Begin)
			sr = New System.IO.StreamReader(ms)
			Return sr.ReadToEnd
		Finally
			If (Not sr Is Nothing) Then
				sr.Dispose()
			End If
			If (Not ms Is Nothing) Then
				ms.Dispose()
			End If
		End Try
	End Function
	''' <summary>
	''' Resets both outputs to Nothing and reports failure as False plus the caught exception rather
	''' than throwing.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryArea, ByRef exception As Exception) As Boolean
		exception = Nothing
		obj = Nothing
		Try
			obj = ECTGeometryArea.Deserialize(xml)
			Return True
		Catch ex As Exception
			exception = ex
			Return False
		End Try
	End Function
		''' <summary>
		''' Drops the exception and returns only whether parsing succeeded.
		''' </summary>
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryArea) As Boolean
				Dim exception As Exception = Nothing
				Return ECTGeometryArea.Deserialize(xml, obj, exception)
		End Function
	''' <summary>
	''' Throws on malformed XML or a root element that does not match. The resulting area has no
	''' Construction until a caller or SetReferences sets it.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String) As ECTGeometryArea
		Dim sr As System.IO.StringReader = Nothing
		Try
			sr = New System.IO.StringReader(xml)
			Return CType(ECTGeometryArea.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ECTGeometryArea)
		Finally
			If (Not sr Is Nothing) Then
				sr.Dispose()
			End If
		End Try
	End Function
	''' <summary>
	''' Catches any failure of the throwing SaveToFile and reports it through the Boolean result and
	''' exception.
	''' </summary>
	Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
		exception = Nothing
		Try
			Me.SaveToFile(fileName)
			Return True
		Catch ex As Exception
			exception = ex
			Return False
		End Try
	End Function
		''' <summary>
		''' Serializes before creating the file, so a serialization error leaves an existing file
		''' unchanged. Otherwise CreateText overwrites the file with the XML plus a line break.
		''' </summary>
		Public Overridable Sub SaveToFile(ByVal fileName As String)
				Dim sw As System.IO.StreamWriter = Nothing
				Try
						Dim xml As String = Me.Serialize
						Dim info As System.IO.FileInfo = New System.IO.FileInfo(fileName)
						sw = info.CreateText
						sw.WriteLine(xml)
						sw.Close()
				Finally
						If (Not sw Is Nothing) Then
								sw.Dispose()
						End If
				End Try
		End Sub
	''' <summary>
	''' Try-style form of LoadFromFile: obj is Nothing and exception is set whenever False is
	''' returned.
	''' </summary>
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryArea, ByRef exception As Exception) As Boolean
		exception = Nothing
		obj = Nothing
		Try
			obj = ECTGeometryArea.LoadFromFile(fileName)
			Return True
		Catch ex As Exception
			exception = ex
			Return False
		End Try
	End Function
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryArea) As Boolean
				Dim exception As Exception = Nothing
				Return ECTGeometryArea.LoadFromFile(fileName, obj, exception)
		End Function
	''' <summary>
	''' Reads the whole file and closes both streams before parsing, so the file is not held open
	''' while the XML is processed. The Finally disposes them again, which is harmless after Close.
	''' </summary>
	Public Shared Function LoadFromFile(ByVal fileName As String) As ECTGeometryArea
		Dim fileStream As System.IO.FileStream = Nothing
		Dim streamReader As System.IO.StreamReader = Nothing
		Try
			fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
			streamReader = New System.IO.StreamReader(fileStream)
			Dim xml As String = streamReader.ReadToEnd
			streamReader.Close()
			fileStream.Close()
			Return ECTGeometryArea.Deserialize(xml)
		Finally
			If (Not fileStream Is Nothing) Then
				fileStream.Dispose()
			End If
			If (Not streamReader Is Nothing) Then
				streamReader.Dispose()
			End If
		End Try
	End Function
	''' <summary>
	''' Shallow copy: the clone shares BruttoArea, WindowsDoors, GenericParameters, ShapePicture and
	''' Construction with the original until one side's Add method assigns it a new array.
	''' </summary>
	Public Overridable Function Clone() As ECTGeometryArea
		Return CType(Me.MemberwiseClone, ECTGeometryArea)
	End Function

	''' <summary>
	''' XmlIgnore keeps this object link out of the XML, so only ECTConstructionUniqueID is saved.
	''' After loading, the link is Nothing until something assigns it.
	''' </summary>
	<System.Xml.Serialization.XmlIgnoreAttribute()> _
	Public Property Construction() As ECTConstruction
		Get
			Return mVarConstruction
		End Get
		Set(ByVal value As ECTConstruction)
			mVarConstruction = value
		End Set
	End Property

	''' <summary>
	''' Appends one shape. A Nothing list becomes a one-element array; otherwise the array is copied
	''' into one a slot longer and reassigned before its last slot is filled. Example: with 2
	''' shapes, UBound goes from 1 to 2 and the new shape lands at index 2. Duplicates are not
	''' checked.
	''' </summary>
	Public Sub AddBruttoArea(ByVal pECTGeometryShape As ECTGeometryShape)
		Dim myArray() As ECTGeometryShape
		If BruttoArea Is Nothing Then
			ReDim myArray(0)
			BruttoArea = myArray
		Else
			myArray = BruttoArea
			ReDim Preserve myArray(UBound(BruttoArea) + 1)
			BruttoArea = myArray
		End If
		BruttoArea(UBound(BruttoArea)) = pECTGeometryShape
	End Sub
	''' <summary>
	''' Uses the same append pattern for window/door entries. SetReferences links only the entries
	''' present when it runs, so an entry added later has no WindowDoor link until it runs again.
	''' </summary>
	Public Sub AddWindowDoor(ByVal pECTGeometryAreaWindowDoor As ECTGeometryAreaWindowDoor)
		Dim myArray() As ECTGeometryAreaWindowDoor
		If WindowsDoors Is Nothing Then
			ReDim myArray(0)
			WindowsDoors = myArray
		Else
			myArray = WindowsDoors
			ReDim Preserve myArray(UBound(WindowsDoors) + 1)
			WindowsDoors = myArray
		End If
		WindowsDoors(UBound(WindowsDoors)) = pECTGeometryAreaWindowDoor
	End Sub
	''' <summary>
	''' Uses the same append pattern for generic parameters, with no duplicate check.
	''' </summary>
	Public Sub AddGenericParameter(ByVal pECTGenericGeometryParameter As ECTGeometryGenericParameter)
		Dim myArray() As ECTGeometryGenericParameter
		If GenericParameters Is Nothing Then
			ReDim myArray(0)
			GenericParameters = myArray
		Else
			myArray = GenericParameters
			ReDim Preserve myArray(UBound(GenericParameters) + 1)
			GenericParameters = myArray
		End If
		GenericParameters(UBound(GenericParameters)) = pECTGenericGeometryParameter
	End Sub
	Private nameField As String

	Private uniqueIDField As String

	Private eCTConstructionUniqueIDField As String

	Private eCTGeometryUnit1UniqueIDField As String

	Private eCTGeometryUnit2UniqueIDField As String

	Private bruttoAreaField() As ECTGeometryShape

	Private windowsDoorsField() As ECTGeometryAreaWindowDoor

	Private perimeterToGroundField As Single

	Private orientationField As Single

	Private pitchField As Single

	Private boundingDim1Field As Single

	Private boundingDim2Field As Single

	Private genericParametersField() As ECTGeometryGenericParameter

	Private shapePictureField() As Byte

	''' <summary>
	''' Shared by all ECTGeometryArea instances and created lazily through Serializer.
	''' </summary>
	Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
	''' <summary>
	''' Backing field for the Construction link, which is not serialized.
	''' </summary>
	Private mVarConstruction As ECTConstruction

End Class

#End Region

#Region " ECTGeometryShape "
''' <summary>
''' One shape in an area's BruttoArea list, published to COM under the three GUID constants below.
''' </summary>
<Serializable()> _
<ComClass(ECTGeometryShape.ClassId, ECTGeometryShape.InterfaceId, ECTGeometryShape.EventsId)> _
Public Class ECTGeometryShape

#Region "Class Methods"
	Public Const ClassId As String = "C1247D5C-A3BB-47E8-BB22-BE9C7F6EA44F"
	Public Const InterfaceId As String = "85B09EF0-1193-4B4F-A8D8-91DF99F56D46"
	Public Const EventsId As String = "0D706925-A3D2-431B-901C-CFF8A3E0B785"
#End Region

	Public Property Name() As String
		Get
			Name = nameField
		End Get
		Set(ByVal value As String)
			nameField = value
		End Set
	End Property

	''' <summary>
	''' XmlSerializer writes the enum as its member name, and Deserialize throws when the XML holds
	''' a value that matches no member.
	''' </summary>
	Public Property Type() As ENUMECTGeometryShapeType
		Get
			Type = typeField
		End Get
		Set(ByVal value As ENUMECTGeometryShapeType)
			typeField = value
		End Set
	End Property

	''' <summary>
	''' Sign and Parameters are free text, and no method in this class parses them.
	''' </summary>
	Public Property Sign() As String
		Get
			Sign = signField
		End Get
		Set(ByVal value As String)
			signField = value
		End Set
	End Property

	Public Property Parameters() As String
		Get
			Parameters = parametersField
		End Get
		Set(ByVal value As String)
			parametersField = value
		End Set
	End Property

	Public Property Area() As Single
		Get
			Area = areaField
		End Get
		Set(ByVal value As Single)
			areaField = value
		End Set
	End Property

	''' <summary>
	''' A serializer cached for ECTGeometryShape alone, separate from the area and library
	''' serializers.
	''' </summary>
	Private Shared ReadOnly Property Serializer() As System.Xml.Serialization.XmlSerializer
		Get
			If (sSerializer Is Nothing) Then
				sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ECTGeometryShape))
			End If
			Return sSerializer
		End Get
	End Property

	''' <summary>
	''' Uses the same memory-stream round trip as ECTGeometryArea.Serialize, with this shape as the
	''' root element.
	''' </summary>
	Public Overridable Function Serialize() As String
		Dim ms As System.IO.MemoryStream = Nothing
		Dim sr As System.IO.StreamReader = Nothing
		Try
			ms = New System.IO.MemoryStream
			ECTGeometryShape.Serializer.Serialize(ms, Me)
			ms.Seek(0, System.IO.SeekOrigin.Begin)
			sr = New System.IO.StreamReader(ms)
			Return sr.ReadToEnd
		Finally
			If (Not sr Is Nothing) Then
				sr.Dispose()
			End If
			If (Not ms Is Nothing) Then
				ms.Dispose()
			End If
		End Try
	End Function
	''' <summary>
	''' Both outputs start as Nothing, and any parsing failure comes back as False with the caught
	''' exception.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryShape, ByRef exception As Exception) As Boolean
		exception = Nothing
		obj = Nothing
		Try
			obj = ECTGeometryShape.Deserialize(xml)
			Return True
		Catch ex As Exception
			exception = ex
			Return False
		End Try
	End Function
		Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometryShape) As Boolean
				Dim exception As Exception = Nothing
				Return ECTGeometryShape.Deserialize(xml, obj, exception)
		End Function
	''' <summary>
	''' Parses one shape document and throws if the XML is malformed or its root is not this type.
	''' </summary>
	Public Shared Function Deserialize(ByVal xml As String) As ECTGeometryShape
		Dim sr As System.IO.StringReader = Nothing
		Try
			sr = New System.IO.StringReader(xml)
			Return CType(ECTGeometryShape.Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ECTGeometryShape)
		Finally
			If (Not sr Is Nothing) Then
				sr.Dispose()
			End If
		End Try
	End Function
	Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
		exception = Nothing
		Try
			Me.SaveToFile(fileName)
			Return True
		Catch ex As Exception
			exception = ex
			Return False
		End Try
	End Function
		''' <summary>
		''' Serializes before opening the file, then overwrites it with the XML followed by a line
		''' break.
		''' </summary>
		Public Overridable Sub SaveToFile(ByVal fileName As String)
				Dim sw As System.IO.StreamWriter = Nothing
				Try
						Dim xml As String = Me.Serialize
						Dim info As System.IO.FileInfo = New System.IO.FileInfo(fileName)
						sw = info.CreateText
						sw.WriteLine(xml)
						sw.Close()
				Finally
						If (Not sw Is Nothing) Then
								sw.Dispose()
						End If
				End Try
		End Sub
	Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryShape, ByRef exception As Exception) As Boolean
		exception = Nothing
		obj = Nothing
		Try
			obj = ECTGeometryShape.LoadFromFile(fileName)
			Return True
		Catch ex As Exception
			exception = ex
			Return False
		End Try
	End Function
		Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometryShape) As Boolean
				Dim exception As Exception = Nothing
				Return ECTGeometryShape.LoadFromFile(fileName, obj, exception)
		End Function
	''' <summary>
	''' Reads the file completely and closes it before parsing. A missing file makes the FileStream
	''' constructor throw.
	''' </summary>
	Public Shared Function LoadFromFile(ByVal fileName As String) As ECTGeometryShape
		Dim fileStream As System.IO.FileStream = Nothing
		Dim streamReader As System.IO.StreamReader = Nothing
		Try
			fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
			streamReader = New System.IO.StreamReader(fileStream)
			Dim xml As String = streamReader.ReadToEnd
			streamReader.Close()
			fileStream.Close()
			Return ECTGeometryShape.Deserialize(xml)
		Finally
			If (Not fileStream Is Nothing) Then
				fileStream.Dispose()
			End If
			If (Not streamReader Is Nothing) Then
				streamReader.Dispose()
			End If
		End Try
	End Function
	''' <summary>
	''' Shallow copy. The fields are strings, an enum and a Single, and strings are immutable, so
	''' editing the copy never changes the original.
	''' </summary>
	Public Overridable Function Clone() As ECTGeometryShape
		Return CType(Me.MemberwiseClone, ECTGeometryShape)
	End Function
	Private nameField As String

	Private typeField As ENUMECTGeometryShapeType

	Private signField As String

	Private parametersField As String

	Private areaField As Single

	''' <summary>
	''' Shared by all shapes and filled on the first call to Serializer.
	''' </summary>
	Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
End Class
#End Region

' Defines a small tree of XML-mapped data classes: a root class with an array of layer objects and
' Physics and Acustic values, each layer with its own array of cut-to-fall area objects, and a
' physics class of four Single values. Every class shown repeats the same persistence pattern: a
' lazily built shared XmlSerializer for its own type, Serialize to a string through a
' MemoryStream, and Deserialize from a string. File save and load go through those two string
' methods. The throwing overloads do the work, while the Boolean overloads wrap them, reset their
' ByRef outputs to Nothing and report failure through the returned flag and an optional exception.
' Each class is also exposed to COM under its fixed GUID constants, and Clone gives a shallow
' copy.
Option Strict On

Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

''' <summary>
''' COM exposure uses the three GUID constants declared in the class, and existing COM clients bind
''' to them, so they must stay unchanged when members are edited. Serializable only affects runtime
''' formatters; the XML methods here rely on XmlSerializer mapping the public read/write properties.
''' </summary>
<Serializable(),
 ComClass(ECTConstructionResAddons.ClassId, ECTConstructionResAddons.InterfaceId, ECTConstructionResAddons.EventsId)>
Public Class ECTConstructionResAddons

    Private layersField As ECTConstructionResAddonsLayer()
    Private physicsField As ECTConstructionResAddonsPhysics
    Private acusticField As ECTConstructionResAddonsAcustic

    Public Const ClassId As String = "58FCA77E-8449-4FB9-8EBC-6A0AEBD9FF91"
    Public Const InterfaceId As String = "3479F2E9-C332-4F31-BF6D-1D8C8C2A94D0"
    Public Const EventsId As String = "C0D29D0F-9774-4485-85BA-BF4888C7E1F8"

    ''' <summary>
    ''' The array is wrapped in a Layers element whose children are named Item rather than after the
    ''' element type, so two layers give
    ''' &lt;Layers&gt;&lt;Item&gt;…&lt;/Item&gt;&lt;Item&gt;…&lt;/Item&gt;&lt;/Layers&gt;. With
    ''' IsNullable False, Nothing entries are skipped rather than written as nil items, so a reload
    ''' can return a shorter array. A Nothing array leaves Layers out of the XML and loads back as
    ''' Nothing.
    ''' </summary>
    <XmlArray(Form:=XmlSchemaForm.Unqualified), XmlArrayItem("Item", Form:=XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property Layers() As ECTConstructionResAddonsLayer()
        Get
            Return Me.layersField
        End Get
        Set(ByVal value As ECTConstructionResAddonsLayer())
            Me.layersField = value
        End Set
    End Property
    ''' <summary>
    ''' Physics and Acustic carry no attributes, so each serializes as a child element named after
    ''' its property, and a Nothing value omits that element.
    ''' </summary>
    Public Property Physics() As ECTConstructionResAddonsPhysics
        Get
            Return Me.physicsField
        End Get
        Set(ByVal value As ECTConstructionResAddonsPhysics)
            Me.physicsField = value
        End Set
    End Property
    Public Property Acustic() As ECTConstructionResAddonsAcustic
        Get
            Return Me.acusticField
        End Get
        Set(ByVal value As ECTConstructionResAddonsAcustic)
            Me.acusticField = value
        End Set
    End Property

#Region "XML Serialization"

    ''' <summary>
    ''' Shared fields belong to the declaring class, so each class in the file has its own cache.
    ''' The costly XmlSerializer setup for this type happens once, on the first use of Serializer,
    ''' and every later call reuses that instance.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionResAddons))
            End If
            Return sSerializer
        End Get
    End Property
    ''' <summary>
    ''' Produces the XML text of this object and everything reachable through its properties.
    ''' Writing leaves the memory stream positioned at its end, so the Seek back to 0 is what lets
    ''' ReadToEnd return the written bytes instead of an empty string.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            stream = New MemoryStream()
            Serializer.Serialize(stream, Me) 'fill the stream with object
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream)
            Serialize = reader.ReadToEnd()
        Finally
            ' Disposing the StreamReader also closes the MemoryStream under it, so the second
            ' Dispose is a harmless repeat; the stream is still disposed when the reader was never
            ' created.
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
            If stream IsNot Nothing Then DirectCast(stream, IDisposable).Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Non-throwing form. obj and exception are cleared first, so on failure the caller gets False,
    ''' obj as Nothing rather than a stale value, and the caught exception.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddons, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As Exception
            exception = ex
            Deserialize = False
        End Try
    End Function
    ''' <summary>
    ''' Passing Nothing to the ByRef exception parameter hands it a temporary, so the failure detail
    ''' is dropped and only the Boolean reaches the caller.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddons) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function
    ''' <summary>
    ''' Throwing form, used by every other load path. An XmlReader reads from a StringReader over
    ''' the text. A Nothing xml makes StringReader throw ArgumentNullException, and malformed XML or
    ''' a root element other than ECTConstructionResAddons makes the serializer throw
    ''' InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionResAddons
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            Deserialize = DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), ECTConstructionResAddons)
        Finally
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Uses the same wrapper pattern as Deserialize: an exception from the throwing SaveToFile,
    ''' such as an invalid path or denied access, becomes a False result, with the exception
    ''' returned through the ByRef parameter.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName)
            SaveToFile = True
        Catch ex As Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    ''' <summary>
    ''' Serializes before touching the file, so a serialization failure leaves an existing file as
    ''' it was. CreateText creates or truncates the file, and WriteLine adds a line break after the
    ''' XML. Close flushes the text, while the Dispose in Finally still releases the writer if an
    ''' earlier step throws.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim serialized As String = Me.Serialize()
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim fileInfo As New IO.FileInfo(fileName)
            streamWriter = fileInfo.CreateText()
            streamWriter.WriteLine(serialized)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then DirectCast(streamWriter, IDisposable).Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' obj is set only when both the read and the parse succeed; otherwise it stays Nothing and the
    ''' exception explains why, for example FileNotFoundException for a missing file.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddons, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch ex As Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddons) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function
    ''' <summary>
    ''' Reads the whole file into a string, using FileMode.Open, which requires the file to exist,
    ''' and read-only access, then hands the text to Deserialize. The StreamReader honours a byte
    ''' order mark, so files written by SaveToFile read back in the encoding they were written with.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionResAddons
        Dim file As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(file)
            Dim serialized As String = reader.ReadToEnd
            reader.Close()
            file.Close()
            LoadFromFile = ECTConstructionResAddons.Deserialize(serialized)
        Finally
            If file IsNot Nothing Then DirectCast(file, IDisposable).Dispose()
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' MemberwiseClone is shallow. The copy shares the Layers array and the Physics and Acustic
    ''' objects with the original, so editing an element through one is seen through the other; only
    ''' assigning a new value to a property of the copy is independent.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstructionResAddons
        Clone = DirectCast(Me.MemberwiseClone(), ECTConstructionResAddons)
    End Function

End Class
''' <summary>
''' One entry of the root's Layers array, holding three Single values and its own CutToFallAreas
''' array. It carries the same COM and persistence members as the root, so a layer can also be saved
''' or loaded on its own under its own root element.
''' </summary>
<Serializable(),
 ComClass(ECTConstructionResAddonsLayer.ClassId, ECTConstructionResAddonsLayer.InterfaceId, ECTConstructionResAddonsLayer.EventsId)>
Public Class ECTConstructionResAddonsLayer

    ''' <summary>
    ''' Single fields default to 0, so an element missing from the XML loads as 0 rather than
    ''' failing, and after loading a stored 0 cannot be told apart from an absent value.
    ''' </summary>
    Private cutToFallWedgesRelevantThicknessField As Single
    Private cutToFallAreasField As ECTConstructionResAddonsLayersCutToFallArea()
    Private lamda_weightedField As Single
    Private rField As Single

    Public Const ClassId As String = "498902B8-28AB-4E1D-A8C6-DFD5AE50FB84"
    Public Const InterfaceId As String = "006C4581-89F7-4BD1-94A6-6AA801A9C87D"
    Public Const EventsId As String = "7BDC30D1-1C48-43B7-8E78-8DDF661AD801"

    Public Property CutToFallWedgesRelevantThickness() As Single
        Get
            Return Me.cutToFallWedgesRelevantThicknessField
        End Get
        Set(ByVal value As Single)
            Me.cutToFallWedgesRelevantThicknessField = value
        End Set
    End Property
    ''' <summary>
    ''' Serialized like Layers on the root: each area becomes an Item child of CutToFallAreas,
    ''' Nothing entries are skipped, and a Nothing array omits the element.
    ''' </summary>
    <XmlArray(Form:=XmlSchemaForm.Unqualified), XmlArrayItem("Item", Form:=XmlSchemaForm.Unqualified, IsNullable:=False)>
    Public Property CutToFallAreas() As ECTConstructionResAddonsLayersCutToFallArea()
        Get
            Return Me.cutToFallAreasField
        End Get
        Set(ByVal value As ECTConstructionResAddonsLayersCutToFallArea())
            Me.cutToFallAreasField = value
        End Set
    End Property
    ''' <summary>
    ''' The element name is taken from the property name exactly as written, so renaming this
    ''' property, including its letter case, changes the XML and stops existing files from loading
    ''' this value.
    ''' </summary>
    Public Property lamda_weighted() As Single
        Get
            Return Me.lamda_weightedField
        End Get
        Set(ByVal value As Single)
            Me.lamda_weightedField = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in rField and written as an R element.
    ''' </summary>
    Public Property R() As Single
        Get
            Return Me.rField
        End Get
        Set(ByVal value As Single)
            Me.rField = value
        End Set
    End Property

#Region "XML Serialization"

    ''' <summary>
    ''' Built for the layer type, so standalone documents use ECTConstructionResAddonsLayer as their
    ''' root element and not the Item name the layer has inside a root document.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionResAddonsLayer))
            End If
            Return sSerializer
        End Get
    End Property
    ''' <summary>
    ''' A layer serialized alone is a complete document with an XML declaration, not the Item
    ''' fragment that appears inside a root document, so the two forms cannot be swapped without
    ''' rewrapping.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            stream = New MemoryStream()
            Serializer.Serialize(stream, Me) 'fill the stream with object
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream)
            Serialize = reader.ReadToEnd()
        Finally
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
            If stream IsNot Nothing Then DirectCast(stream, IDisposable).Dispose()
        End Try
    End Function
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddonsLayer, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As Exception
            exception = ex
            Deserialize = False
        End Try
    End Function
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddonsLayer) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function
    ''' <summary>
    ''' Expects a document whose root element is ECTConstructionResAddonsLayer. An Item fragment cut
    ''' from a root document fails with InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionResAddonsLayer
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            Deserialize = DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), ECTConstructionResAddonsLayer)
        Finally
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
        End Try
    End Function
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName)
            SaveToFile = True
        Catch ex As Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    ''' <summary>
    ''' Serialize is Overridable and is called through Me, so a subclass override of Serialize also
    ''' changes what this method writes.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim serialized As String = Me.Serialize()
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim fileInfo As New IO.FileInfo(fileName)
            streamWriter = fileInfo.CreateText()
            streamWriter.WriteLine(serialized)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then DirectCast(streamWriter, IDisposable).Dispose()
        End Try
    End Sub
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddonsLayer, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch ex As Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddonsLayer) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionResAddonsLayer
        Dim file As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(file)
            Dim serialized As String = reader.ReadToEnd
            reader.Close()
            file.Close()
            LoadFromFile = ECTConstructionResAddonsLayer.Deserialize(serialized)
        Finally
            If file IsNot Nothing Then DirectCast(file, IDisposable).Dispose()
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Shallow copy: the clone shares its CutToFallAreas array with the original, so editing an
    ''' area through the copy also edits the original, while the Single fields are copied by value.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstructionResAddonsLayer
        Clone = DirectCast(Me.MemberwiseClone(), ECTConstructionResAddonsLayer)
    End Function

End Class
''' <summary>
''' The leaf of the tree, held in a layer's CutToFallAreas array: an Int16 identifier and two Single
''' values.
''' </summary>
<Serializable(),
 ComClass(ECTConstructionResAddonsLayersCutToFallArea.ClassId, ECTConstructionResAddonsLayersCutToFallArea.InterfaceId, ECTConstructionResAddonsLayersCutToFallArea.EventsId)>
Public Class ECTConstructionResAddonsLayersCutToFallArea

    ''' <summary>
    ''' Int16 limits the ID to the range -32768 through 32767. An XML value outside that range, or
    ''' one that is not an integer, makes deserialization fail rather than being truncated.
    ''' </summary>
    Private cutToFallIDField As Int16
    Private r1Field As Single
    Private uField As Single

    Public Const ClassId As String = "7C8386C4-38D3-405B-A770-A7A05F0255DB"
    Public Const InterfaceId As String = "E10C22F3-3840-4930-95F6-D73C41EB3EDB"
    Public Const EventsId As String = "CC9E8B24-13BB-494A-B359-867E0C08BACE"

    Public Property CutToFallID() As Int16
        Get
            Return Me.cutToFallIDField
        End Get
        Set(ByVal value As Int16)
            Me.cutToFallIDField = value
        End Set
    End Property
    Public Property R1() As Single
        Get
            Return Me.r1Field
        End Get
        Set(ByVal value As Single)
            Me.r1Field = value
        End Set
    End Property
    Public Property U() As Single
        Get
            Return Me.uField
        End Get
        Set(ByVal value As Single)
            Me.uField = value
        End Set
    End Property

#Region "XML Serialization"

    ''' <summary>
    ''' This class's own cached serializer, created on the first Serialize or Deserialize call made
    ''' through this class.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionResAddonsLayersCutToFallArea))
            End If
            Return sSerializer
        End Get
    End Property
    ''' <summary>
    ''' Returns from inside Try, where the first two classes assign to the function name instead. In
    ''' both forms the Finally runs after ReadToEnd, so the text is read before the reader and
    ''' stream are disposed.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            stream = New MemoryStream()
            Serializer.Serialize(stream, Me) 'fill the stream with object
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream)
            Return reader.ReadToEnd()
        Finally
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
            If stream IsNot Nothing Then DirectCast(stream, IDisposable).Dispose()
        End Try
    End Function
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddonsLayersCutToFallArea, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As Exception
            exception = ex
            Deserialize = False
        End Try
    End Function
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddonsLayersCutToFallArea) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function
    ''' <summary>
    ''' The cast result is computed before the Finally disposes the StringReader, so returning from
    ''' inside Try is equivalent to assigning the function name.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionResAddonsLayersCutToFallArea
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), ECTConstructionResAddonsLayersCutToFallArea)
        Finally
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
        End Try
    End Function
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName)
            SaveToFile = True
        Catch ex As Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    ''' <summary>
    ''' The trailing line break from WriteLine is whitespace after the root element, which the XML
    ''' reader accepts, so LoadFromFile reads the saved file back without change.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim serialized As String = Me.Serialize()
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim fileInfo As New IO.FileInfo(fileName)
            streamWriter = fileInfo.CreateText()
            streamWriter.WriteLine(serialized)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then DirectCast(streamWriter, IDisposable).Dispose()
        End Try
    End Sub
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddonsLayersCutToFallArea, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch ex As Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddonsLayersCutToFallArea) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function
    ''' <summary>
    ''' Declares the reader before the file, but the Finally still disposes the file stream first;
    ''' in either order both objects are released.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionResAddonsLayersCutToFallArea
        Dim reader As StreamReader = Nothing
        Dim file As FileStream = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(file)
            Dim serialized As String = reader.ReadToEnd
            reader.Close()
            file.Close()
            LoadFromFile = ECTConstructionResAddonsLayersCutToFallArea.Deserialize(serialized)
        Finally
            If file IsNot Nothing Then DirectCast(file, IDisposable).Dispose()
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' All three fields are value types, so this shallow copy shares nothing with the original.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstructionResAddonsLayersCutToFallArea
        Clone = DirectCast(Me.MemberwiseClone(), ECTConstructionResAddonsLayersCutToFallArea)
    End Function

End Class
''' <summary>
''' Holds four Single values and no nested objects, and is referenced by the root's Physics
''' property. Standalone files of this class use ECTConstructionResAddonsPhysics as their root
''' element.
''' </summary>
<Serializable(),
 ComClass(ECTConstructionResAddonsPhysics.ClassId, ECTConstructionResAddonsPhysics.InterfaceId, ECTConstructionResAddonsPhysics.EventsId)>
Public Class ECTConstructionResAddonsPhysics

    ''' <summary>
    ''' The long name is used verbatim as the XML element name, so its spelling is part of the file
    ''' format.
    ''' </summary>
    Private ratio_upper_lower_limit_of_thermal_resistance_exceeds_1_5Field As Single
    Private deltaUfField As Single
    Private deltaUgField As Single
    Private cutToFallR0Field As Single

    Public Const ClassId As String = "68BB2CEC-D421-41F1-B34C-E7C80CAABDFC"
    Public Const InterfaceId As String = "13D09FEB-856A-4228-8A7B-C8F0A8A8C84C"
    Public Const EventsId As String = "14D802F2-C4F2-4FAF-B0AA-BD64A62009EE"

    Public Property ratio_upper_lower_limit_of_thermal_resistance_exceeds_1_5() As Single
        Get
            Return Me.ratio_upper_lower_limit_of_thermal_resistance_exceeds_1_5Field
        End Get
        Set(ByVal value As Single)
            Me.ratio_upper_lower_limit_of_thermal_resistance_exceeds_1_5Field = value
        End Set
    End Property
    Public Property DeltaUf() As Single
        Get
            Return Me.deltaUfField
        End Get
        Set(ByVal value As Single)
            Me.deltaUfField = value
        End Set
    End Property
    Public Property DeltaUg() As Single
        Get
            Return Me.deltaUgField
        End Get
        Set(ByVal value As Single)
            Me.deltaUgField = value
        End Set
    End Property
    Public Property CutToFallR0() As Single
        Get
            Return Me.cutToFallR0Field
        End Get
        Set(ByVal value As Single)
            Me.cutToFallR0Field = value
        End Set
    End Property

#Region "XML Serialization"

    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionResAddonsPhysics))
            End If
            Return sSerializer
        End Get
    End Property
    ''' <summary>
    ''' The output includes the XML declaration and the xsi and xsd namespace declarations that
    ''' XmlSerializer adds to the root element by default.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            stream = New MemoryStream()
            Serializer.Serialize(stream, Me) 'fill the stream with object
            stream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(stream)
            Return reader.ReadToEnd()
        Finally
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
            If stream IsNot Nothing Then DirectCast(stream, IDisposable).Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Boolean wrapper: exception receives the caught error, and obj stays Nothing on failure.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddonsPhysics, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Deserialize = True
        Catch ex As Exception
            exception = ex
            Deserialize = False
        End Try
    End Function
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionResAddonsPhysics) As Boolean
        Return Deserialize(xml, obj, Nothing)
    End Function
    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionResAddonsPhysics
        Dim reader As StringReader = Nothing
        Try
            reader = New StringReader(xml)
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(reader)), ECTConstructionResAddonsPhysics)
        Finally
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
        End Try
    End Function
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            Me.SaveToFile(fileName)
            SaveToFile = True
        Catch ex As Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function
    ''' <summary>
    ''' Errors in the path surface from the FileInfo constructor or from CreateText, which run only
    ''' after serialization has already succeeded.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim serialized As String = Me.Serialize()
        Dim streamWriter As StreamWriter = Nothing
        Try
            Dim fileInfo As New IO.FileInfo(fileName)
            streamWriter = fileInfo.CreateText()
            streamWriter.WriteLine(serialized)
            streamWriter.Close()
        Finally
            If streamWriter IsNot Nothing Then DirectCast(streamWriter, IDisposable).Dispose()
        End Try
    End Sub
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddonsPhysics, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            obj = LoadFromFile(fileName)
            LoadFromFile = True
        Catch ex As Exception
            exception = ex
            LoadFromFile = False
        End Try
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionResAddonsPhysics) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function
    ''' <summary>
    ''' A file that holds no complete document, including an empty one, is still read fully and
    ''' fails in Deserialize, not while it is being read.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionResAddonsPhysics
        Dim reader As StreamReader = Nothing
        Dim file As FileStream = Nothing
        Try
            file = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(file)
            Dim serialized As String = reader.ReadToEnd
            reader.Close()
            file.Close()
            LoadFromFile = ECTConstructionResAddonsPhysics.Deserialize(serialized)
        Finally
            If file IsNot Nothing Then DirectCast(file, IDisposable).Dispose()
            If reader IsNot Nothing Then DirectCast(reader, IDisposable).Dispose()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Returns a field-by-field copy, and because every field is a Single, the clone is fully
    ''' independent of the original.
    ''' </summary>
    Public Overridable Function Clone() As ECTConstructionResAddonsPhysics
        Clone = DirectCast(Me.MemberwiseClone(), ECTConstructionResAddonsPhysics)
    End Function

End Class

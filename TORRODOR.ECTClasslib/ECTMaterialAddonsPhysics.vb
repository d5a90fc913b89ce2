' Three classes each hold one group of material values as plain properties and share one XML
' persistence routine. Serialize writes the instance into memory with a per-class cached
' XmlSerializer and returns the text. SaveToFile writes that text to a file. LoadFromFile reads a
' file back and hands the text to Deserialize. The Boolean overloads wrap the throwing versions,
' turning any exception into False plus an optional exception value, and Clone returns a
' memberwise copy.
Option Strict On
Option Explicit On


Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

#Region "AddonsPhysics"
''' <summary>
''' Addons des Baustoffs, die für Physicsberechnungen irrelevant sind
''' </summary>
''' <remarks>Kapselt die ursprünglich im Baustoff befindlichen variablen, 
''' die z.B. titel, beschreibung und hersteller enthalten. </remarks>
<Serializable()> _
<ComClass(ECTMaterialAddonsPhysics.ClassId, ECTMaterialAddonsPhysics.InterfaceId, ECTMaterialAddonsPhysics.EventsId)> _
Public Class ECTMaterialAddonsPhysics

#Region " Member Variables "

    ''' <summary>
    ''' Ortsfaktor der Fensterverglasung
    ''' </summary>
    ''' <remarks></remarks>
    Private f_FField As Single
    ''' <summary>
    ''' These fields are read and written only through the matching properties below. No setter
    ''' checks ranges or converts units, so zero, negative or any other value is stored and
    ''' serialized exactly as given.
    ''' </summary>
    Private densityField As Single
    Private lambdaField As Single
    Private mueField As Single
    Private ueField As Single
    Private gTiField As Single
    Private absorptionCoefficientField As Single
    Private gField As Single
    Private tsField As Single
    ''' <summary>
    ''' Unlike the other values this one is an Integer, so it is written to XML as whole-number text
    ''' and cannot hold a fraction.
    ''' </summary>
    Private rwField As Integer
    Private eDynField As Single
    Private thermalCapacityField As Single
    Private speicherwirksameMasseField As Single

    ''' <summary>
    ''' Bindemittel bei Lehmbauteilen
    ''' </summary>
    ''' <remarks></remarks>
    Private binderTypeField As ECTMaterialAddonsMaterialBinderType

#End Region

#Region " Properties "

    ''' <summary>
    ''' XmlSerializer writes each public read/write property as an element named exactly like the
    ''' property. Renaming this or any property below changes the XML format, and files saved
    ''' earlier would no longer fill that value on load. The unknown element is skipped and the
    ''' value stays 0.
    ''' </summary>
    Public Property F_F() As Single
        Get
            Return f_FField
        End Get
        Set(ByVal Value As Single)
            f_FField = Value
        End Set
    End Property


    Public Property density() As Single
        Get
            Return densityField
        End Get
        Set(ByVal Value As Single)
            densityField = Value
        End Set
    End Property

    Public Property lambda() As Single
        Get
            Return lambdaField
        End Get
        Set(ByVal Value As Single)
            lambdaField = Value
        End Set
    End Property

    Public Property mue() As Single
        Get
            Return mueField
        End Get
        Set(ByVal Value As Single)
            mueField = Value
        End Set
    End Property

    Public Property Ue() As Single
        Get
            Return ueField
        End Get
        Set(ByVal Value As Single)
            ueField = Value
        End Set
    End Property

    Public Property gTi() As Single
        Get
            Return gTiField
        End Get
        Set(ByVal Value As Single)
            gTiField = Value
        End Set
    End Property

    Public Property absorptionCoefficient() As Single
        Get
            Return absorptionCoefficientField
        End Get
        Set(ByVal Value As Single)
            absorptionCoefficientField = Value
        End Set
    End Property

    Public Property g() As Single
        Get
            Return gField
        End Get
        Set(ByVal Value As Single)
            gField = Value
        End Set
    End Property

    ''' <summary>
    ''' Wärmedämmwert des Stoffes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Unterer Grenzwert wird von GefThermeff aufgerufen.
    ''' In der Datenbanktabelle bisher als WARME geführt.</remarks>
    Public Property Ts() As Single
        Get
            Return tsField
        End Get
        Set(ByVal Value As Single)
            tsField = Value
        End Set
    End Property

    Public Property Rw() As Integer
        Get
            Return rwField
        End Get
        Set(ByVal Value As Integer)
            rwField = Value
        End Set
    End Property

    ''' <summary>
    ''' Dynamische Steifigkeit des Baustoffes bei der jeweiligen Dicke und Maximalspannung
    ''' </summary>
    ''' <remarks></remarks>
    Public Property eDyn() As Single
        Get
            Return eDynField
        End Get
        Set(ByVal Value As Single)
            eDynField = Value
        End Set
    End Property

    ''' <summary>
    ''' Wärmekapazität
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property thermalCapacity() As Single
        Get
            Return thermalCapacityField
        End Get
        Set(ByVal Value As Single)
            thermalCapacityField = Value
        End Set
    End Property

    ''' <summary>
    ''' Speicherwirksame Masse je qm Wandaufbau und Innenmaterial für RL1 bis RL3
    ''' </summary>
    ''' <remarks>Entspricht der spezischen Wärmekapazität / 3600s * density</remarks>
    Public Property speicherwirksameMasse() As Single
        Get
            ' The class only stores this value. No setter recomputes it when thermalCapacity or
            ' density change, so whoever sets those must also set this one to keep them
            ' consistent.
            Return speicherwirksameMasseField
        End Get
        Set(ByVal Value As Single)
            speicherwirksameMasseField = Value
        End Set
    End Property

    ''' <summary>
    ''' This is copied into Clone and written to XML like the other properties, with no extra
    ''' handling in this class.
    ''' </summary>
    Public Property BinderType() As ECTMaterialAddonsMaterialBinderType
        Get
            Return binderTypeField
        End Get
        Set(ByVal Value As ECTMaterialAddonsMaterialBinderType)
            binderTypeField = Value
        End Set
    End Property

#End Region

#Region " I/O "

    ''' <summary>
    ''' Building an XmlSerializer is costly, so it is created on the first call and kept in
    ''' sSerializer for all later calls. It requires a public parameterless constructor, which the
    ''' class has only implicitly. Adding a constructor with parameters without also declaring a
    ''' parameterless one would make this line throw.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTMaterialAddonsPhysics))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String
        Dim memoryStream As System.IO.MemoryStream
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim serializedXmlData As String


        memoryStream = Nothing
        ' The stream is created inside Try so the Finally block still releases whatever was opened
        ' if serialization throws.
        Try
            memoryStream = New System.IO.MemoryStream
            ' serialize this instance
            Serializer.Serialize(memoryStream, Me)

            ' reset the stream and create a new StreamReader
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            ' The reader turns the bytes the serializer just wrote back into a string. Without the
            ' Seek above it would start at the end and return nothing.
            streamReader = New System.IO.StreamReader(memoryStream)

            ' read and return the string from the StreamReader
            serializedXmlData = streamReader.ReadToEnd
        Finally

            ' Disposing the reader also disposes memoryStream, and the second Dispose below then
            ' does nothing. It only matters when the reader was never created.
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
            If Not (memoryStream Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
        ' The result is a complete XML document for this instance, including the XML declaration,
        ' which Deserialize accepts unchanged.
        Return serializedXmlData
    End Function

    ''' <summary>
    ''' obj and exception are reset before anything else, so the caller never sees values left over
    ''' from an earlier call. On failure obj stays Nothing and exception carries the cause, whatever
    ''' its type.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsPhysics, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTMaterialAddonsPhysics.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsPhysics) As Boolean
        ' Passing Nothing to a ByRef parameter makes Visual Basic use a temporary. The caught
        ' exception is therefore dropped and only the Boolean reaches the caller.
        Return ECTMaterialAddonsPhysics.Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' This is the throwing variant that the other overloads build on. An xml of Nothing makes the
    ''' StringReader constructor throw ArgumentNullException. Malformed XML, or a document whose
    ''' root is not ECTMaterialAddonsPhysics, makes XmlSerializer throw InvalidOperationException.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTMaterialAddonsPhysics
        Dim stringReader As StringReader = Nothing

        Try
            stringReader = New StringReader(xml)
            ' Properties missing from the XML keep their defaults, so a document holding only
            ' density yields 0 for every other value.
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), ECTMaterialAddonsPhysics)
        Finally
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Because the one-argument SaveToFile is Overridable, this call runs a derived class's
    ''' override when there is one.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As System.IO.StreamWriter = Nothing

        Try
            Dim xmlString As String
            Dim fileInfo As System.IO.FileInfo


            ' The XML is built before the file is opened, so a failing Serialize leaves an
            ' existing file untouched. Once CreateText runs, an existing file is emptied.
            xmlString = Me.Serialize
            fileInfo = New System.IO.FileInfo(fileName)
            ' CreateText creates the file or overwrites it and writes UTF-8. A missing directory
            ' or denied access throws here.
            streamWriter = fileInfo.CreateText
            ' WriteLine adds a line break after the document. The XML reader used by Deserialize
            ' ignores that trailing whitespace.
            streamWriter.WriteLine(xmlString)
            ' Close flushes the text to disk. The Dispose in Finally covers an exception from
            ' WriteLine, and after Close it does nothing.
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This follows the same contract as the Boolean Deserialize: file errors such as a missing
    ''' file or denied access, and XML errors, all end as False with obj set to Nothing.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddonsPhysics, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTMaterialAddonsPhysics.LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddonsPhysics) As Boolean
        ' The exception goes into a temporary and is dropped, as in the matching Deserialize
        ' overload.
        Return ECTMaterialAddonsPhysics.LoadFromFile(fileName, obj, Nothing)
    End Function
    ''' <summary>
    ''' FileMode.Open requires an existing file and otherwise throws FileNotFoundException.
    ''' FileAccess.Read is enough for read-only files.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTMaterialAddonsPhysics
        Dim fileStream As System.IO.FileStream = Nothing
        Dim streamReader As System.IO.StreamReader = Nothing
        Try
            fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            streamReader = New System.IO.StreamReader(fileStream)
            ' The whole file is read into memory and both streams are closed before parsing, so
            ' the file is not held open while Deserialize runs.
            Dim xmlString As String = streamReader.ReadToEnd
            streamReader.Close()
            fileStream.Close()

            Return ECTMaterialAddonsPhysics.Deserialize(xmlString)
        Finally
            ' On success the streams are already closed and these calls do nothing. On an
            ' exception they release the file handle.
            If fileStream IsNot Nothing Then
                fileStream.Dispose()
            End If
            If streamReader IsNot Nothing Then
                streamReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy of the runtime type, so a derived instance is cloned as
    ''' that derived type. The Single and Integer fields are copied by value, so later changes to
    ''' the clone leave the original unchanged.
    ''' </summary>
    Public Overridable Function Clone() As ECTMaterialAddonsPhysics
        Return DirectCast(Me.MemberwiseClone(), ECTMaterialAddonsPhysics)
    End Function

    ''' <summary>
    ''' This is shared by all instances of this class only. Each of the three classes has its own
    ''' field, so a serializer built for one type is never used for another.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

#End Region

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "27EA66CC-6D2C-4F4E-8C3B-90F83AC2751E"
    Public Const InterfaceId As String = "973D135E-A7F9-4390-B38A-1794542F8B93"
    Public Const EventsId As String = "4F60C036-9389-4617-9A35-8B17EA310688"
#End Region

End Class
#End Region

#Region "ECTMaterialOekoBaustoffe"
''' <summary>
''' Klasse ECTMaterialOekoBaustoffe
''' </summary>
''' <remarks>Die Daten in Öko-Baustoffe werden zur externen Darstellung
''' der Datenbank-Tabelle Öko-Baustoffe verwendet.</remarks>
<Serializable()> _
<ComClass(ECTMaterialAddonsOekoBaustoffe.ClassId, ECTMaterialAddonsOekoBaustoffe.InterfaceId, ECTMaterialAddonsOekoBaustoffe.EventsId)> _
Public Class ECTMaterialAddonsOekoBaustoffe

#Region " Member Variables "
    ''' <summary>
    ''' A Nothing string is left out of the XML by XmlSerializer and loads back as Nothing. An empty
    ''' string is written as an empty element and loads back as an empty string, so the two stay
    ''' distinguishable.
    ''' </summary>
    Private uniqueIDOekoBsField As String
    ''' <summary>
    ''' This is written as true or false and stays False when the element is missing from the loaded
    ''' XML.
    ''' </summary>
    Private oekoZuordnungFixiertField As Boolean

#End Region

#Region " Properties "

    ''' <summary>
    ''' Kennzeichen der OekoBaustoffTabellenzeile, 
    ''' falls der aktuelle Baustoff mit einem Dataset verknüpft werden soll
    ''' </summary>
    ''' <remarks></remarks>
    Public Property UniqueIDOekoBs() As String
        Get
            Return uniqueIDOekoBsField
        End Get
        Set(ByVal Value As String)
            uniqueIDOekoBsField = Value
        End Set
    End Property


    ''' <summary>
    ''' Markierung, ob die Öko-Baustoff Zuordnung fixiert wurde 
    ''' und somit beim Ökocheck nicht automatisch gelöscht wird.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property OekoZuordnungFixiert() As Boolean
        Get
            Return oekoZuordnungFixiertField
        End Get
        Set(ByVal Value As Boolean)
            oekoZuordnungFixiertField = Value
        End Set
    End Property


#End Region

#Region " Serializing / Deserializing "

    ''' <summary>
    ''' This uses the same lazy caching as in ECTMaterialAddonsPhysics but with a separate cache.
    ''' Like there, it needs the implicit public parameterless constructor.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTMaterialAddonsOekoBaustoffe))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' The instance is written into memory, the stream is rewound and the bytes are read back as
    ''' text. Without the rewind the reader would return nothing.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim memoryStream As System.IO.MemoryStream
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim serializedXmlData As String

        memoryStream = Nothing
        Try
            memoryStream = New System.IO.MemoryStream
            ' serialize this instance
            Serializer.Serialize(memoryStream, Me)

            ' reset the stream and create a new StreamReader
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream)

            ' read and return the string from the StreamReader
            serializedXmlData = streamReader.ReadToEnd()
        Finally


            ' The reader owns the memory stream, so disposing it first makes the following Dispose
            ' do nothing unless the reader was never created.
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
            If Not (memoryStream Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
        Return serializedXmlData
    End Function
    ''' <summary>
    ''' obj and exception are cleared first. On failure the caller gets False, obj as Nothing and
    ''' the exception that stopped parsing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsOekoBaustoffe, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing

        Try
            obj = ECTMaterialAddonsOekoBaustoffe.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsOekoBaustoffe) As Boolean
        ' The ByRef exception receives a temporary, so the cause of a failure is not passed back.
        Return ECTMaterialAddonsOekoBaustoffe.Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' The document's root must be ECTMaterialAddonsOekoBaustoffe. XML saved from one of the other
    ''' two classes fails here with InvalidOperationException, and an xml of Nothing fails in the
    ''' StringReader constructor.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTMaterialAddonsOekoBaustoffe
        Dim stringReader As StringReader = Nothing

        Try
            stringReader = New StringReader(xml)
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), ECTMaterialAddonsOekoBaustoffe)

        Finally
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' This is dispatched to an override of the one-argument SaveToFile when a derived class
    ''' provides one.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As System.IO.StreamWriter = Nothing

        Try
            Dim xmlString As String
            Dim fileInfo As System.IO.FileInfo


            ' The text is produced before the target file is touched, so an exception here leaves
            ' any existing file as it was.
            xmlString = Me.Serialize()
            fileInfo = New System.IO.FileInfo(fileName)
            ' CreateText overwrites an existing file, so a previous save to the same name is lost
            ' even if a later step throws.
            streamWriter = fileInfo.CreateText
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Any failure in opening, reading or parsing becomes False, with obj left as Nothing.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddonsOekoBaustoffe, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTMaterialAddonsOekoBaustoffe.LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddonsOekoBaustoffe) As Boolean
        Return ECTMaterialAddonsOekoBaustoffe.LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTMaterialAddonsOekoBaustoffe
        Dim fileStream As System.IO.FileStream = Nothing
        Dim streamReader As System.IO.StreamReader = Nothing
        Try
            ' An absent file throws FileNotFoundException here, which the Boolean overloads turn
            ' into False.
            fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            streamReader = New System.IO.StreamReader(fileStream)
            Dim xmlString As String = streamReader.ReadToEnd()
            streamReader.Close()
            ' Both streams are closed before parsing starts, so the file is free again even while
            ' Deserialize runs. The Finally block only acts after an exception.
            fileStream.Close()

            Return ECTMaterialAddonsOekoBaustoffe.Deserialize(xmlString)

        Finally
            If fileStream IsNot Nothing Then
                fileStream.Dispose()
            End If
            If streamReader IsNot Nothing Then
                streamReader.Dispose()
            End If
        End Try
    End Function


    ''' <summary>
    ''' The copy shares the string reference, but strings cannot be changed in place. Assigning a
    ''' new UniqueIDOekoBs to the clone therefore leaves the original unchanged.
    ''' </summary>
    Public Overridable Function Clone() As ECTMaterialAddonsOekoBaustoffe
        Return DirectCast(Me.MemberwiseClone(), ECTMaterialAddonsOekoBaustoffe)
    End Function

    ''' <summary>
    ''' This cache holds only the ECTMaterialAddonsOekoBaustoffe serializer and is filled on the
    ''' first call to Serializer.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

#End Region

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "669C7391-6AE2-4E6D-ADEC-216AD583EE6F"
    Public Const InterfaceId As String = "692FF5B5-865C-4796-87F9-EFA1B23F5E56"
    Public Const EventsId As String = "1F75AEAA-FEC0-4664-B4C4-CF67570ED5E7"
#End Region

End Class
#End Region
#Region "ECTMaterialAddonsDisplay"
''' <summary>
''' Klasse ECTMaterialAddonsDisplay
''' </summary>
''' <remarks></remarks>
<System.Serializable()> _
<ComClass(ECTMaterialAddonsDisplay.ClassId, ECTMaterialAddonsDisplay.InterfaceId, ECTMaterialAddonsDisplay.EventsId)> _
Public Class ECTMaterialAddonsDisplay


#Region " Member Variables "
    ''' <summary>
    ''' A Nothing texture name is omitted from the XML and comes back as Nothing after loading.
    ''' </summary>
    Private texturenameField As String

    ''' <summary>
    ''' The colour values are stored and serialized as plain Integers. This class does no packing,
    ''' splitting or range checking of them.
    ''' </summary>
    Private color_FrontField As Integer

    Private color_TopField As Integer

    Private color_SideField As Integer
    Private colorField As Integer

#End Region

#Region " Properties "

    ''' <summary>
    ''' Name der Textur, die für den Baustoff verwednet wird
    ''' </summary>
    ''' <remarks></remarks>
    Public Property texturename() As String
        Get
            Return texturenameField
        End Get
        Set(ByVal Value As String)
            texturenameField = Value
        End Set
    End Property

    Public Property Color_Front() As Integer
        Get
            Return color_FrontField
        End Get
        Set(ByVal Value As Integer)
            color_FrontField = Value
        End Set
    End Property

    Public Property Color_Top() As Integer
        Get
            Return color_TopField
        End Get
        Set(ByVal Value As Integer)
            color_TopField = Value
        End Set
    End Property

    Public Property Color_Side() As Integer
        Get
            Return color_SideField
        End Get
        Set(ByVal Value As Integer)
            color_SideField = Value
        End Set
    End Property

    Public Property Color() As Integer
        Get
            Return colorField
        End Get
        Set(ByVal Value As Integer)
            colorField = Value
        End Set
    End Property

#End Region

#Region " Serializing / Deserializing "

    ''' <summary>
    ''' The serializer is created once per class on first use. Its parameterless-constructor
    ''' requirement applies here as in the other two classes.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer(GetType(ECTMaterialAddonsDisplay))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' This uses the same in-memory route as the other classes: serialize, rewind to position 0,
    ''' then read the bytes back as one string.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim memoryStream As System.IO.MemoryStream
        Dim streamReader As System.IO.StreamReader = Nothing
        Dim serializedXmlData As String

        memoryStream = Nothing
        Try
            memoryStream = New System.IO.MemoryStream
            ' serialize this instance
            Serializer.Serialize(memoryStream, Me)

            ' reset the stream and create a new StreamReader
            memoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            streamReader = New System.IO.StreamReader(memoryStream)

            ' read and return the string from the StreamReader
            serializedXmlData = streamReader.ReadToEnd()

        Finally

            ' Disposing the reader also disposes the memory stream. The second Dispose only has an
            ' effect when the reader was never created.
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
            If Not (memoryStream Is Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
        Return serializedXmlData

    End Function

    ''' <summary>
    ''' On any exception the caller receives False, obj as Nothing and the exception itself. Nothing
    ''' escapes this method.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsDisplay, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTMaterialAddonsDisplay.Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTMaterialAddonsDisplay) As Boolean
        ' Nothing goes in as a temporary for the ByRef exception, so only the Boolean reports
        ' failure.
        Return ECTMaterialAddonsDisplay.Deserialize(xml, obj, Nothing)
    End Function

    ''' <summary>
    ''' The root element must be ECTMaterialAddonsDisplay. Elements missing from the XML leave
    ''' colours at 0 and texturename at Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTMaterialAddonsDisplay
        Dim stringReader As StringReader = Nothing

        Try
            stringReader = New StringReader(xml)
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(stringReader)), ECTMaterialAddonsDisplay)
        Finally
            If Not (stringReader Is Nothing) Then
                stringReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' This runs a derived class's override of the one-argument SaveToFile, if any, and turns its
    ''' exceptions into False.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim streamWriter As System.IO.StreamWriter = Nothing

        Try
            Dim xmlString As String
            Dim fileInfo As System.IO.FileInfo


            ' Serializing first means that an error here happens before the file is created or
            ' emptied.
            xmlString = Me.Serialize()
            fileInfo = New System.IO.FileInfo(fileName)
            streamWriter = fileInfo.CreateText
            ' The trailing line break from WriteLine is whitespace after the root element and does
            ' not disturb loading.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()

        Finally

            If Not (streamWriter Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddonsDisplay, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = ECTMaterialAddonsDisplay.LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTMaterialAddonsDisplay) As Boolean
        Return ECTMaterialAddonsDisplay.LoadFromFile(fileName, obj, Nothing)
    End Function

    ''' <summary>
    ''' The file must already exist, since FileMode.Open throws FileNotFoundException otherwise. It
    ''' is opened read-only.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTMaterialAddonsDisplay
        Dim fileStream As System.IO.FileStream = Nothing
        Dim streamReader As System.IO.StreamReader = Nothing
        Try
            fileStream = New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            streamReader = New System.IO.StreamReader(fileStream)
            Dim xmlString As String = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()

            Return ECTMaterialAddonsDisplay.Deserialize(xmlString)
        Finally
            ' The file stream is disposed before the reader that wraps it. Both calls do nothing
            ' after the Close calls above and only release handles after an exception.
            If Not (fileStream Is Nothing) Then
                fileStream.Dispose()
            End If
            If Not (streamReader Is Nothing) Then
                streamReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Every field is an Integer or a string, so the shallow copy behaves like an independent copy
    ''' for later assignments.
    ''' </summary>
    Public Overridable Function Clone() As ECTMaterialAddonsDisplay
        Return DirectCast(Me.MemberwiseClone(), ECTMaterialAddonsDisplay)
    End Function

    ''' <summary>
    ''' This is separate from the caches of the other two classes and is filled on the first call to
    ''' Serializer.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer

#End Region

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "C8B4E909-BA89-4CBF-97FC-A97D2C597D9B"
    Public Const InterfaceId As String = "C0C49F77-0C6F-4AAE-A468-A8FCB9AEC9B2"
    Public Const EventsId As String = "FDFC7218-0369-4F65-B4C2-9D7852EF6BD0"
#End Region

End Class
#End Region

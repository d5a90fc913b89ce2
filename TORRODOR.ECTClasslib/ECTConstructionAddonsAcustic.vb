' Holds one Single rating and a text note about it as public properties, and moves that state to
' and from XML. Every string, file and Boolean-returning entry point ends in Serialize or
' Deserialize(xml), and both share one lazily built XmlSerializer for this type. Saving serializes
' completely before the target file is opened. Loading reads the whole file into a string before
' parsing it. Clone returns a shallow member copy.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' XmlSerializer ignores Serializable and maps the public read/write properties instead. ComClass
''' exposes the class to COM under the three identifiers below, and registered COM clients depend on
''' them staying unchanged.
''' </summary>
<Serializable()> _
<ComClass(ECTConstructionAddonsAcustic.ClassId, ECTConstructionAddonsAcustic.InterfaceId, ECTConstructionAddonsAcustic.EventsId)> _
Public Class ECTConstructionAddonsAcustic

#Region "COM GUIDs"
    Public Const ClassId As String = "8FF8443B-7DE8-4F6C-A30B-F1FC2EE946A7"
    Public Const InterfaceId As String = "73C5188D-429E-41BC-969F-AAA3BEF31A1E"
    Public Const EventsId As String = "F87E3D43-838B-474B-ACB8-339276A8AB16"
#End Region

    ''' <summary>
    ''' A new instance holds 0 here, and XmlSerializer always writes this value type, so an unset
    ''' rating round-trips as 0.
    ''' </summary>
    Private r_wField As Single

    ''' <summary>
    ''' Bewertetes Schalldämmmaß des Wandelementes in dB
    ''' Wird verwendet um das Gesamtschalldämmmaß des ECTConstructionAssembly auszurechnen
    ''' </summary>
    Public Property R_w() As Single
        Get
            Return Me.r_wField
        End Get
        Set(ByVal value As Single)

            Me.r_wField = value
        End Set
    End Property

#Region "serialization/storage routines"
    ' Singleton 
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' Created on first access and reused by every later call, since building an XmlSerializer
    ''' generates code for the type.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionAddonsAcustic))
            End If
            Return sSerializer
        End Get
    End Property
    ''' <summary>
    ''' Informationen darüber, was für ein Schalldämmmaß hier eingetragen wurde
    ''' </summary>
    Public Property R_Info() As String
        Get
            Return Me.r_InfoField
        End Get
        Set(ByVal value As String)

            Me.r_InfoField = value
        End Set
    End Property

    ''' <summary>
    ''' When this is Nothing, XmlSerializer omits the element and a reload leaves it Nothing.
    ''' </summary>
    Private r_InfoField As String

    ' 
    ' --- serialize to string
    ' 
    ''' <summary>
    ''' Serializes the current object into an XML document
    ''' </summary>
    ''' <returns>string containing XML document</returns>
    Public Overridable Function Serialize() As String
        ' Example: with R_w = 52 and R_Info Nothing, the result is an XML document whose root
        ' holds a single R_w element with 52.
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            stream = New MemoryStream()
            ' Serialize to the stream
            Serializer.Serialize(stream, Me)

            ' Rewing and read into a string
            stream.Seek(0, SeekOrigin.Begin)
            ' Without the seek above, the position would sit at the end of the written bytes and
            ' ReadToEnd would return an empty string.
            reader = New StreamReader(stream)
            Return reader.ReadToEnd()
        Finally
            ' Disposing the reader also closes the memory stream, so the stream Dispose that
            ' follows has no further effect; both also run when serialization throws.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            If stream IsNot Nothing Then
                stream.Dispose()
            End If
        End Try
    End Function


    ' 
    ' --- Deserialize from string, file or stream
    ' 
    ''' <summary>
    ''' Deserializes an xml string into an object of this class
    ''' </summary>
    ''' <param name="xml">string containing an XML document</param>
    ''' <param name="obj">Out parameter that receives the deserialized object. 
    ''' null if an exception is thrown</param>
    ''' <param name="exception">out parameter receiving the exception if
    ''' one is thrown.</param>
    ''' <returns>true if successful, False if not</returns>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionAddonsAcustic, ByRef [exception] As Exception) _
        As Boolean
        ' Reset first, so a failure leaves obj Nothing with the error in exception, and success
        ' leaves exception Nothing.
        [exception] = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            ' Nothing as xml fails in StringReader with ArgumentNullException, while malformed XML
            ' or a wrong root element fails in XmlSerializer with InvalidOperationException; each
            ' becomes False.
            [exception] = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionAddonsAcustic) As Boolean
        Dim [exception] As Exception = Nothing
        Return Deserialize(xml, obj, [exception])
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionAddonsAcustic
        Dim Reader As StringReader = Nothing
        Try
            Reader = New StringReader(xml)
            ' A root element that does not match this class makes the serializer throw, so the
            ' cast only ever receives an instance of this type.
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(Reader)), ECTConstructionAddonsAcustic)
        Finally
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try
    End Function


    ' 
    ' --- Save to file 
    ' 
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

    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim writer As StreamWriter = Nothing
        Try
            ' Serializing first means a failure here leaves an existing file untouched, because
            ' CreateText has not run yet.
            Dim xml As String = Serialize()

            Dim file As New FileInfo(fileName)
            writer = file.CreateText()
            writer.WriteLine(xml)
            writer.Close()
        Finally
            If writer IsNot Nothing Then
                writer.Dispose()
            End If
        End Try
    End Sub

    ' 
    ' --- Load from file
    ' 
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionAddonsAcustic, ByRef [exception] As Exception) As _
        Boolean
        [exception] = Nothing
        obj = Nothing
        Try
            ' A missing file (FileNotFoundException from FileMode.Open) and unreadable content
            ' both end here as False with obj Nothing.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionAddonsAcustic) As Boolean
        Dim [exception] As Exception = Nothing
        Return LoadFromFile(fileName, obj, [exception])
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionAddonsAcustic
        Dim fs As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(fs)

            ' Both handles are closed before parsing, so the file is no longer held open while the
            ' XML is deserialized.
            Dim xml As String = reader.ReadToEnd()
            reader.Close()
            fs.Close()
            Return Deserialize(xml)
        Finally
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
    End Function

#End Region

#Region "cloning support"
    ' 
    ' --- Friendly clone method with typecast 
    ' 
    Public Overridable Shadows Function Clone() As ECTConstructionAddonsAcustic
        ' MemberwiseClone copies the Single by value and shares the String reference; because
        ' strings are immutable, setting R_Info on the clone replaces only the clone's reference.
        ' Shadows hides any inherited Clone.
        Return DirectCast(Me.MemberwiseClone(), ECTConstructionAddonsAcustic)
    End Function

#End Region

End Class

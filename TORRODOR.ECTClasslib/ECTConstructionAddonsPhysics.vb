' Stores five Single values and one Boolean flag, and the class itself performs no calculation
' with them. Callers set and read the flag and CalcUWertENISO6946R_u, and changing one never
' updates the other. The rest of the class converts that state to and from XML through one cached
' XmlSerializer. The string, file and exception-capturing overloads all end in Serialize or
' Deserialize(xml). A file is written only after serialization has succeeded, and Clone copies all
' six fields by value.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' ComClass publishes the class to COM with the identifiers declared below. XmlSerializer
''' disregards Serializable and works from the public read/write properties.
''' </summary>
<Serializable()> _
<ComClass(ECTConstructionAddonsPhysics.ClassId, ECTConstructionAddonsPhysics.InterfaceId, ECTConstructionAddonsPhysics.EventsId)> _
Public Class ECTConstructionAddonsPhysics

#Region "COM GUIDs"
    Public Const ClassId As String = "B67C95BE-1676-4FEA-B156-DCA03FEA3E80"
    Public Const InterfaceId As String = "D62EB522-E5E7-40BC-922F-5D0B07B884A6"
    Public Const EventsId As String = "DE757BCB-ED32-4666-A228-E34F55C0035C"
#End Region

    ''' <summary>
    ''' All six backing fields are value types that start at 0 or False, and XmlSerializer writes
    ''' each one, so unset values reload as 0 or False.
    ''' </summary>
    Private uField As Single

    Private thicknessField As Single

    Private rS_iField As Single

    Private rS_eField As Single

    ''' <summary>
    ''' Kept independent of CalcUWertENISO6946R_u: nothing here checks or clears the stored value
    ''' when the flag is False.
    ''' </summary>
    Private calcUWertENISO6946R_uIncludeIntoCalcField As Boolean


    Private calcUWertENISO6946R_uField As Single


    Public Property u() As Single
        Get
            Return Me.uField
        End Get
        Set(ByVal value As Single)

            Me.uField = value
        End Set
    End Property

    ''' <summary>
    ''' Dicke des Bauteils
    ''' </summary>
    Public Property thickness() As Single
        Get
            Return Me.thicknessField
        End Get
        Set(ByVal value As Single)

            Me.thicknessField = value
        End Set
    End Property

    ''' <summary>
    ''' Wärmeübergangswiederstand Innen
    ''' </summary>
    Public Property RS_i() As Single
        Get
            Return Me.rS_iField
        End Get
        Set(ByVal value As Single)

            Me.rS_iField = value
        End Set
    End Property

    Public Property RS_e() As Single
        Get
            Return Me.rS_eField
        End Get
        Set(ByVal value As Single)

            Me.rS_eField = value
        End Set
    End Property

    ''' <summary>
    ''' Einbeziehung in die Berechnung der thermischen Transmittanz
    ''' </summary>
    Public Property CalcUWertENISO6946R_uIncludeIntoCalc() As Boolean
        Get
            Return Me.calcUWertENISO6946R_uIncludeIntoCalcField
        End Get
        Set(ByVal value As Boolean)

            Me.calcUWertENISO6946R_uIncludeIntoCalcField = value
        End Set
    End Property



    ''' <summary>
    ''' Thermische Transmittanz durch diese Schicht durchlässt
    ''' </summary>
    Public Property CalcUWertENISO6946R_u() As Single
        Get
            Return Me.calcUWertENISO6946R_uField
        End Get
        Set(ByVal value As Single)

            Me.calcUWertENISO6946R_uField = value
        End Set
    End Property


#Region "serialization/storage routines"
    ' Singleton 
    Private Shared sSerializer As XmlSerializer

    ''' <summary>
    ''' One serializer per class, built on first use and kept for all later calls so the costly type
    ''' analysis runs once.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTConstructionAddonsPhysics))
            End If
            Return sSerializer
        End Get
    End Property

    ' 
    ' --- serialize to string
    ' 
    ''' <summary>
    ''' Serializes the current object into an XML document
    ''' </summary>
    ''' <returns>string containing XML document</returns>
    Public Overridable Function Serialize() As String
        ' Example: a default instance serializes to an XML document whose root holds all six
        ' elements, with 0 or false as their values.
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            stream = New MemoryStream()
            ' Serialize to the stream
            Serializer.Serialize(stream, Me)

            ' Rewing and read into a string
            stream.Seek(0, SeekOrigin.Begin)
            ' The stream was rewound above because serializing leaves its position after the last
            ' byte, where ReadToEnd would read nothing.
            reader = New StreamReader(stream)
            Return reader.ReadToEnd()
        Finally
            ' Disposing the reader already closes the memory stream, so the extra stream Dispose
            ' is harmless; both run even if serialization throws.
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
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionAddonsPhysics, ByRef [exception] As Exception) _
        As Boolean
        ' Out values are cleared before the attempt, so a caller reusing variables never sees a
        ' stale object or exception.
        [exception] = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            ' Every exception is caught here, e.g. InvalidOperationException when the XML is
            ' malformed or its root does not match this class, or ArgumentNullException when xml
            ' is Nothing.
            [exception] = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTConstructionAddonsPhysics) As Boolean
        Dim [exception] As Exception = Nothing
        Return Deserialize(xml, obj, [exception])
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As ECTConstructionAddonsPhysics
        Dim Reader As StringReader = Nothing
        Try
            Reader = New StringReader(xml)
            Return DirectCast(Serializer.Deserialize(XmlReader.Create(Reader)), ECTConstructionAddonsPhysics)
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
            ' Dispatches through the overridable Sub, so a subclass's SaveToFile(fileName) also
            ' runs when this overload is called.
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
            ' The XML is produced before the file is opened, so a serialization error leaves any
            ' existing file intact.
            Dim xml As String = Serialize()

            Dim file As New FileInfo(fileName)
            ' CreateText replaces the content of an existing file and creates a missing one;
            ' WriteLine follows the XML with one line break.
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
    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionAddonsPhysics, ByRef [exception] As Exception) As _
        Boolean
        [exception] = Nothing
        obj = Nothing
        Try
            ' A missing file, a denied read or unparsable content all end here as False, with obj
            ' left Nothing.
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            [exception] = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTConstructionAddonsPhysics) As Boolean
        Dim [exception] As Exception = Nothing
        Return LoadFromFile(fileName, obj, [exception])
    End Function

    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTConstructionAddonsPhysics
        Dim fs As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            ' FileMode.Open throws FileNotFoundException instead of creating the file, and
            ' read-only access leaves the file unchanged.
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            reader = New StreamReader(fs)

            Dim xml As String = reader.ReadToEnd()
            ' Both handles close before Deserialize runs, so the file is released before the XML
            ' is parsed.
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
    Public Overridable Shadows Function Clone() As ECTConstructionAddonsPhysics
        ' All fields are value types, so the copy from MemberwiseClone is fully independent of
        ' this instance. Shadows hides any inherited Clone.
        Return DirectCast(Me.MemberwiseClone(), ECTConstructionAddonsPhysics)
    End Function

#End Region

End Class

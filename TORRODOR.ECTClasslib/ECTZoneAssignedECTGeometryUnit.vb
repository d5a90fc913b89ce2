' Stores the unique ID of one geometry unit assigned to a zone and converts it to and from XML
' text and files. One cached XmlSerializer backs Serialize and Deserialize, and SaveToFile and
' LoadFromFile add reading or writing a whole file. The Boolean overloads catch any exception and
' hand it back through a ByRef parameter instead of throwing.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

<Serializable()> _
<ComClass("E449C25E-C191-44DF-91FB-AA7CFE08D95A", "FD4C02B5-B7A5-41EE-9DDE-86500BB5AC33", "6AE6D82A-51BC-461C-BA17-AB20E53967C3")> _
Public Class ECTZoneAssignedECTGeometryUnit
    ''' <summary>
    ''' This ID also appears as the first ComClass argument, so both
    ''' must change together.
    ''' </summary>
    Public Const ClassId As String = "E449C25E-C191-44DF-91FB-AA7CFE08D95A"
    Public Const InterfaceId As String = "FD4C02B5-B7A5-41EE-9DDE-86500BB5AC33"
    Public Const EventsId As String = "6AE6D82A-51BC-461C-BA17-AB20E53967C3"

    Private eCTGeometryUnitUniqueIdField As String

    ''' <summary>
    ''' Needed by XmlSerializer and by COM creation; both require a public parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Written as an ECTGeometryUnitUniqueId child element. A Nothing value leaves the element out.
    ''' </summary>
    Public Property ECTGeometryUnitUniqueId() As String
        Get
            Return Me.eCTGeometryUnitUniqueIdField
        End Get
        Set(value As String)
            Me.eCTGeometryUnitUniqueIdField = value
        End Set
    End Property

    ''' <summary>
    ''' Filled on first use and shared by every instance afterwards.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer() As xmlSerializer
        Get

            If sSerializer Is Nothing Then
                sSerializer = New xmlSerializer(GetType(ECTZoneAssignedECTGeometryUnit))
            End If
            Return sSerializer

        End Get
    End Property

    ''' <summary>
    ''' Serializes into memory, rewinds to position 0 so the reader sees the bytes just written, and
    ''' returns them as one string.
    ''' </summary>
    Public Overridable Function Serialize() As String

        Dim r As StreamReader = Nothing
        Dim m As MemoryStream = Nothing
        Try
            m = New MemoryStream
            Serializer.Serialize(m, Me)
            m.Seek(0, SeekOrigin.Begin)
            r = New StreamReader(m)
            Serialize = r.ReadToEnd
        Finally
            ' The reader closes the MemoryStream it wraps, so the following Dispose on it only
            ' matters when the reader was never created.
            If Not r Is Nothing Then
                r.Dispose()
            End If
            If Not m Is Nothing Then
                m.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Outputs are cleared first: failure leaves obj Nothing with exception set, and success leaves
    ''' exception Nothing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTZoneAssignedECTGeometryUnit, ByRef exception As Exception) As Boolean

        exception = Nothing
        obj = Nothing
        Try
            obj = Deserialize(xml)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTZoneAssignedECTGeometryUnit) As Boolean

        Return Deserialize(xml, obj, Nothing)

    End Function

    ''' <summary>
    ''' Throws for a Nothing string, for malformed XML and for a root element that is not this type.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTZoneAssignedECTGeometryUnit

        Dim stringReader As StringReader = Nothing
        Try

            stringReader = New StringReader(xml)

            Deserialize = CType(Serializer.Deserialize(XmlReader.Create(stringReader)), ECTZoneAssignedECTGeometryUnit)

        Finally

            If Not stringReader Is Nothing Then
                stringReader.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Turns any exception from the throwing SaveToFile into False plus the ByRef exception.
    ''' </summary>
    Public Overridable Overloads Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean

        exception = Nothing
        Try
            SaveToFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    Public Overridable Overloads Sub SaveToFile(ByVal fileName As String)

        Dim streamWriter As StreamWriter = Nothing

        Try

            ' Serializing before opening the file keeps an existing file unchanged if
            ' serialization throws.
            Dim xmlString As String = Serialize()

            ' Create the file - replace any previous version.
            Dim xmlfile As FileInfo = New FileInfo(fileName)
            ' Writes UTF-8 text followed by a line break.
            streamWriter = xmlfile.CreateText()
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()

        Finally

            If Not streamWriter Is Nothing Then
                streamWriter.Dispose()
            End If

        End Try

    End Sub

    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTZoneAssignedECTGeometryUnit, ByRef exception As Exception) As Boolean

        exception = Nothing
        obj = Nothing

        Try
            obj = LoadFromFile(fileName)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try

    End Function

    Public Shared Overloads Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTZoneAssignedECTGeometryUnit) As Boolean

        Return LoadFromFile(fileName, obj, Nothing)

    End Function

    ''' <summary>
    ''' A missing file throws FileNotFoundException. The streams are closed before parsing, and
    ''' Finally disposes them if reading fails.
    ''' </summary>
    Public Shared Overloads Function LoadFromFile(ByVal fileName As String) As ECTZoneAssignedECTGeometryUnit

        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing
        Try

            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream)

            ' Read in the Xml contained within the file.
            Dim xmlString As String
            xmlString = streamReader.ReadToEnd()
            streamReader.Close()
            fileStream.Close()

            ' Create an instance of this type from the Xml.
            LoadFromFile = Deserialize(xmlString)

        Finally

            If Not fileStream Is Nothing Then
                fileStream.Dispose()
            End If
            If Not streamReader Is Nothing Then
                streamReader.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' The only field is an immutable string, so this shallow copy acts as a fully independent
    ''' copy.
    ''' </summary>
    Public Overridable Function Clone() As ECTZoneAssignedECTGeometryUnit

        Return CType(Me.MemberwiseClone, ECTZoneAssignedECTGeometryUnit)

    End Function
End Class

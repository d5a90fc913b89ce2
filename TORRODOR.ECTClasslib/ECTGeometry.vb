' Describes one geometry (a name, a unique ID, a building year and three arrays of units, areas
' and generic parameters) and converts it to and from XML text or files. The Add methods grow each
' array by one element, and the constructor uses one of them to put a default unit into every new
' instance. Serialize and Deserialize work on strings through one cached serializer, and
' SaveToFile and LoadFromFile wrap them with file access. Each read or write comes in a throwing
' form and in Boolean forms that hand back the exception through a ByRef argument.
Option Strict On
Option Explicit On 
Imports System
Imports System.IO
Imports System.Xml.Serialization

<System.Serializable(), _
Microsoft.VisualBasic.ComClass("142928F5-BDA5-4F6C-AE35-3B6080088A4E", "2D072B0B-83C3-4C8D-82B4-742098D17EB6", "BF22BF86-2B95-4739-9722-7355D62BE848")> _
Public Class ECTGeometry

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "142928F5-BDA5-4F6C-AE35-3B6080088A4E"
    Public Const InterfaceId As String = "2D072B0B-83C3-4C8D-82B4-742098D17EB6"
    Public Const EventsId As String = "BF22BF86-2B95-4739-9722-7355D62BE848"
#End Region

#Region "A micro traditional XML serializer"

    ''' <summary>
    ''' Each array is written as a wrapper element named after the property, holding one unqualified
    ''' Item element per entry; with IsNullable False, Nothing entries are skipped rather than
    ''' written as nil elements.
    ''' </summary>
    <XmlArray(form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
     Public Property ECTGeometryUnits As ECTGeometryUnit()

    <XmlArray(form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property ECTGeometryAreas As ECTGeometryArea()

    ''' <summary>
    ''' These strings are written as child elements and are left out of the XML when they are
    ''' Nothing.
    ''' </summary>
    Public Property Name As String
    Public Property UniqueID As String

    <XmlArray(form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem("Item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property GenericParameters As ECTGeometryGenericParameter()

    ''' <summary>
    ''' BuildingYear is held as a string, so no number format is checked when it is loaded.
    ''' </summary>
    Public Property BuildingYear As String

    ''' <summary>
    ''' The serializer is built on first use and then reused by every instance and every Shared
    ''' call, since building an XmlSerializer for a type is costly.
    ''' </summary>
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            If (sSerializer Is Nothing) Then
                sSerializer = New XmlSerializer((GetType(ECTGeometry)))
            End If
            Return sSerializer
        End Get
    End Property
    Private Shared sSerializer As XmlSerializer


    ''' <summary>
    ''' Writes into a memory stream and rewinds it before reading; without the Seek the reader would
    ''' start at the end and return an empty string.
    ''' </summary>
    Public Overridable Function Serialize() As String
        Dim sri As StreamReader = Nothing
        Dim ms As MemoryStream = Nothing
        Try
            ms = New MemoryStream
            Serializer.Serialize(ms, Me)
            ms.Seek(0, SeekOrigin.Begin)
            sri = New StreamReader(ms)
            Serialize = sri.ReadToEnd()
        Finally
            If sri IsNot Nothing Then
                sri.Dispose()
            End If
            If ms IsNot Nothing Then
                ms.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' obj and exception are set to Nothing first, so a failed parse leaves obj as Nothing and
    ''' returns False with the exception instead of throwing.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometry, ByRef exception As Exception) As Boolean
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

    Public Shared Function Deserialize(ByVal xml As String, ByRef obj As ECTGeometry) As Boolean
        Dim exception As Exception = Nothing
        Deserialize = Deserialize(xml, obj, exception)
    End Function

    ''' <summary>
    ''' The serializer calls the parameterless constructor before filling properties, so a result
    ''' whose XML has no ECTGeometryUnits element keeps the default unit added in New.
    ''' </summary>
    Public Shared Function Deserialize(ByVal xml As String) As ECTGeometry
        Dim sr As StringReader = Nothing
        Try
            sr = New StringReader(xml)
            Deserialize = CType(Serializer.Deserialize(System.Xml.XmlReader.Create(sr)), ECTGeometry)
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function


    ''' <summary>
    ''' This overload wraps the Sub below, catching any exception and returning it through the ByRef
    ''' argument.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName)
            SaveToFile = True
        Catch ex As Exception
            exception = ex
            SaveToFile = False
        End Try
    End Function


    ''' <summary>
    ''' CreateText overwrites an existing file; the line break that WriteLine adds after the XML
    ''' does no harm when the file is loaded again.
    ''' </summary>
    Public Overridable Sub SaveToFile(ByVal fileName As String)
        Dim sw As StreamWriter = Nothing
        Try
            Dim xml As String = Serialize()
            Dim fileInf As FileInfo = New FileInfo(fileName)
            sw = fileInf.CreateText()
            sw.WriteLine(xml)
            sw.Close()
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Sub


    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometry, ByRef exception As Exception) As Boolean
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


    Public Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As ECTGeometry) As Boolean
        Dim exception As Exception = Nothing
        LoadFromFile = LoadFromFile(fileName, obj, exception)
    End Function

    ''' <summary>
    ''' FileMode.Open throws when the file is missing; the file is closed before Deserialize runs,
    ''' so a parse error does not keep it open.
    ''' </summary>
    Public Shared Function LoadFromFile(ByVal fileName As String) As ECTGeometry
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim xmlStr As String = sr.ReadToEnd()
            sr.Close() : fs.Close()
            LoadFromFile = Deserialize(xmlStr)
        Finally
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' The clone is shallow and shares the three arrays: changing an element shows in both objects,
    ''' but an Add on one gives that object a new array, and the other keeps the old one.
    ''' </summary>
    Public Overridable Function Clone() As ECTGeometry
        Clone = CType(MemberwiseClone(), ECTGeometry)
    End Function


#End Region

#Region "Functions"

    ''' <summary>
    ''' Grows the array by one and puts the unit in the last slot: from Nothing it makes a
    ''' one-element array (UBound 0); with three units (UBound 2), ReDim Preserve copies them into a
    ''' new array of four and the unit goes to index 3. A Nothing argument is stored as it is.
    ''' </summary>
    Public Sub AddECTGeometryUnit(pECTGeometryUnit As ECTGeometryUnit)
        Dim ptemparray() As ECTGeometryUnit
        If ECTGeometryUnits Is Nothing Then
            ReDim ptemparray(0)
            ECTGeometryUnits = ptemparray
        Else
            ptemparray = ECTGeometryUnits
            ReDim Preserve ptemparray(UBound(ECTGeometryUnits) + 1)
            ECTGeometryUnits = ptemparray
        End If
        ECTGeometryUnits(UBound(ECTGeometryUnits)) = pECTGeometryUnit
    End Sub

    ''' <summary>
    ''' Grows the areas array in the same way as the units: every call copies the existing entries
    ''' into a new array one longer.
    ''' </summary>
    Public Sub AddECTGeometryArea(pECTGeometryArea As ECTGeometryArea)
        Dim ptemparray() As ECTGeometryArea
        If ECTGeometryAreas Is Nothing Then
            ReDim ptemparray(0)
            ECTGeometryAreas = ptemparray
        Else
            ptemparray = ECTGeometryAreas
            ReDim Preserve ptemparray(UBound(ECTGeometryAreas) + 1)
            ECTGeometryAreas = ptemparray
        End If
        ECTGeometryAreas(UBound(ECTGeometryAreas)) = pECTGeometryArea
    End Sub

    ''' <summary>
    ''' ReDim Preserve builds a new array, so any other reference to the old array, such as one held
    ''' by a Clone, does not see the added parameter.
    ''' </summary>
    Public Sub AddGenericParameter(pECTGenericGeometryParameter As ECTGeometryGenericParameter)
        Dim ptemparray() As ECTGeometryGenericParameter
        If GenericParameters Is Nothing Then
            ReDim ptemparray(0)
            GenericParameters = ptemparray
        Else
            ptemparray = GenericParameters
            ReDim Preserve ptemparray(UBound(GenericParameters) + 1)
            GenericParameters = ptemparray
        End If
        GenericParameters(UBound(GenericParameters)) = pECTGenericGeometryParameter
    End Sub

#End Region

    ''' <summary>
    ''' Every new instance, including those the serializer creates while loading, starts with one
    ''' unit named "Außen" with a fixed UniqueID, so ECTGeometryUnits is never Nothing right after
    ''' construction.
    ''' </summary>
    Public Sub New()
        Me.AddECTGeometryUnit(New ECTGeometryUnit() With {.Name = "Außen", .UniqueID = "ECTGEOMETRYUNIT_AUSSEN_UNIQUEID"})
    End Sub

End Class

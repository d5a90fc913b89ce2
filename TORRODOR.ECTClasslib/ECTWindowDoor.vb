' Models a window or door and turns its body settings into flat polygons, each tagged with a
' material ID and a thickness, for the frame, the glass panes and the window bars. The constructor
' builds the whole Addons tree and stamps the dates and ID. ConvertToReferenceWindow or direct
' edits then change Addons.Body, and UpdateRectangleBody must be called afterwards to rebuild
' Body.Materials from it. In direct input mode the frame width is first solved from the glass
' ratio by CalcOuterThicknessThroughFillingPercentage. One shared XmlSerializer carries the string
' and file round trips, while Clone copies the object in memory without it.
Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Serialization

Imports System.Windows.Threading
Imports TORRODOR.ECTClasslib.GlobalsMaterials
Imports TORRODOR.Utilities

<Serializable()> _
<ComClass(ECTWindowDoor.ClassId, ECTWindowDoor.InterfaceId, ECTWindowDoor.EventsId)> _
Public Class ECTWindowDoor

    ''' <summary>
    ''' Fixed COM identities for the class, its interface and its events; changing any of them gives
    ''' the type a new identity for COM clients already bound to it.
    ''' </summary>
    Public Const ClassId As String = "C0C6EBCA-DFE0-43E3-AD22-206E39E5D32F"
    Public Const InterfaceId As String = "608899CF-7609-482A-B0A1-EA6B25CE9567"
    Public Const EventsId As String = "18860D45-7A1A-4FED-9DE7-3EA4A5A0BB6F"

    ''' <summary>
    ''' Shared by every instance and filled on first use through Serializer.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
#Region "Methods / Functions"

    ' ******************************************************
    ' * SERIALIZING / DESERIALIZING / XML
    ' ******************************************************
    Private Shared ReadOnly Property Serializer() As XmlSerializer
        Get
            ' Built lazily because constructing an XmlSerializer for a type is costly; later calls
            ' reuse the same instance.
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(ECTWindowDoor))
            End If
            Return sSerializer
        End Get
    End Property

    Public Overridable Function Serialize() As String
        Dim stream As MemoryStream = Nothing
        Dim reader As StreamReader = Nothing

        Try
            stream = New MemoryStream()
            Serializer.Serialize(stream, Me)

            ' Writing left the position at the end of the stream; without this rewind ReadToEnd
            ' would return an empty string.
            stream.Seek(0, SeekOrigin.Begin)

            reader = New StreamReader(stream)
            Return reader.ReadToEnd()
        Finally
            If (Not (reader) Is Nothing) Then
                reader.Dispose()
            End If

            If (Not (stream) Is Nothing) Then
                stream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' On success obj holds the result and exception stays Nothing; on any failure obj is Nothing,
    ''' the exception is handed back and False is returned instead of throwing.
    ''' </summary>
    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoor, ByRef exception As System.Exception) As Boolean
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

    Public Overloads Shared Function Deserialize(ByVal xml As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoor) As Boolean
        ' Passing Nothing for the ByRef exception drops the captured error, so callers of this
        ' overload only see True or False.
        Return Deserialize(xml, obj, Nothing)
    End Function

    Public Overloads Shared Function Deserialize(ByVal xml As String) As TORRODOR.ECTClasslib.ECTWindowDoor
        Dim stream As StringReader = Nothing

        Try
            stream = New StringReader(xml)
            ' XmlSerializer creates the object through the public parameterless constructor and
            ' then sets members from the XML, so anything absent from the XML keeps the
            ' constructor's values, including a freshly generated UniqueID and the current dates.
            Return DirectCast(Serializer.Deserialize(System.Xml.XmlReader.Create(stream)), ECTWindowDoor)
        Finally
            If (Not (stream) Is Nothing) Then
                stream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as the Boolean Deserialize: a failure returns False and hands back the
    ''' exception.
    ''' </summary>
    Public Overridable Function SaveToFile(ByVal fileName As String, ByRef exception As System.Exception) As Boolean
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
        Dim streamWriter As StreamWriter = Nothing

        Try
            Dim xmlString = Serialize()
            Dim xmlFile = New System.IO.FileInfo(fileName)

            ' CreateText creates the file or overwrites an existing one, so an earlier save under
            ' the same name is replaced.
            streamWriter = xmlFile.CreateText()
            ' WriteLine adds a line break after the XML text.
            streamWriter.WriteLine(xmlString)
            streamWriter.Close()
        Finally
            If (Not (streamWriter) Is Nothing) Then
                streamWriter.Dispose()
            End If
        End Try
    End Sub

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoor, ByRef exception As System.Exception) As Boolean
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

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByRef obj As TORRODOR.ECTClasslib.ECTWindowDoor) As Boolean
        Return LoadFromFile(fileName, obj, Nothing)
    End Function

    Public Overloads Shared Function LoadFromFile(ByVal fileName As String) As TORRODOR.ECTClasslib.ECTWindowDoor
        Dim file As System.IO.FileStream = Nothing
        Dim sr As StreamReader = Nothing

        Try
            ' Opened read-only with FileMode.Open, so a missing file throws here; the Boolean
            ' overloads turn that into a False result.
            file = New System.IO.FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(file)
            Dim xmlString = sr.ReadToEnd()
            sr.Close()
            file.Close()

            Return Deserialize(xmlString)
        Finally
            If (Not (file) Is Nothing) Then
                file.Dispose()
            End If

            If (Not (sr) Is Nothing) Then
                sr.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Clone() As TORRODOR.ECTClasslib.ECTWindowDoor
        ' Shallow copy: the clone shares the same Addons object, and through it the same Body,
        ' Physics and Acustic, so editing body geometry on one copy changes the other too.
        Return DirectCast(Me.MemberwiseClone(), ECTWindowDoor)
    End Function


#End Region

#Region "Properties"
    ' ******************************************************
    ' * PROPERTIES
    ' ******************************************************
    Public Property WindowDoorType() As ENUMWindowDoorType
    Public Property ConstructionGroupUniqueID() As String
    Public Property Name() As String
    Public Property Info() As String
    Public Property UniqueID() As String
    Public Property DateChanged() As Date
    Public Property DateCreated() As Date
    Public Property Addons() As TORRODOR.ECTClasslib.ECTWindowDoorAddons
#End Region

#Region "Constructors and Destructors"

    ''' <summary>
    ''' Every part of Addons is created here, so UpdateRectangleBody and ConvertToReferenceWindow
    ''' can reach Addons.Body on a new instance without a null check.
    ''' </summary>
    Public Sub New()
        Addons = New ECTWindowDoorAddons()
        Addons.Body = New ECTWindowDoorAddonsBody()
        Addons.Physics = New ECTWindowDoorAddonsPhysics()
        Addons.Acustic = New ECTWindowDoorAddonsAcustic()

        ' Both dates take the same instant, so a new object reads as never changed.
        DateCreated = Now()
        DateChanged = DateCreated
        UniqueID = CreateUniqueID()
    End Sub

#End Region

#Region "Methods / Functions"
    ''' <summary>
    ''' Only sets the flag and fixed dimensions; Body.Materials still describes the old size until
    ''' UpdateRectangleBody is called.
    ''' </summary>
    Public Sub ConvertToReferenceWindow()
        Me.Addons.Body.IsReferenceWindow = True
        Me.Addons.Body.Width = 1.23
        Me.Addons.Body.Height = 1.48
    End Sub


    ''' <summary>
    ''' Builds polygons in a plane with the origin at one outer corner, x along the width d and y
    ''' along the height k. Output order is four frame pieces, then panes row by row, then
    ''' horizontal bars, then vertical bar segments; with b horizontal and c vertical bars that is 4
    ''' + (b+1)(c+1) + b + c(b+1) polygons, for example 11 when b = c = 1.
    ''' </summary>
    Public Sub UpdateRectangleBody()

        ' Neue Materials erzeugen
        Me.Addons.Body.Materials = Nothing

        ' A Single equal to Nothing is zero, so a zero width or height skips all geometry and
        ' leaves Materials as Nothing after the reset above.
        If Not Me.Addons.Body.Width() = Nothing And Not Me.Addons.Body.Height = Nothing Then
            Dim frameThickness As Single
            Dim FrameWidth As Single
            Dim b As Single
            Dim c As Single
            Dim StegB As Single
            Dim StegH As Single
            Dim windowbarThickness As Single
            Dim glasthickness As Single


            ' ConstVariablen des Objektes definieren
            Dim d As Single = Me.Addons.Body.Width() ' Breite

            Dim k As Single = Me.Addons.Body.Height() ' Höhe

            If Me.Addons.Body.InputType = ENUMInputType.Direkt Then
                ' Overwrites the stored FrameWidth with the width that gives the requested glass
                ' ratio; the solver treats both sides alike, so passing height before width does
                ' not change the result.
                Me.Addons.Body.FrameWidth = CalcOuterThicknessThroughFillingPercentage(Me.Addons.Body.Height, Me.Addons.Body.Width, Me.Addons.Body.Glasratio)
            End If

            FrameWidth = Me.Addons.Body.FrameWidth
            frameThickness = Me.Addons.Body.FrameThickness
            c = Me.Addons.Body.VerticalWindowbarCount
            b = Me.Addons.Body.HorizontalWindowbarCount
            StegB = Me.Addons.Body.VerticalWindowbarWidth
            StegH = Me.Addons.Body.HorizontalWindowbarWidth
            windowbarThickness = Me.Addons.Body.WindowbarThickness
            glasthickness = Me.Addons.Body.GlasThickness


            ' Inner opening between the frame pieces, bars included. Example: d = 1.2 and
            ' FrameWidth = 0.1 give Width3 = 1.0.
            Dim Width3 As Single = d - 2 * FrameWidth ' inkl. Steg
            Dim Height3 As Single = k - 2 * FrameWidth ' inkl. Steg
            ' The space left after c vertical bars is shared by c + 1 equal pane columns; with c =
            ' 1 and StegB = 0.02 in the example, glasWidth = (1.0 - 0.02) / 2 = 0.49. With no bars
            ' one pane spans the whole opening.
            Dim glasWidth As Single = (Width3 - c * StegB) / (c + 1)
            Dim glasHeight As Single = (Height3 - b * StegH) / (b + 1)


            Dim myIndexColl As Integer
            Dim myIndexRows As Integer
            Dim myCellCount As Integer
            Dim myStart As Single
            Dim myHeigth As Single
            Dim myWidth As Single


            Dim myMaterial As ECTWindowDoorAddonsBodyMaterial

            ' FRAME BEGIN
            If (Not Me.Addons.Body.FrameMaterialUniqueID = "" Or Me.Addons.Body.InputType = ENUMInputType.Direkt) And Not FrameWidth = 0 Then
                ' Four trapezoids, each joining two outer corners to the matching inner corners
                ' inset by FrameWidth, so neighbouring pieces meet on the corner diagonals without
                ' overlapping.
                myMaterial = New ECTWindowDoorAddonsBodyMaterial()
                myMaterial.Thickness = frameThickness
                myMaterial.MaterialUniqueID = Me.Addons.Body.FrameMaterialUniqueID
                myMaterial.AddPolygonPoint(0, 0)
                myMaterial.AddPolygonPoint(0 + FrameWidth, 0 + FrameWidth)
                myMaterial.AddPolygonPoint(d - FrameWidth, 0 + FrameWidth)
                myMaterial.AddPolygonPoint(d, 0)
                Me.Addons.Body.AddMaterial(myMaterial)

                myMaterial = New ECTWindowDoorAddonsBodyMaterial()
                myMaterial.Thickness = frameThickness
                myMaterial.MaterialUniqueID = Me.Addons.Body.FrameMaterialUniqueID
                myMaterial.AddPolygonPoint(0 + FrameWidth, k - FrameWidth)
                myMaterial.AddPolygonPoint(0 + FrameWidth, 0 + FrameWidth)
                myMaterial.AddPolygonPoint(0, 0)
                myMaterial.AddPolygonPoint(0, k)
                Me.Addons.Body.AddMaterial(myMaterial)

                myMaterial = New ECTWindowDoorAddonsBodyMaterial()
                myMaterial.Thickness = frameThickness
                myMaterial.MaterialUniqueID = Me.Addons.Body.FrameMaterialUniqueID
                myMaterial.AddPolygonPoint(0, k)
                myMaterial.AddPolygonPoint(0 + FrameWidth, k - FrameWidth)
                myMaterial.AddPolygonPoint(d - FrameWidth, k - FrameWidth)
                myMaterial.AddPolygonPoint(d, k)
                Me.Addons.Body.AddMaterial(myMaterial)

                myMaterial = New ECTWindowDoorAddonsBodyMaterial()
                myMaterial.Thickness = frameThickness
                myMaterial.MaterialUniqueID = Me.Addons.Body.FrameMaterialUniqueID
                myMaterial.AddPolygonPoint(d, k)
                myMaterial.AddPolygonPoint(d - FrameWidth, k - FrameWidth)
                myMaterial.AddPolygonPoint(d - FrameWidth, 0 + FrameWidth)
                myMaterial.AddPolygonPoint(d, 0)
                Me.Addons.Body.AddMaterial(myMaterial)
            End If
            ' FRAME END


            ' GLAS BEGIN
            If Not Me.Addons.Body.GlasMaterialUniqueID = "" Or Me.Addons.Body.InputType = ENUMInputType.Direkt Then
                ' Panes start at the inner corner (FrameWidth, FrameWidth) and step by pane size
                ' plus bar width; in the example the columns start at x = 0.1 and 0.61 and the
                ' last ends at 1.1, which is d - FrameWidth.
                myHeigth = FrameWidth
                ' CInt rounds the Single bar counts; zero bars gives a single row or column.
                For myIndexRows = 1 To CInt(b + 1)
                    myWidth = FrameWidth
                    For myIndexColl = 1 To CInt(c + 1)
                        myMaterial = New ECTWindowDoorAddonsBodyMaterial()
                        myMaterial.Thickness = glasthickness
                        myMaterial.MaterialUniqueID = Me.Addons.Body.GlasMaterialUniqueID
                        myMaterial.AddPolygonPoint(myWidth, myHeigth)
                        myMaterial.AddPolygonPoint(myWidth + glasWidth, myHeigth)
                        myMaterial.AddPolygonPoint(myWidth + glasWidth, myHeigth + glasHeight)
                        myMaterial.AddPolygonPoint(myWidth, myHeigth + glasHeight)
                        Me.Addons.Body.AddMaterial(myMaterial)
                        myWidth = myWidth + glasWidth + StegB
                    Next
                    myHeigth = myHeigth + glasHeight + StegH
                Next
            End If
            ' GLAS END


            ' STEGE BEGIN
            If Not Me.Addons.Body.WindowbarMaterialUniqueID = "" Or Me.Addons.Body.InputType = ENUMInputType.Direkt Then
                myWidth = FrameWidth
                ' The first horizontal bar sits directly above the first row of panes.
                myHeigth = FrameWidth + glasHeight

                ' horizontale Stege
                For myIndexRows = 1 To CInt(b)
                    myMaterial = New ECTWindowDoorAddonsBodyMaterial()
                    myMaterial.Thickness = windowbarThickness
                    myMaterial.MaterialUniqueID = Me.Addons.Body.WindowbarMaterialUniqueID
                    myMaterial.AddPolygonPoint(myWidth, myHeigth)
                    ' Each horizontal bar crosses the whole inner width Width3 in one piece.
                    myMaterial.AddPolygonPoint(myWidth + Width3, myHeigth)
                    myMaterial.AddPolygonPoint(myWidth + Width3, myHeigth + StegH)
                    myMaterial.AddPolygonPoint(myWidth, myHeigth + StegH)

                    myHeigth = myHeigth + glasHeight + StegH
                    Me.Addons.Body.AddMaterial(myMaterial)
                Next

                ' vertikale Stege
                myWidth = FrameWidth + glasWidth
                ' Vertical bars are split into b + 1 segments, one per pane row, each only as tall
                ' as a pane, so they stop at the horizontal bars instead of crossing them and no
                ' area is covered twice.
                For myIndexColl = 1 To CInt(c)

                    myCellCount = CInt(b + 1)
                    myStart = FrameWidth
                    myHeigth = FrameWidth + glasHeight
                    For myIndexRows = 1 To myCellCount
                        myMaterial = New ECTWindowDoorAddonsBodyMaterial()
                        myMaterial.Thickness = windowbarThickness
                        myMaterial.MaterialUniqueID = Me.Addons.Body.WindowbarMaterialUniqueID
                        myMaterial.AddPolygonPoint(myWidth, myStart)
                        myMaterial.AddPolygonPoint(myWidth + StegB, myStart)
                        myMaterial.AddPolygonPoint(myWidth + StegB, myHeigth)
                        myMaterial.AddPolygonPoint(myWidth, myHeigth)

                        ' Both ends move on by one pane height plus one horizontal bar, to the
                        ' next row.
                        myStart = myStart + glasHeight + StegH
                        myHeigth = myHeigth + glasHeight + StegH
                        Me.Addons.Body.AddMaterial(myMaterial)
                    Next
                    myWidth = myWidth + glasWidth + StegB
                Next
            End If
            ' STEGE END

        End If

    End Sub





    ''' <summary>
    ''' Finds the frame width x that leaves the fraction pGlasanteil of the pL by pH rectangle open.
    ''' The frame area pL*pH - (pL - 2x)(pH - 2x) equals -4x^2 + (2pL + 2pH)x, so x is a root of
    ''' -4x^2 + (2pL + 2pH)x - AreaFrame = 0. A root counts only if it is positive and at most half
    ''' the shorter side; otherwise 0 is returned.
    ''' </summary>
    Private Function CalcOuterThicknessThroughFillingPercentage(ByVal pL As Single, ByVal pH As Single, ByVal pGlasanteil As Single) As Single
        ' Lage des gesuchten Eckpunkts für vorgegebenes Füllverhältnis berechnen
        ' -----------------------------------------------------------------------------------------
        ' a,b,c = Koeffizienten der quadratischen Gleichung
        Dim a, b, c As Single             ' Koeffizienten der quadratischen Funktion
        Dim AreaFrame, D As Single
        Dim pB As Single

        ' in pGlasanteil steckt der Bedarfswert
        AreaFrame = pL * pH * (1 - pGlasanteil)

        ' Upper limit for the width: beyond half the shorter side the frame pieces would cross.
        pB = System.Math.Min(pL, pH) / 2

        ' Koeffizienten für die quadratische Gleichung
        a = -4
        b = 2 * pL + 2 * pH
        c = -AreaFrame

        If a <> 0 Then
            Dim bDurchA As Single
            Dim cDurchA As Single
            Dim Diskriminante As Single

            ' Dividing by a gives the normalised form x^2 + p x + q = 0, solved by x = -p/2 plus
            ' or minus sqrt((p/2)^2 - q).
            bDurchA = b / a
            cDurchA = c / a

            Diskriminante = (bDurchA / 2) ^ 2 - cDurchA

            If Diskriminante >= 0 Then
                Dim x1Var As Single
                Dim x2Var As Single
                x1Var = -bDurchA / 2 + System.Math.Sqrt(Diskriminante)
                x2Var = -bDurchA / 2 - System.Math.Sqrt(Diskriminante)
                ' Example: pL = pH = 1 and ratio 0.64 give AreaFrame = 0.36, p = -1, q = 0.09,
                ' discriminant 0.16 and roots 0.9 and 0.1; 0.9 exceeds pB = 0.5, so 0.1 is used
                ' and the opening is 0.8 by 0.8. A ratio of 1 gives roots (pL+pH)/2 and 0, neither
                ' accepted, so D = 0.
                If x1Var > 0 And x1Var <= pB Then
                    D = x1Var
                ElseIf x2Var > 0 And x2Var <= pB Then
                    D = x2Var
                Else
                    D = 0     ' kein Rahmen
                End If
            Else
                ' A negative discriminant means no real frame width produces the requested frame
                ' area.
                D = 0
            End If
        Else
            D = 0
        End If

        CalcOuterThicknessThroughFillingPercentage = D
    End Function

#End Region

End Class

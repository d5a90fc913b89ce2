' Builds a textured, double-sided WPF 3D quad from four corner points.
' GetGeometryModel3DFromTetragon splits the quad into two triangles and measures the edges P1-P2
' and P1-P4. It passes those lengths with a texture name to gGlobalTexturesC.DecideTexture, which
' returns either a packed RGB number or a path. A numeric result becomes a solid color and any
' other text is loaded as an image.
Imports System.Windows.Media

Public Module Render3D

    Public Function GetGeometryModel3DFromTetragon(ByVal pP1 As Media3D.Point3D, ByVal pP2 As Media3D.Point3D, ByVal pP3 As Media3D.Point3D, ByVal pP4 As Media3D.Point3D, ByVal pTexturename As String, ByVal pTextures As gGlobalTexturesC, ByVal pTextureType As gGlobalTexturesC.gGlobalTextureTypeNUM, ByVal pTextureRot As gGlobalTexturesC.gGlobalTextureRotENUM) As Media3D.GeometryModel3D
        Dim model As New Media3D.GeometryModel3D()
        Dim geometry As New Media3D.MeshGeometry3D()
        geometry.Positions.Add(pP1)
        geometry.Positions.Add(pP2)
        geometry.Positions.Add(pP3)
        geometry.Positions.Add(pP4)

        ' The fan 0-1-2, 0-2-3 covers the quad only when P1 to P4 run consecutively around its
        ' edge.
        AddTriangle(geometry, 0, 1, 2)
        AddTriangle(geometry, 0, 2, 3)

        ' There is one coordinate per position, in the same order, so P1 maps to the image's
        ' top-left and P3 to its bottom-right, stretching one copy over the quad.
        geometry.TextureCoordinates.Add(New Windows.Point(0, 0))
        geometry.TextureCoordinates.Add(New Windows.Point(1, 0))
        geometry.TextureCoordinates.Add(New Windows.Point(1, 1))
        geometry.TextureCoordinates.Add(New Windows.Point(0, 1))

        Dim mWorkMaterial As Media3D.Material = New Media3D.DiffuseMaterial(New Windows.Media.SolidColorBrush(Windows.Media.Colors.Red))

        'call Texture Decision for textures not representable by MediaFile
        Dim mWorkTextureName As String
        mWorkTextureName = ""
        Dim mDistance, mDistanceH As Single
        ' For example, corners (0,0,0), (4,0,0), (4,2,0), (0,2,0) give width 4 and height 2, which
        ' DecideTexture compares as ratio 2.
        mDistanceH = CalculateDistance(pP1, pP2)
        mDistance = CalculateDistance(pP1, pP4)


        Dim mTextureRenderType As gGlobalTexturesC.gGlobalTextureRenderTypeENUM
        Dim mTextureWidth, mTextureHeight As Short
        pTextures.DecideTexture(pTexturename, pTextureType, pTextureRot, mDistanceH, mDistance, mWorkTextureName, mTextureRenderType, mTextureWidth, mTextureHeight)


        ' A numeric result is a color from a fill-with-color variant; anything else, including the
        ' legacy-folder path, is treated as an image URI.
        If Not IsNumeric(mWorkTextureName) Then
            Try
                Dim mImage As New Windows.Media.Imaging.BitmapImage
                mImage.BeginInit()
                mImage.UriSource = New Uri(mWorkTextureName)
                mImage.EndInit()
                mWorkMaterial = New Media3D.DiffuseMaterial(New Windows.Media.ImageBrush(mImage))
            Catch
                ' Any failure while building the URI or initializing the image gives a cyan
                ' surface instead of an exception.
                mWorkMaterial = New Media3D.DiffuseMaterial(New Windows.Media.SolidColorBrush(Windows.Media.Colors.Cyan))
            End Try
        Else
            Dim mColor As Long
            mColor = Val(mWorkTextureName)
            Dim mRed, mGreen, mBlue As Byte
            ' Red is the low byte, green the next and blue the third; for example, 65280 gives red
            ' 0, green 255, blue 0.
            mRed = mColor Mod 256
            mGreen = Int(mColor / 256) Mod 256
            mBlue = Int(mColor / 256 / 256) Mod 256
            mWorkMaterial = New Media3D.DiffuseMaterial(New Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(mRed, mGreen, mBlue)))
        End If

        model.Geometry = geometry
        model.Material = mWorkMaterial
        ' Using the same material for back faces keeps the quad visible from either side, whatever
        ' the winding.
        model.BackMaterial = mWorkMaterial

        Return model
    End Function


    ''' <summary>
    ''' Appends one triangle's three indices and one normal per index; the normal is computed from
    ''' the mesh's first three positions.
    ''' </summary>
    Private Sub AddTriangle(ByVal pMeshGeometry3D As Media3D.MeshGeometry3D, ByVal p1Idx As Integer, ByVal p2Idx As Integer, ByVal p3Idx As Integer)
        pMeshGeometry3D.TriangleIndices.Add(p1Idx)
        pMeshGeometry3D.TriangleIndices.Add(p2Idx)
        pMeshGeometry3D.TriangleIndices.Add(p3Idx)

        Dim normal As Media3D.Vector3D = CalculateNormal(pMeshGeometry3D.Positions(0), pMeshGeometry3D.Positions(1), pMeshGeometry3D.Positions(2))
        pMeshGeometry3D.Normals.Add(normal)
        pMeshGeometry3D.Normals.Add(normal)
        pMeshGeometry3D.Normals.Add(normal)
    End Sub

#Region "HelperFunctions"

    ''' <summary>
    ''' Berechnet den Normalen-Vector eines Dreiecks
    ''' </summary>
    ''' <param name="p0">Punkt 1</param>
    ''' <param name="p1">Punkt 2</param>
    ''' <param name="p2">Punkt 3</param>
    ''' <returns>Normalen-Vector</returns>
    Private Function CalculateNormal(ByVal p0 As Media3D.Point3D, ByVal p1 As Media3D.Point3D, ByVal p2 As Media3D.Point3D) As Media3D.Vector3D
        ' Returns the cross product of edges p0→p1 and p1→p2, not normalized; for example,
        ' (0,0,0), (1,0,0), (1,1,0) give (0,0,1).
        Dim v0 As New Media3D.Vector3D(p1.X - p0.X, p1.Y - p0.Y, p1.Z - p0.Z)
        Dim v1 As New Media3D.Vector3D(p2.X - p1.X, p2.Y - p1.Y, p2.Z - p1.Z)
        Return Media3D.Vector3D.CrossProduct(v0, v1)
    End Function

    Private Function CalculateDistance(ByVal p0 As Media3D.Point3D, ByVal p1 As Media3D.Point3D) As Single
        Dim mX, mY, mZ As Single
        mX = p0.X - p1.X
        mY = p0.Y - p1.Y
        mZ = p0.Z - p1.Z
        ' Euclidean length, computed in Single precision.
        Return (Math.Sqrt(mX * mX + mY * mY + mZ * mZ))
    End Function

#End Region
End Module

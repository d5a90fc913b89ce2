' Loads named texture definitions from .TEX INI files and picks, for a surface of given size,
' which image file or fill color to draw. The constructor scans the configured folder once. Each
' file is parsed by gGlobalTextureC.LoadFromProfile into a list of variants with proportions,
' render type, view type and rotation, and stored under its upper-case name. DecideTexture looks
' names up case-insensitively and lets the texture choose the variant whose proportions best fit
' the surface; unknown names fall back to a file of that name in the legacy subfolder. The INI
' reader is written in managed code and rereads the file for every key.
Imports System.IO.File
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO

Public Class gGlobalTexturesC

    ''' <summary>
    ''' Keys are upper-case texture names, so every lookup must upper-case its name too.
    ''' </summary>
    Private textures As New Dictionary(Of String, gGlobalTextureC)
    ''' <summary>
    ''' The public DecideTexture appends the requested texture name to this path when the name is
    ''' not in the dictionary.
    ''' </summary>
    Private legacyTexturesPath As String

    Sub New(ByVal pGlobals As ECTClasslibGlobals)
        ' Without a texture path the dictionary stays empty and every lookup takes the legacy
        ' branch.
        If pGlobals.DefinedPaths("$$TEXTUREPATH$$") <> "" Then 'global textures are enabled
            Dim mFile As String
            Dim mNewtexture As gGlobalTextureC
            'check if there are local Textures only textures
            For Each mFile In Directory.GetFiles(pGlobals.DefinedPaths("$$TEXTUREPATH$$"))
                ' The extension check ignores case; other files are skipped, and
                ' Directory.GetFiles does not search subfolders.
                If Right(mFile.ToUpper, 4) = ".TEX" Then
                    'read this file and add Content
                    mNewtexture = New gGlobalTextureC
                    mNewtexture.LoadFromProfile(mFile, pGlobals)
                    ' A file whose Version is not 1 leaves TextureName as Nothing and is skipped.
                    ' On a duplicate name the first file read is kept.
                    If mNewtexture.TextureName IsNot Nothing AndAlso Not textures.ContainsKey(mNewtexture.TextureName.ToUpper) Then
                        textures.Add(mNewtexture.TextureName.ToUpper, mNewtexture)
                    End If
                End If
            Next
            legacyTexturesPath = pGlobals.DefinedPaths("$$TEXTUREPATH$$") & "\legacy"
        End If
    End Sub

    ''' <summary>
    ''' One named texture: its name, display name and the variants read from the file's numbered
    ''' sections.
    ''' </summary>
    Private Class gGlobalTextureC

        Private TextureTypes As New List(Of gGlobalTextureType)

        ''' <summary>
        ''' One variant. PropX and PropY serve as the aspect ratio when choosing a variant and are
        ''' also returned to the caller as width and height.
        ''' </summary>
        Private Class gGlobalTextureType
            Public PropX As Single
            Public PropY As Single
            Public TextureRenderType As gGlobalTextureRenderTypeENUM
            Public TextureType As gGlobalTextureTypeNUM
            Public TextureFile As String
            Public TextureRot As gGlobalTextureRotENUM
            Public TextureColor As Integer
            Public Sub New(ByVal pPropX As Single, ByVal pPropY As Single, ByVal pTextureRenderType As gGlobalTextureRenderTypeENUM, ByVal pTextureType As gGlobalTextureTypeNUM, ByVal pTextureFile As String, ByVal pTextureRot As gGlobalTextureRotENUM, ByVal pTextureColor As Integer)
                PropX = pPropX
                PropY = pPropY
                TextureRenderType = pTextureRenderType
                TextureType = pTextureType
                TextureFile = pTextureFile
                TextureRot = pTextureRot
                TextureColor = pTextureColor
            End Sub
        End Class
        Public TextureName As String
        Public DisplayName As String

        ''' <summary>
        ''' Only files whose System section holds Version 1 are read.
        ''' </summary>
        Private Const TextureINI_VERSION As Short = 1

        ''' <summary>
        ''' Reads one key of one section of an INI file (names ignore case; the first match wins) into
        ''' the start of lpReturnedString, at most nSize - 1 characters, and returns how many it wrote.
        ''' </summary>
        Private Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
            Dim mSection As String = ""
            Dim mValue As String = lpDefault
            ' The whole file is read again for every key, so loading one texture costs one full
            ' read per value.
            For Each mLine As String In File.ReadAllLines(lpFileName, Text.Encoding.Default)
                mLine = mLine.Trim()
                If mLine.StartsWith("[") And mLine.EndsWith("]") Then
                    mSection = mLine.Substring(1, mLine.Length - 2).Trim()
                ElseIf mLine.Contains("=") AndAlso String.Compare(mSection, lpApplicationName, True) = 0 AndAlso String.Compare(mLine.Substring(0, mLine.IndexOf("=")).Trim(), lpKeyName, True) = 0 Then
                    ' The value is everything after the first "=", so a value may itself contain
                    ' "=".
                    mValue = mLine.Substring(mLine.IndexOf("=") + 1).Trim()
                    Exit For
                End If
            Next
            ' With the 1024-space buffers the callers pass, values longer than 1023 characters are
            ' cut.
            mValue = Left(mValue, nSize - 1)
            ' The value overwrites the start of the caller's buffer and the rest of the old buffer
            ' stays, which is why every caller cuts the result to the returned length.
            lpReturnedString = mValue & Mid(lpReturnedString, Len(mValue) + 1)
            Return Len(mValue)
        End Function

        Public Sub LoadFromProfile(ByVal pTextureFile As String, ByVal pGlobals As ECTClasslibGlobals)
            Dim i As Short
            Dim ItemValue As String = ""
            ' The length of this buffer is what each read passes as nSize.
            ItemValue = Space$(1024)
            Dim mTextureColor As Integer
            Dim mPropX As Single
            Dim mPropY As Single
            Dim mTextureFile As String
            Dim mEntryRenderType As gGlobalTextureRenderTypeENUM
            Dim mEntryRot As gGlobalTextureRotENUM
            Dim mEntryType As gGlobalTextureTypeNUM
            Dim ItemLen As Integer

            Dim ItemHeaderName As String
            Dim ItemName As String
            Dim ItemDefault As String
            ItemName = "Version"
            ItemDefault = ""
            ItemLen = GetPrivateProfileString("System", ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)

            ItemHeaderName = ""
            mTextureFile = ""
            ' Val gives 0 for a missing or non-numeric version, so such files load nothing.
            If Val(Left(ItemValue, ItemLen)) = TextureINI_VERSION Then
                'check our version

                ItemName = "Name"
                ItemDefault = ""
                ItemLen = GetPrivateProfileString("System", ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)
                TextureName = Left(Trim(ItemValue), ItemLen)

                ItemValue = Space$(1024)
                ItemName = "DisplayName"
                ItemDefault = ""
                ItemLen = GetPrivateProfileString("System", ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)
                DisplayName = Left(Trim(ItemValue), ItemLen)

                i = 1
                ' Sections "Texture 1", "Texture 2" and so on are read until one lacks
                ' TextureRenderType, so a gap in the numbering hides every later section.
                Do ' read sections until we find no more
                    ' Str$ puts a leading space before positive numbers; Trim removes it so the
                    ' header reads "Texture 1".
                    ItemHeaderName = "Texture " & Trim(Str$(i))
                    ItemValue = Space$(1024)
                    ItemName = "TextureRenderType"
                    ItemDefault = ""
                    ItemLen = GetPrivateProfileString(ItemHeaderName, ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)
                    ItemValue = Left$(Trim(ItemValue), ItemLen)
                    If ItemValue = "" Then
                        'no more textures
                        Exit Do
                    End If
                    ' The file stores the enum's number; for example, 6 selects fill-with-color.
                    ' Val turns non-numeric text into 0, which matches no member.
                    mEntryRenderType = Val(ItemValue)
                    If mEntryRenderType = gGlobalTextureRenderTypeENUM.gGlobalTextureRenderTypFillWithColor Then
                        'we paint a color in this texture
                        ItemValue = Space$(1024)
                        ItemName = "TextureColor"
                        ItemDefault = ""
                        ItemLen = GetPrivateProfileString(ItemHeaderName, ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)
                        ' The color is packed RGB with red in the low byte, as Render3D unpacks
                        ' it.
                        mTextureColor = Val(Left(Trim(ItemValue), ItemLen))
                    Else
                        'unimportant
                        mTextureColor = 0
                    End If

                    ItemValue = Space$(1024)
                    ItemName = "TextureFile"
                    ItemDefault = ""
                    ItemLen = GetPrivateProfileString(ItemHeaderName, ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)
                    mTextureFile = Left(Trim(ItemValue), ItemLen)
                    mTextureFile = pGlobals.ExtractPath(mTextureFile)

                    ItemValue = Space$(1024)
                    ItemName = "propx"
                    ItemDefault = ""
                    ItemLen = GetPrivateProfileString(ItemHeaderName, ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)
                    mPropX = Val(Left(Trim(ItemValue), ItemLen))

                    ItemValue = Space$(1024)
                    ItemName = "propy"
                    ItemDefault = ""
                    ItemLen = GetPrivateProfileString(ItemHeaderName, ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)
                    mPropY = Val(Left(Trim(ItemValue), ItemLen))

                    ItemValue = Space$(1024)
                    ItemName = "Rot"
                    ItemDefault = ""
                    ItemLen = GetPrivateProfileString(ItemHeaderName, ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)
                    ' A missing or unknown rotation defaults to universal, which matches any
                    ' requested rotation.
                    mEntryRot = gGlobalTextureRotENUM.gGlobalTextureRotUNI
                    Select Case UCase(Left$(Trim(ItemValue), ItemLen))
                        Case "H"
                            mEntryRot = gGlobalTextureRotENUM.gGlobalTextureRotH
                        Case "V"
                            mEntryRot = gGlobalTextureRotENUM.gGlobalTextureRotV
                        Case "UNI"
                            mEntryRot = gGlobalTextureRotENUM.gGlobalTextureRotUNI
                    End Select

                    ' The buffer is not refilled here; leftover Rot text stays in it, and cutting
                    ' to ItemLen keeps only the new value.
                    ItemName = "TextureType"
                    ItemDefault = ""
                    ItemLen = GetPrivateProfileString(ItemHeaderName, ItemName, ItemDefault, ItemValue, Len(ItemValue), pTextureFile)
                    ' A missing or unknown type defaults to the schema view.
                    mEntryType = gGlobalTextureTypeNUM.gGlobalTextureTypSchema
                    Select Case UCase(Left$(Trim(ItemValue), ItemLen))
                        Case "SCHEMA"
                            mEntryType = gGlobalTextureTypeNUM.gGlobalTextureTypSchema
                        Case "3D_FRONT"
                            mEntryType = gGlobalTextureTypeNUM.gGlobalTextureTyp3D_front
                        Case "3D_TOP"
                            mEntryType = gGlobalTextureTypeNUM.gGlobalTextureTyp3D_Top
                        Case "3D_SIDE"
                            mEntryType = gGlobalTextureTypeNUM.gGlobalTextureTyp3D_side
                    End Select

                    ' Variants keep file order, which decides ties in DecideTexture.
                    TextureTypes.Add(New gGlobalTextureType(mPropX, mPropY, mEntryRenderType, mEntryType, mTextureFile, mEntryRot, mTextureColor))
                    i = i + 1
                Loop
            End If
        End Sub

        ''' <summary>
        ''' Picks the variant of the requested type whose rotation is UNI or equal to the requested
        ''' one and whose proportion ratio is closest to the surface ratio. When no variant matches,
        ''' the out values are left as they are.
        ''' </summary>
        Public Sub DecideTexture(ByVal pInTextureType As gGlobalTextureTypeNUM, ByVal pInTextureRot As gGlobalTextureRotENUM, ByVal pInWidth As Single, ByVal pInHeight As Single, ByRef pOutMusterFile As String, ByRef pOutTextureRenderType As gGlobalTextureRenderTypeENUM, ByRef pOutTextureWidth As Short, ByRef pOutTextureHeight As Short)

            Dim mHeight As Single
            ' A zero height is replaced by 1 so the ratio below cannot divide by zero; the ratio
            ' then equals the width.
            If pInHeight = 0 Then
                mHeight = 1
            Else
                mHeight = pInHeight
            End If

            Dim mFoundTextureType As gGlobalTextureType = Nothing
            Dim mFoundDiff As Single = Single.MaxValue
            For Each mTextureType In TextureTypes
                If (mTextureType.TextureRot = gGlobalTextureRotENUM.gGlobalTextureRotUNI Or mTextureType.TextureRot = pInTextureRot) And mTextureType.TextureType = pInTextureType Then
                    'this is a texture of this type in a matching direction, next check is for the width/height relation
                    Dim mDiffThis, mDiffThisAbs, mDiffCurrent As Single
                    ' This is the surface ratio width/height, except that a ResizeyPatternCropx
                    ' variant uses its PropX as the width and a ResizeXPatternCropY variant uses
                    ' its PropY as the height. For example, a 4×2 surface against normal 1:1 and
                    ' 2:1 variants gives differences 1 and 0, so 2:1 wins.
                    mDiffThis = IIf(mTextureType.TextureRenderType = gGlobalTextureRenderTypeENUM.gGlobalTextureRenderTypResizeyPatternCropx, _
                                   mTextureType.PropX, _
                                   pInWidth) / _
                                IIf(mTextureType.TextureRenderType = gGlobalTextureRenderTypeENUM.gGlobalTextureRenderTypResizeXPatternCropY, _
                                   mTextureType.PropY, _
                                   mHeight)
                    mDiffCurrent = mTextureType.PropX / _
                                   mTextureType.PropY
                    mDiffThisAbs = Math.Abs(mDiffThis - mDiffCurrent)
                    ' The comparison is strict, so of equally close variants the earlier one is
                    ' kept.
                    If mDiffThisAbs < mFoundDiff Then
                        mFoundTextureType = mTextureType
                        mFoundDiff = mDiffThisAbs
                    End If
                End If
            Next
            If mFoundTextureType Is Nothing Then Exit Sub
            pOutTextureRenderType = mFoundTextureType.TextureRenderType
            If pOutTextureRenderType = gGlobalTextureRenderTypeENUM.gGlobalTextureRenderTypFillWithColor Then
                ' The color integer becomes its decimal text, which Render3D recognizes as numeric
                ' and unpacks.
                pOutMusterFile = mFoundTextureType.TextureColor
            Else
                pOutMusterFile = mFoundTextureType.TextureFile
            End If
            ' The Single proportions are converted to Short, rounding any fraction.
            pOutTextureWidth = mFoundTextureType.PropX
            pOutTextureHeight = mFoundTextureType.PropY

        End Sub
    End Class

    Public Enum gGlobalTextureTypeNUM
        gGlobalTextureTypSchema = 1
        gGlobalTextureTyp3D_front = 2
        gGlobalTextureTyp3D_Top = 3
        gGlobalTextureTyp3D_side = 4
    End Enum

    Public Enum gGlobalTextureRotENUM
        gGlobalTextureRotUNI = 1 'Universell
        gGlobalTextureRotV = 2 'Vertikal
        gGlobalTextureRotH = 3 'Horizontal
    End Enum

    ''' <summary>
    ''' These numbers are read directly from TextureRenderType entries in .TEX files, so existing
    ''' files depend on them.
    ''' </summary>
    Public Enum gGlobalTextureRenderTypeENUM
        gGlobalTextureRenderTypNormal = 1
        gGlobalTextureRenderTypResize = 2
        gGlobalTextureRenderTypPatternCrop = 3
        gGlobalTextureRenderTypResizeXPatternCropY = 4
        gGlobalTextureRenderTypResizeyPatternCropx = 5
        gGlobalTextureRenderTypFillWithColor = 6
        gGlobalTextureRenderTypDefault = 7
    End Enum

    ''' <summary>
    ''' Resolves a texture name to a file or color for a surface of pInWidth by pInHeight.
    ''' </summary>
    Public Sub DecideTexture(ByVal pTextureName As String, ByVal pInTextureType As gGlobalTextureTypeNUM, ByVal pInTextureRot As gGlobalTextureRotENUM, ByVal pInWidth As Single, ByVal pInHeight As Single, ByRef pOutMusterFile As String, ByRef pOutTextureRenderType As gGlobalTextureRenderTypeENUM, ByRef pOutTextureWidth As Short, ByRef pOutTextureHeight As Short)
        'make Textures case Insensitive ... all keys to Upper
        Dim mTexture As gGlobalTextureC = Nothing
        Try
            ' A missing key or a Nothing name throws here; the exception is swallowed, leaving
            ' mTexture Nothing so the legacy branch runs.
            mTexture = textures(pTextureName.ToUpper)
        Catch
        End Try

        If Not mTexture Is Nothing Then
            mTexture.DecideTexture(pInTextureType, pInTextureRot, pInWidth, pInHeight, pOutMusterFile, pOutTextureRenderType, pOutTextureWidth, pOutTextureHeight)
        Else
            '2nd: use a legacy Texture File
            pOutTextureRenderType = gGlobalTextureRenderTypeENUM.gGlobalTextureRenderTypFillWithColor
            ' Width and height outputs stay untouched here; Render3D receives this non-numeric
            ' path and loads it as an image.
            pOutMusterFile = legacyTexturesPath & "\" & pTextureName
        End If
    End Sub


End Class

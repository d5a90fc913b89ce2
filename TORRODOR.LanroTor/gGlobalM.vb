Public Module gGlobalM
    ''' <summary>
    ''' Built once, on the first call of ExtractSpecialCharakters, and kept for the life of the
    ''' process. Every caller shares it.
    ''' </summary>
    Private gGlobalSonderzeichenCont As Dictionary(Of String, String)

    ''' <summary>
    ''' Debug class
    ''' </summary>
    Public debugC As New gGlobalDebugC

    ' Hilfsfunktionen für die Code Generierung
    ''' <summary>
    ''' create a new unique id
    ''' </summary>
    ''' <returns>unique id</returns>
    Public Function CreateUniqueID() As String
        ' The GUID alone makes the value unique. The appended time uses the current culture's date
        ' format, so its length and layout vary by machine.
        CreateUniqueID = Guid.NewGuid.ToString & " " & Now()
    End Function


    Public Function vb_val(str1 As String, Optional ByRef pDataType As VariantType = VariantType.Single) As Object
        Dim sTmp As String
        Dim bIsMinus As Boolean
        Dim resCur As VariantType = VariantType.Short

        Dim nVal1 As Short = 0
        Dim lVal2 As Integer = 0
        Dim rVal3 As Single = 0.0F
        Dim dblVal7 As Double = 0.0R
        Dim byteVal8 As Byte = 0
        Dim vRetAny As Object


        ' Conversion overflows jump to Err1, which returns the nearest limit instead of throwing.
        ' One example is a rounded value outside the target range.
        On Error GoTo Err1

        Select Case pDataType
            Case VariantType.Short
                resCur = VariantType.Short
                Dim cString As Single = SafeCSng(str1, True)
                ' SafeCSng returns Single.MaxValue as its not-numeric marker. Text that is not a
                ' number therefore returns Nothing rather than a limit.
                If cString = Single.MaxValue Then Exit Function
                ' Math.Round rounds halves to even, so "2.5" gives 2 and "3.5" gives 4. 40000 does
                ' not fit in Short and goes to Err1.
                nVal1 = Math.Round(cString)
                vRetAny = nVal1
            Case VariantType.Integer
                resCur = VariantType.Integer
                Dim cString As Double = SafeCDbl(str1, True)
                If cString = Double.MaxValue Then Exit Function
                lVal2 = Math.Round(cString)
                vRetAny = lVal2
            Case VariantType.Single
                resCur = VariantType.Single
                Dim cString As Single = SafeCSng(str1, True)
                If cString = Single.MaxValue Then Exit Function
                rVal3 = cString
                vRetAny = rVal3
            Case VariantType.Double
                resCur = VariantType.Double
                Dim cString As Double = SafeCDbl(str1, True)
                If cString = Double.MaxValue Then Exit Function
                dblVal7 = cString
                vRetAny = dblVal7
            Case VariantType.Byte
                resCur = VariantType.Byte
                Dim cString As Single = SafeCSng(str1, True)
                If cString = Single.MaxValue Then Exit Function
                ' "300" does not fit in Byte and ends as 255 in Err1, while "-5" ends as 0.
                byteVal8 = Math.Round(cString)
                vRetAny = byteVal8
            Case Else
                resCur = VariantType.Single
                Dim cString As Single = SafeCSng(str1, True)
                If cString = Single.MaxValue Then Exit Function
                rVal3 = cString
                vRetAny = rVal3
        End Select

        On Error GoTo 0
        vb_val = vRetAny
        Exit Function


        ' bei ungültiger Umwandlung alles oder nichts
Err1:

        sTmp = ""
        ' Nothing input also lands here, because CorrectDecimalSepInString throws on it. Having no
        ' minus sign, it gets the upper limit.
        sTmp = Trim(str1)

        If Len(sTmp) > 0 Then
            ' Only a leading minus sign after trimming picks the lower limit. A trailing minus
            ' counts as positive.
            bIsMinus = (Left(sTmp, 1) = ("-"))
        Else
            bIsMinus = False
        End If
        Select Case resCur
            Case VariantType.Short
                If bIsMinus Then
                    vb_val = Short.MinValue
                Else
                    vb_val = Short.MaxValue
                End If
            Case VariantType.Integer
                If bIsMinus Then
                    vb_val = Int32.MinValue
                Else
                    vb_val = Int32.MaxValue
                End If
            Case VariantType.Single
                If bIsMinus Then
                    vb_val = Single.MinValue
                Else
                    vb_val = Single.MaxValue
                End If
            Case VariantType.Double
                If bIsMinus Then
                    vb_val = Double.MinValue
                Else
                    vb_val = Double.MaxValue
                End If
            Case VariantType.Byte
                If bIsMinus Then
                    vb_val = Byte.MinValue
                Else
                    vb_val = Byte.MaxValue
                End If
            Case Else
                vb_val = vRetAny
        End Select
    End Function

    ''' <summary>
    ''' Safe convert function without Exception
    ''' </summary>
    ''' <param name="sValue">Value with .(Decimal) or ,(Komma), both decimal separator is accepted</param>
    ''' <param name="bReturnHigh">Default False (returns 0.00), if True returns Double.MaxValue instead of 0.00 in case of conversion error</param>
    ''' <returns>Safe double conversion</returns>
    Private Function SafeCDbl(sValue As String, Optional bReturnHigh As Boolean = False) As Double
        Dim s2 As String
        s2 = CorrectDecimalSepInString(sValue)

        If sValue = "" Then Return 0.0

        If Not IsNumeric(s2) Then
            If bReturnHigh Then
                Return Double.MaxValue
            Else
                Return 0.0
            End If
        End If

        Return CDbl(s2)
    End Function

    ''' <summary>
    ''' Safe convert function without Exception
    ''' </summary>
    ''' <param name="sValue">Value with .(Decimal) or ,(Komma), both decimal separator is accepted</param>
    ''' <param name="bReturnHigh">Default False (returns 0.00), if True returns Single.MaxValue instead of 0.00 in case of conversion error</param>
    ''' <returns>Safe single conversion</returns>
    Private Function SafeCSng(sValue As String, Optional bReturnHigh As Boolean = False) As Single
        Dim s2 As String
        s2 = CorrectDecimalSepInString(sValue)

        ' The test uses the untrimmed input. "" returns 0, but text of only spaces trims to an
        ' empty string, fails IsNumeric and gets the high marker.
        If sValue = "" Then Return 0.0F

        If Not IsNumeric(s2) Then
            If bReturnHigh Then
                Return Single.MaxValue
            Else
                Return 0.0F
            End If
        End If

        ' CSng parses with the current culture, which is why both separators were first turned
        ' into that culture's decimal separator.
        Return CSng(s2)
    End Function

    ''' <summary>
    ''' correct the decimal separator
    ''' </summary>
    ''' <param name="pString">input string</param>
    ''' <returns>string with corrected separator</returns>
    Private Function CorrectDecimalSepInString(pString As String) As String
        Dim ci As Globalization.CultureInfo
        Dim sDecSep As String
        Dim sretStr As String

        ci = Globalization.CultureInfo.CurrentCulture
        ' Only the first character is taken, so a longer culture separator is cut to one
        ' character.
        sDecSep = ci.NumberFormat.NumberDecimalSeparator(0)

        ' Clone is called on pString, so Nothing input throws here.
        sretStr = Trim(CStr(pString.Clone))
        ' In a comma culture, "1.234,5" becomes "1,234,5" and then "1234,5". In a dot culture it
        ' ends as "1234.5". A lone separator is always taken as decimal, so "1,234" means 1.234.
        sretStr = Replace(sretStr, ",", sDecSep)
        If sretStr Is Nothing Then sretStr = "" ' replace result can be Nothing, which is unwanted for CDbl and CSng
        sretStr = Replace(sretStr, ".", sDecSep)
        If sretStr Is Nothing Then sretStr = "" ' replace result can be Nothing, which is unwanted for CDbl and CSng

        ' In some languages, decimalsep is not only a dot or a comma but also implies thousand separator - "." or ","
        sretStr = RemoveSurplusDecimalSeperators(sretStr, sDecSep)

        Return sretStr
    End Function

    ''' <summary>
    ''' Removes additional decimal separators on string, if contains any.
    ''' Some languages have additional constructs for decimal seps.
    ''' e.g. German has .,
    ''' If only the decimalsep is needed, only the last decimalsep is able to be distinguished as such.
    ''' Hence all other separators are removed, but are accepted in string.
    ''' Usable for function "CorrectDecimalSepInString"
    ''' </summary>
    ''' <param name="pNumString">String containing a Number</param>
    ''' <param name="pDecimalSep">decimal Seperator</param>
    ''' <returns>String number without surplus decimalseps in string</returns>
    Private Function RemoveSurplusDecimalSeperators(pNumString As String, pDecimalSep As String) As String
        Dim sNumString As String
        sNumString = pNumString
        ' An empty separator leaves the string unchanged.
        If Not pDecimalSep Is Nothing AndAlso Len(pDecimalSep) > 0 Then
            Dim sDecimalSep As String
            sDecimalSep = Left(pDecimalSep, 1) ' easy way to be sure there is only one sep on string

            Dim lastIndexDecSep As Integer
            lastIndexDecSep = sNumString.LastIndexOf(sDecimalSep)

            ' Only search for multipe seps if there is one at least. Else why should we?
            If lastIndexDecSep <> -1 Then
                Dim sRes As System.Text.StringBuilder
                sRes = New System.Text.StringBuilder
                For iChar As Integer = 0 To sNumString.Length - 1
                    Dim sChar As String
                    sChar = sNumString.Substring(iChar, 1)

                    ' Every separator except the last one is dropped, so "1,234,567,89" gives
                    ' "1234567,89".
                    If ((sChar <> sDecimalSep)) Then
                        ' use all characters which are NOT DecimalSep
                        sRes.Append(sChar)
                    ElseIf ((sChar = sDecimalSep) And iChar = lastIndexDecSep) Then
                        ' add the last DecimalSep, only 1 expectable
                        sRes.Append(sChar)
                    End If
                Next iChar
                sNumString = sRes.ToString
                sRes = Nothing
            End If
        End If

        Return sNumString
    End Function


    ' sonderzeichen aus einer benutzerdefinierten Sequenz extrahieren.
    ''' <summary>
    ''' Extracts Special Charakters from String
    ''' </summary>
    ''' <param name="lstr">Input String</param>
    ''' <returns>Changed String</returns>
    Public Function ExtractSpecialCharakters(lstr As String) As String
        ' immer mal prüfen, ob es die Kontainer gibt, wenn nein diese einmalig erzeugen.

        If gGlobalSonderzeichenCont Is Nothing Then
            gGlobalSonderzeichenCont = New Dictionary(Of String, String)
            ' "\n" becomes a carriage return only, not CR plus LF. No escape exists for the
            ' backslash itself, so "\\n" becomes a backslash followed by CR.
            gGlobalSonderzeichenCont.Add("\n", vbCr) 'Zeilenumbruch
            gGlobalSonderzeichenCont.Add("\t", vbTab) 'Tabulator
        End If

        Return SearchAndReplaceStrContainer(lstr, gGlobalSonderzeichenCont)
    End Function

    ''' <summary>
    ''' Gets a string, a searching string and an replace string. It returns the String where every SearchString was replaced with the replace String.
    ''' </summary>
    ''' <param name="pstr">initial string</param>
    ''' <param name="SearchStr">string searching for</param>
    ''' <param name="replaceStr">string to replace</param>
    ''' <returns>The changed String, or nothing if pStr is Nothing</returns>
    Private Function SearchAndReplaceStr(ByVal pStr As String, ByVal SearchStr As String, ByVal replaceStr As String) As String
        ' Replace compares binary by default, so "\N" and "\T" are left as they are.
        Return Replace(pStr, SearchStr, replaceStr)
    End Function

    ''' <summary>
    ''' searches for stuff in the Dictonary Container and replace *everything* which is found with associated replace sting
    ''' </summary>
    ''' <param name="pStr">initial string</param>
    ''' <param name="cont">key/value dictonary</param>
    ''' <returns>The changed string</returns>
    Private Function SearchAndReplaceStrContainer(pStr As String, cont As Dictionary(Of String, String)) As String
        Dim rets As String = ""
        Dim sretStr As String = ""
        Dim tStr As String
        tStr = pStr


        ' Each key is replaced across the whole string in turn. A later key therefore also sees
        ' text produced by an earlier replacement.
        For Each s In cont.Keys
            rets = s
            sretStr = cont(rets)
            tStr = SearchAndReplaceStr(tStr, rets, sretStr)
        Next
        SearchAndReplaceStrContainer = tStr
    End Function
End Module

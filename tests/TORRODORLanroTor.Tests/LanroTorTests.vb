Imports System.Globalization
Imports System.Threading
Imports TORRODOR.LanroTor
Imports Xunit

Public Class LanroTorTests

    <Fact>
    Public Sub VbValReadsBothDecimalSeparatorsInEveryCulture()
        ' The thread culture is restored in Finally so the loop's culture switch cannot leak into
        ' other tests.
        Dim mCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            For Each mName As String In {"en-US", "de-DE"}
                Thread.CurrentThread.CurrentCulture = New CultureInfo(mName)
                Assert.Equal(1.5F, vb_val("1.5"))
                Assert.Equal(1.5F, vb_val(" 1,5 "))
                Assert.Equal(1234.5F, vb_val("1.234,5"))
                Assert.Equal(1234567.89R, vb_val("1,234,567.89", VariantType.Double))
                ' Converting 2.5 to Short yields 2. Text that is not a number returns Nothing
                ' instead of throwing.
                Assert.Equal(CShort(2), vb_val("2.5", VariantType.Short))
                Assert.Null(vb_val("abc"))
            Next
        Finally
            Thread.CurrentThread.CurrentCulture = mCulture
        End Try
    End Sub

    <Fact>
    Public Sub VbValClampsOutOfRangeNumbersToTheTypeLimits()
        Assert.Equal(CByte(255), vb_val("300", VariantType.Byte))
        Assert.Equal(CByte(0), vb_val("-5", VariantType.Byte))
        Assert.Equal(CShort(32767), vb_val("40000", VariantType.Short))
        Assert.Equal(CShort(-32768), vb_val(" -40000", VariantType.Short))
        Assert.Equal(Int32.MaxValue, vb_val("1e12", VariantType.Integer))
        Assert.Equal(123456789, vb_val("123456789", VariantType.Integer))
    End Sub

    <Fact>
    Public Sub ExtractSpecialCharaktersTurnsEscapesIntoCrAndTab()
        ' Lowercase \n becomes a CR (not LF) and \t a tab; uppercase \N and \T are left as they
        ' are.
        Assert.Equal("Line 1" & vbCr & "A" & vbTab & "B", ExtractSpecialCharakters("Line 1\nA\tB"))
        Assert.Equal("\N\T", ExtractSpecialCharakters("\N\T"))
    End Sub

    <Fact>
    Public Sub EffectiveValueFollowsTheFreeInputSwitch()
        ' DefaultECTValue is 0.5, FreeInput starts False, and FreeInputECTValue is 0.3.
        ' EffectiveECTValue returns the default until FreeInput is set.
        Dim mValue As New ECTValueDefaultValue("U", "W/m2K", 2, 0.5, False, 0.3)
        Dim mChanged As New List(Of String)
        AddHandler mValue.PropertyChanged, Sub(s, e) mChanged.Add(e.PropertyName)

        Assert.Equal(0.5, mValue.EffectiveECTValue.Value)
        mValue.FreeInput = True
        Assert.Equal(0.3, mValue.EffectiveECTValue.Value)
        ' Writing through EffectiveECTValue changes only the free-input value. Exactly two change
        ' notifications arrive, one of them with the nested path FreeInputECTValue.Value.
        mValue.EffectiveECTValue.Value = 0.25
        Assert.Equal(0.25, mValue.FreeInputECTValue.Value)
        Assert.Equal(0.5, mValue.DefaultECTValue.Value)
        Assert.Equal({"FreeInput", "FreeInputECTValue.Value"}, mChanged)
    End Sub

End Class

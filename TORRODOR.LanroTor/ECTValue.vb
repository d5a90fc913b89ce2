' Holds one named numeric quantity with a unit and a number of decimal places. Each property
' setter raises PropertyChanged so that bound views refresh, and ValueToString formats the number
' with that many decimals. The constructors write the backing fields directly, so building an
' object raises no notifications for name, unit or digits.
Imports System
Imports System.ComponentModel

Public Class ECTValue
    Implements INotifyPropertyChanged
#Region "Observable"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    ''' <summary>
    ''' Info is the property name passed to listeners. Each setter calls this after storing the new
    ''' value, so handlers read the updated state.
    ''' </summary>
    Private Sub NotifyPropertyChanged(ByVal Info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(Info))
    End Sub
#End Region

#Region "Properties"
    Private NameValue As String
    Private ValueValue As Double
    Private UnitValue As String
    Private DigitsBehindCommaValue As Byte

    Public Property Name() As String
        Get
            Return NameValue
        End Get
        Set(ByVal value As String)
            NameValue = value
            NotifyPropertyChanged("Name")
        End Set
    End Property

    Public Property Value() As Double
        Get
            Return ValueValue
        End Get
        Set(ByVal value As Double)
            ValueValue = value
            NotifyPropertyChanged("Value")
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return UnitValue
        End Get
        Set(ByVal value As String)
            UnitValue = value
            NotifyPropertyChanged("Unit")
        End Set
    End Property

    Public Property DigitsBehindComma() As Byte
        Get
            Return DigitsBehindCommaValue
        End Get
        Set(ByVal value As Byte)
            DigitsBehindCommaValue = value
            NotifyPropertyChanged("DigitsBehindComma")
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal pName As String, ByVal pUnit As String, ByVal pDigitsBehindComma As Byte)
        NameValue = pName
        UnitValue = pUnit
        DigitsBehindCommaValue = pDigitsBehindComma
    End Sub

    Public Sub New(ByVal pName As String, ByVal pUnit As String, ByVal pDigitsBehindComma As Byte, ByVal pValue As Double)
        NameValue = pName
        UnitValue = pUnit
        DigitsBehindCommaValue = pDigitsBehindComma
        ' This goes through the property rather than the field. No handlers can be attached yet
        ' during construction, so the raised event reaches no one.
        Value = pValue
    End Sub
#End Region
#Region "Public functions"
    Public Function ValueToString() As String
        ' The pattern is built from the digit count. For example, Value 1234.5 with
        ' DigitsBehindComma 2 gives "#,##0.00" and so "1,234.50", with separators taken from the
        ' current culture.
        Return Format(Value, "#,##0." & New String("0"c, DigitsBehindComma))
    End Function
#End Region
End Class

' Pairs a default quantity with a user-entered one and exposes whichever applies through
' EffectiveECTValue, chosen by the FreeInput flag. Both quantities are ECTValue objects held in
' WithEvents fields, so any change inside them is raised again on this object under a dotted name.
' One subscriber can therefore watch the flag and both values. Each constructor builds two
' separate ECTValue instances with the same name, unit and digits, so editing one does not alter
' the other.
Imports System
Imports System.ComponentModel

Public Class ECTValueDefaultValue
    Implements INotifyPropertyChanged
#Region "Observable"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub NotifyPropertyChanged(ByVal Info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(Info))
    End Sub
#End Region

#Region "Properties"
    Private WithEvents DefaultECTValueValue As ECTValue
    ''' <summary>
    ''' This fires for any property of the default quantity, not only Value, because e.PropertyName
    ''' is not consulted. The forwarded name is always "DefaultECTValue.Value".
    ''' </summary>
    Private Sub DefaultECTValueValue_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles DefaultECTValueValue.PropertyChanged
        NotifyPropertyChanged("DefaultECTValue.Value")
    End Sub
    Public Property DefaultECTValue() As ECTValue
        Get
            Return DefaultECTValueValue
        End Get
        Set(ByVal value As ECTValue)
            ' Assigning a WithEvents field detaches the handler from the old object and attaches
            ' it to the new one, so only the current default is listened to.
            DefaultECTValueValue = value
            NotifyPropertyChanged("DefaultECTValue")
        End Set
    End Property

    Private WithEvents FreeInputECTValueValue As ECTValue

    Private Sub FreeInputECTValueValue_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles FreeInputECTValueValue.PropertyChanged
        NotifyPropertyChanged("FreeInputECTValue.Value")
    End Sub

    Public Property FreeInputECTValue As ECTValue
        Get
            Return FreeInputECTValueValue
        End Get
        Set(ByVal value As ECTValue)
            FreeInputECTValueValue = value
            NotifyPropertyChanged("FreeInputECTValue")
        End Set
    End Property

    Private FreeInputValue As Boolean = False
    Public Property FreeInput As Boolean
        Get
            Return FreeInputValue
        End Get
        Set(ByVal value As Boolean)
            FreeInputValue = value
            NotifyPropertyChanged("FreeInput")
        End Set
    End Property

    ''' <summary>
    ''' With FreeInput False this is the default quantity, and with True it is the free-input one.
    ''' Toggling FreeInput raises only "FreeInput", so listeners refresh this property from that
    ''' name.
    ''' </summary>
    Public ReadOnly Property EffectiveECTValue As ECTValue
        Get
            If (FreeInput) Then
                Return FreeInputECTValue
            Else
                Return DefaultECTValue
            End If
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal pName As String, ByVal pUnit As String, ByVal pDigitsBehindComma As Byte)
        DefaultECTValue = New ECTValue(pName, pUnit, pDigitsBehindComma)
        FreeInputECTValue = New ECTValue(pName, pUnit, pDigitsBehindComma)
    End Sub

    Public Sub New(ByVal pName As String, ByVal pUnit As String, ByVal pDigitsBehindComma As Byte, ByVal pDefaultValue As Double)
        DefaultECTValue = New ECTValue(pName, pUnit, pDigitsBehindComma, pDefaultValue)
        FreeInputECTValue = New ECTValue(pName, pUnit, pDigitsBehindComma, pDefaultValue)
    End Sub

    Public Sub New(ByVal pName As String, ByVal pUnit As String, ByVal pDigitsBehindComma As Byte, ByVal pDefaultValue As Double, ByVal pIsFreeInput As Boolean, ByVal pFreeInputValue As Double)
        DefaultECTValue = New ECTValue(pName, pUnit, pDigitsBehindComma, pDefaultValue)
        ' Setting the flag before the free-input object exists does no harm, because
        ' FreeInputECTValue is read only when EffectiveECTValue is asked for.
        FreeInput = pIsFreeInput
        FreeInputECTValue = New ECTValue(pName, pUnit, pDigitsBehindComma, pFreeInputValue)
    End Sub
#End Region
End Class

' Provides a counter that stays at zero or above, and a switchable debug logger. The logger's mode
' decides where msg sends each line: nowhere, a message box, a log file in the temp folder, or
' clipboard text that keeps growing. Changing the mode closes an open log file first and may open
' a new one. The finalizer closes the file if file logging is still active.
Imports System.Windows

Public Class gGlobalCounterC
    Private Count As Long = 0
    Private upBreakValues As New Collection
    Private downBreakValues As New Collection
    Public Sub Up()
        Count = Count + 1
    End Sub
    Public Sub Down()
        ' This keeps Count from going below zero. A Down at zero is reported through
        ' gGlobalM.debugC.msg and leaves the count unchanged.
        If (Count <> 0) Then
            Count = Count - 1
        Else
            gGlobalM.debugC.msg("gGlobalCounterC", "Down", "Already Zero")
        End If
    End Sub
    Public Function IsZero() As Boolean
        Return (Count = 0)
    End Function
    Public Function GetValue() As Object
        Return Count
    End Function
    Public Sub AddUpBreakValue(ByVal l As Long)
        ' The number's text form is the Collection key, so adding the same value twice makes
        ' Collection.Add throw.
        upBreakValues.Add(l, CStr(l))
    End Sub
    Public Sub AdddownBreakValue(ByVal l As Long)
        downBreakValues.Add(l, CStr(l))
    End Sub
End Class

Public Class gGlobalDebugC

    Public Enum DebugModeEnum
        DebugModeSilent = 1
        DebugModeMsgBox = 2
        DebugModeFile = 3
        DebugModeDebugWindow = 4
        DebugModeClipboard = 5
    End Enum
    Private propVareMode As DebugModeEnum
    Private fh As Integer
    Private lStr As String
Public Property mode() As DebugModeEnum
        Get
            Return propVareMode
        End Get
        Set(ByVal NewValue As DebugModeEnum)
            Dim MAX_PATH As Integer
            On Error GoTo ErrorHandler
            ' A trailer is written and the current file closed before any new handle is taken.
            ' Switching from file mode to any mode, including file mode again, therefore ends the
            ' old log.
            If (Me.mode = DebugModeEnum.DebugModeFile) Then
                PrintLine(Me.fh, "----")
                PrintLine(Me.fh)
                PrintLine(Me.fh, "End:" & CStr(Today) & "-" & CStr(TimeOfDay))
                FileClose(Me.fh)
            End If

            Dim Filename As String
            Filename = ""
            Dim NewDir As String
            NewDir = ""
            If (NewValue = DebugModeEnum.DebugModeFile) Then
                NewDir = Space(512)
                NewDir = Left(NewDir, MAX_PATH)
                NewDir = IO.Path.GetTempPath()
                Me.fh = FreeFile()
                ' The name is made of the temp folder, "KHE", and the current date and time, with
                ' ":" and "/" replaced by "_" so those separators do not appear in the file name.
                Filename = NewDir & "\" & "KHE" & Replace(Replace(" " & CStr(Today) & "-" & CStr(TimeOfDay), ":", "_"), "/", "_") & ".log"
                FileOpen(Me.fh, Filename, OpenMode.Output)
                MsgBox("Opened file:" & Filename)
                PrintLine(Me.fh)
                PrintLine(Me.fh, "PrireRel DebugRecordings")
                PrintLine(Me.fh, "Start:" & CStr(Today) & "-" & CStr(TimeOfDay))
                PrintLine(Me.fh, "----")
                PrintLine(Me.fh)
            ElseIf (NewValue = DebugModeEnum.DebugModeClipboard) Then
                Me.lStr = ""
            End If

            ' The mode is stored last, so if an error jumps to the handler the mode keeps its
            ' previous value.
            propVareMode = NewValue
            On Error GoTo 0
            Exit Property

ErrorHandler:
            MsgBox("Error " & Err.Number & " (" & Err.Description & ") in procedure Mode of Klassenmodul gGlobalDebugC")
        End Set
    End Property

    Public Sub msg(ByVal pModul As String, ByVal pFunction As String, ByVal pText As String)
        On Error GoTo ErrorHandler

        Select Case Me.propVareMode
            Case DebugModeEnum.DebugModeSilent

            Case DebugModeEnum.DebugModeDebugWindow

            Case DebugModeEnum.DebugModeMsgBox
                MsgBox(pModul & " " & pFunction & " " & pText)
            Case DebugModeEnum.DebugModeFile
                PrintLine(Me.fh, pModul & " " & pFunction & " " & pText)
            Case DebugModeEnum.DebugModeClipboard
                ' In clipboard mode a CRLF-prefixed line is appended to the buffer and the whole
                ' buffer is copied. The clipboard then holds every message since the mode was set.
                Me.lStr = Me.lStr & Chr(13) & Chr(10) & pModul & " " & pFunction & " " & pText
                Clipboard.SetText(lStr)
        End Select

        On Error GoTo 0
        Exit Sub

ErrorHandler:
        MsgBox("Error " & Err.Number & " (" & Err.Description & ") in procedure Msg of Klassenmodul gGlobalDebugC")
    End Sub

    Private Sub Class_Initialize_Renamed()
        ' The backing field is still zero here, not file mode, so the setter closes nothing before
        ' it selects debug-window mode. In that mode msg writes nothing.
        Me.mode = DebugModeEnum.DebugModeDebugWindow
        Me.lStr = ""
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        If (Me.mode = DebugModeEnum.DebugModeFile) Then
            FileClose(Me.fh)
        End If
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class

' Holds shared constants and SAFMsgBox, which shows a modal frmMsgBox and returns the button the
' user clicked.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Mellaria.SAF
Imports Mellaria.SAF.SAFParamsTypeLib
Imports Mellaria.SAF.SAFTypeLibNET

Module mdlGlobal
    ''' <summary>
    ''' Default timer interval for the agent window, used by AddAction and DelayedStart.
    ''' </summary>
    Public Const cAgentTimerInterval As Integer = 100
    Public AcceptIgnore As Boolean
    ' To store the current Background Color
    Public BackgroundColor As Integer

	Public Const SWP_NOMOVE As Integer = &H2

	Public Const SWP_NOSIZE As Integer = &H1

    Public Function SAFMsgBox(ByVal Prompt As String, Optional ByVal Buttons As SAFMsgBoxStyle = SAFMsgBoxStyle.MsgBoxOK, Optional ByVal Title As String = "", Optional ByVal Helpfile As String = "", Optional ByVal Context As Integer = 0) As SAFMsgBoxResult
        On Error Resume Next
        Dim dlg As frmMsgBox = New frmMsgBox()
        dlg.ShowBox(Prompt, Buttons, Title, Helpfile, Context, Nothing)
        dlg.ShowDialog()
        ' Clicked is read before the form is closed and disposed.
        SAFMsgBox = dlg.Clicked
        dlg.Close()
        ' Close does not dispose a form shown as a dialog.
        dlg.Dispose()
        dlg = Nothing
    End Function
End Module

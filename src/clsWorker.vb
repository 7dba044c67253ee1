' Runs one queued action against an SAF server for a host, and records its progress and outcome on
' an ActionInfo object that both sides share. The host stores credentials with SetLogonInfo, hands
' over an action with SetActionInfo, calls StartWork, and then polls IsReady along with the
' action's State, notify fields and messages. StartWork logs on the first time it is needed,
' builds the server object for the action, and registers this worker as the callback before
' executing the named function. While that call runs, the server may call Notify and MsgBox, which
' write progress and answers into the same ActionInfo. Terminate closes the server session.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Mellaria.SAF.DispatcherNET
Imports Mellaria.SAF.SAFTypeLibNET
Imports Mellaria.SAF.ServFunctions

''' <summary>
''' Record for one action: the host fills in the type, ID, function name and parameters, and the
''' worker and its callbacks write state, error, notify and message fields back while the host reads
''' them.
''' </summary>
Public Class ActionInfo

    ''' <summary>
    ''' eAdded is the zero default, so a new ActionInfo starts in it; this file never assigns
    ''' eRunning or eSkipped, though StartWork keeps an eSkipped state if something else sets it.
    ''' </summary>
    Public Enum ActionStateEnum

        eAdded = 0
        eStarted
        eRunning
        ePreparing
        eCompleted
        eSkipped
        eCancelled
        eError

    End Enum

    Public Property SAFType As String
    Public Property Name As String
    Public Property ID As Integer
    Public Property SessionID As Integer
    Public Property State As ActionStateEnum
    Public Property FuncName As String
    Public Property FuncParams As SAFParamsTypeLib.ISAFParams
    Public Property ErrorDescription As String
    Public Property ErrorNumber As Integer
    Public Property NotifyMessage As String
    Public Property MsgBoxMessage As String
    Public Property NotifyType As enuSAFNotifies
    Public Property NotifyMax As Integer
    Public Property NotifyValue As Integer
    ''' <summary>
    ''' Set by the host to request cancellation; Notify reads it on each server notification, marks
    ''' the action eCancelled and returns False to the server.
    ''' </summary>
    Public Property NotifyCancel As Boolean

    Private Sub Class_Terminate_Renamed()
        On Error Resume Next
        'UPGRADE_NOTE: Object FuncParams may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        FuncParams = Nothing
    End Sub
End Class

Public Class clsWorker
    Implements SAFTypeLibNET.ISAFCallback

    Private SAFSrv As SAFTypeLibNET.ISAFServer
    ''' <summary>
    ''' True after a successful Logon, so later StartWork calls reuse the same server session and
    ''' skip logon.
    ''' </summary>
    Private bLogged As Boolean
    Private mAction As ActionInfo
    ''' <summary>
    ''' Read by the host through IsReady; it stays false from SetActionInfo or StartWork until
    ''' StartWork reaches Finish.
    ''' </summary>
    Private bReady As Boolean
    ''' <summary>
    ''' Cleared before each execution and set by MsgBox for an exclamation OK box; it turns a
    ''' finished call into eError unless a nonempty ReturnID came back.
    ''' </summary>
    Private bIsError As Boolean
    ''' <summary>
    ''' Holds the error text from the last failed Logon, because Logon returns only a number.
    ''' </summary>
    Private mLastErrorDescription As String
    Private DBSource As String
    Private Username As String
    Private Password As String
    Private DBType As SAFTypeLibNET.DBTypeEnum

    ''' <summary>
    ''' Returns 0 on success or when already logged on, otherwise the error number, or -1 if the
    ''' error carried none; on failure the partly built server is closed and dropped, so the next
    ''' StartWork tries again from scratch.
    ''' </summary>
    Private Function Logon(
            ByVal DBSource As String,
            ByVal Username As String,
            ByVal Password As String,
            ByVal DBType As DBTypeEnum,
            ByVal SAFLang As SAFLanguageEnum
        ) As Integer
        Dim ErrorNum As Integer

        On Error GoTo SAFInit_Error

        If Not bLogged Then
            'UPGRADE_NOTE: Object SAFSrv may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SAFSrv = New SAFServer.SAFServ
            ' The name attribute is set only when a machine name is available.
            If My.Computer.Name <> "" Then SAFSrv.Attributes(SAFServerAttributeEnum.eSAFSvAttSAFSrvDtsName) = My.Computer.Name
            SAFSrv.Attributes(SAFServerAttributeEnum.eSAFSvAttSAFSrvNoErrorInstr) = True
            SAFSrv.Attributes(SAFServerAttributeEnum.eSAFSvAttSAFSrvLanguage) = SAFLang

            Dim pars0 As SAFParamsTypeLib.ISAFParams = SAFSrv.newISAFParams()
            SAFServFunctions.ParamsValue(pars0, "AppName") = "SAF Agent"
            SAFSrv.Execute("AppName", pars0)

            ' SAFInit errors are checked by number below instead of jumping straight to the
            ' handler, so the listed codes can still count as a successful logon.
            On Error Resume Next
            SAFSrv.SAFInit(DBSource, Username, Password, False, DBType)
            ErrorNum = Err.Number
            ' Zero and three specific object error codes are accepted as logged on; any other
            ' number goes to the handler with Err still holding it.
            Select Case ErrorNum
                'UPGRADE_WARNING: Couldn't resolve default property of object SAFSrv.Attributes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Case 0, vbObjectError + 626, vbObjectError + 629, vbObjectError + 619
                    If SAFSrv.Attributes(SAFServerAttributeEnum.eSAFSvAttSAFSrvIsNetCompList) Then
                    End If
                    SAFSrv.SAFConnect.Attributes(ISAFConnectAttributeEnum.eSAFCnAttLanguage) = SAFLang
                    bLogged = True
                Case Else
                    GoTo SAFInit_Error
            End Select

        End If

        Exit Function

SAFInit_Error:

        ' The -1 guard keeps the result nonzero on every failure path, since StartWork treats 0 as
        ' success.
        Logon = IIf(Err.Number = 0, -1, Err.Number)

        ' The text is captured before cleanup, whose own errors are ignored.
        mLastErrorDescription = Err.Description
        On Error Resume Next
        If Not SAFSrv Is Nothing Then
            SAFSrv.SAFClose()
            'UPGRADE_NOTE: Object SAFSrv may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SAFSrv = Nothing
        End If

    End Function

    ''' <summary>
    ''' Replaces the action that the next StartWork will run; the host keeps a reference to the same
    ''' object and reads the results from it.
    ''' </summary>
    Public Sub SetActionInfo(Action As ActionInfo)
        ' Busy from here on, as the host posts StartWork to another thread and polls IsReady at once.
        bReady = False
        mAction = Action
    End Sub

    ''' <summary>
    ''' Unlike SetActionInfo, the constructor leaves the worker ready, so a freshly built worker
    ''' reports idle until work starts.
    ''' </summary>
    Public Sub New(ByRef Action As ActionInfo)
        bReady = True
        mAction = Action
    End Sub

    ''' <summary>
    ''' Drops the action and closes the server session, ignoring errors so that teardown runs
    ''' through every step.
    ''' </summary>
    Public Sub Terminate()
        On Error Resume Next
        'UPGRADE_NOTE: Object mAction may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        mAction = Nothing

        If Not SAFSrv Is Nothing Then
            SAFSrv.SAFClose()
            'UPGRADE_NOTE: Object SAFSrv may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            SAFSrv = Nothing
        End If

    End Sub

    Public ReadOnly Property IsReady() As Boolean
        Get
            IsReady = bReady
        End Get
    End Property

    Public Sub StartWork()

        ' A failing server call ends the action as an error with the server's message and number.
        On Error GoTo StartWork_Error

        Dim SafObj As SAFTypeLibNET.ISAFObject
        Dim ActionPars As SAFParamsTypeLib.ISAFParams
        Dim CallBackObj As SAFTypeLibNET.ISAFCallback
        ' Set here as well, so a call that skipped SetActionInfo still reports busy.
        bReady = False

        mAction.State = ActionInfo.ActionStateEnum.ePreparing

        ' Logs on only for the first action, or again after a failed logon; a nonzero result ends
        ' the action as eError with LogonFailed followed by the server's text.
        If Not bLogged Then
            mLastErrorDescription = ""
            mAction.ErrorNumber = Logon(DBSource, Username, Password, DBType, UIStrings.SAFLang)
            If mAction.ErrorNumber <> 0 Then
                mAction.ErrorDescription = "LogonFailed" & vbCrLf & mLastErrorDescription
                mAction.State = ActionInfo.ActionStateEnum.eError
                GoTo Finish
            End If
        End If

        ' With an empty SAFType nothing runs beyond logon, and State is still ePreparing when the
        ' method reaches Finish.
        If mAction.SAFType <> "" Then

            bIsError = False

            ' The filter is built from the action ID, for example ID 42 gives "id=42".
            SafObj = SAFSrv.InitObject(mAction.SAFType, "", "id=" & mAction.ID, "", 4)
            ActionPars = mAction.FuncParams

            CallBackObj = Me
            ' Stores this worker under CallBack in the action parameters, so the server can report
            ' through Notify and MsgBox during Execute.
            SAFServFunctions.ParamsValue(ActionPars, "CallBack") = CallBackObj

            ' Clears progress and message so the host does not show values left from the previous
            ' action; NotifyMax is not reset.
            mAction.NotifyMessage = ""
            mAction.NotifyValue = 0
            mAction.State = ActionInfo.ActionStateEnum.eStarted

            ' Notify and MsgBox may run during this call and change State and bIsError, which the
            ' checks below depend on.
            SafObj.Execute(mAction.FuncName, ActionPars, 0)
            SafObj.Requery(True, False, False)

            CallBackObj = Nothing

            ' An action that Notify cancelled keeps that state, whether or not the host has already
            ' reported it.
            If mAction.State = ActionInfo.ActionStateEnum.eCancelled OrElse mAction.State = ActionInfo.ActionStateEnum.eSkipped Then GoTo Finish

            ' A nonempty ReturnID means eCompleted even if a warning box set bIsError; otherwise
            ' bIsError decides. Example: ReturnID "" with bIsError True gives eError.
            If ActionPars.Exists("ReturnID") Then
                If Convert.ToString(SAFServFunctions.ParamsValue(ActionPars, "ReturnID")) <> "" Then
                    mAction.State = ActionInfo.ActionStateEnum.eCompleted
                ElseIf bIsError Then
                    mAction.State = ActionInfo.ActionStateEnum.eError
                Else
                    mAction.State = ActionInfo.ActionStateEnum.eCompleted
                End If
            Else
                If bIsError Then
                    mAction.State = ActionInfo.ActionStateEnum.eError
                Else
                    mAction.State = ActionInfo.ActionStateEnum.eCompleted
                End If
            End If

        End If
        GoTo Finish

' Server failures outside Logon land here and keep the server's number and description.
StartWork_Error:
        mAction.ErrorNumber = Err.Number
        mAction.ErrorDescription = Err.Description
        mAction.State = ActionInfo.ActionStateEnum.eError

Finish:

        ' Set before the cleanup, so the host sees the worker as idle on every path, errors
        ' included.
        bReady = True

        On Error Resume Next
        'UPGRADE_NOTE: Object SafObj may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        SafObj = Nothing
        'UPGRADE_NOTE: Object ActionPars may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        ActionPars = Nothing

    End Sub

    Private Function CallBack(callerID As Integer, sCommand As String, Optional sMessage As String = "", Optional vParam As Object = Nothing) As Object Implements SAFTypeLibNET.ISAFCallback.CallBack

    End Function

    Private Function InputBox(callerID As Integer, ByRef Params As SAFParamsTypeLib.ISAFParams, Optional Buttons As SAFMsgBoxStyle = SAFMsgBoxStyle.vbOKCancel, Optional Title As String = "") As Boolean Implements SAFTypeLibNET.ISAFCallback.InputBox

    End Function

    ''' <summary>
    ''' Answers server message boxes without showing anything; the prompt plus the chosen answer
    ''' goes to MsgBoxMessage for the host to display or log.
    ''' </summary>
    Private Function MsgBox(callerID As Integer, Prompt As String, Optional Buttons As SAFMsgBoxStyle = SAFMsgBoxStyle.vbOKOnly, Optional Title As String = "", Optional Helpfile As String = "", Optional Context As Integer = 0) As SAFMsgBoxResult Implements SAFTypeLibNET.ISAFCallback.MsgBox
        Dim iRes As SAFMsgBoxResult

        On Error Resume Next

        ' An exclamation box with OK is treated as an error report: it sets bIsError and is
        ' answered OK.
        If (Buttons And SAFMsgBoxStyle.vbExclamation) = SAFMsgBoxStyle.vbExclamation Then
            If (Buttons And SAFMsgBoxStyle.vbOKOnly) = SAFMsgBoxStyle.vbOKOnly Then
                bIsError = True
                iRes = SAFMsgBoxResult.vbOK
                mAction.MsgBoxMessage = Prompt & " OK"
                MsgBox = iRes
                Exit Function
            End If
        End If

        ' Yes/No styles are answered No and OK styles are answered OK; any other style leaves iRes
        ' at its zero value.
        If (Buttons And SAFMsgBoxStyle.vbYesNo) = SAFMsgBoxStyle.vbYesNo OrElse (Buttons And SAFMsgBoxStyle.vbYesNoCancel) = SAFMsgBoxStyle.vbYesNoCancel Then
            iRes = SAFMsgBoxResult.vbNo
        ElseIf (Buttons And SAFMsgBoxStyle.vbOKCancel) = SAFMsgBoxStyle.vbOKCancel OrElse (Buttons And SAFMsgBoxStyle.vbOKOnly) = SAFMsgBoxStyle.vbOKOnly Then
            iRes = SAFMsgBoxResult.vbOK
        End If

        ' Only OK and No can be chosen above, so only those answers write a message.
        Select Case iRes
            Case SAFMsgBoxResult.vbOK
                mAction.MsgBoxMessage = Prompt & " OK"
            Case SAFMsgBoxResult.vbYes
            Case SAFMsgBoxResult.vbNo
                mAction.MsgBoxMessage = Prompt & " " & UIStrings.SStr(UIStrings.safStrings.strNo)
            Case SAFMsgBoxResult.vbCancel
        End Select

        MsgBox = iRes

    End Function

    ''' <summary>
    ''' Copies server progress into the action, and returns True to let the server continue or False
    ''' once the host has set NotifyCancel.
    ''' </summary>
    Private Function Notify(callerID As Integer, eNotify As enuSAFNotifies, Optional sMessage As String = "", Optional vParam As Object = Nothing) As Boolean Implements SAFTypeLibNET.ISAFCallback.Notify

        On Error Resume Next

        Dim bRet As Boolean

        mAction.NotifyType = eNotify

        Select Case eNotify
            Case SAFNotifies.eSAFNotifyStartProgress
                mAction.NotifyMax = vParam
            Case SAFNotifies.eSAFNotifySetProgress
                ' A missing or empty value steps the counter by one, and any other value sets it
                ' outright. Example: NotifyValue 3 becomes 7 with vParam 7, or 4 with no vParam.
                If IsNothing(vParam) OrElse Convert.ToString(vParam) = "" OrElse TypeOf vParam Is Missing Then
                    mAction.NotifyValue += 1
                Else
                    mAction.NotifyValue = vParam
                End If
            Case SAFNotifies.eSAFNotifyIncProgress
                ' Adds vParam, or one when it is missing or empty; for example, 3 plus 2 gives 5.
                If IsNothing(vParam) OrElse Convert.ToString(vParam) = "" OrElse TypeOf vParam Is Missing Then
                    mAction.NotifyValue += 1
                Else
                    mAction.NotifyValue += CInt(vParam)
                End If
        End Select

        ' An empty message keeps the last text for the host.
        If Len(sMessage) > 0 Then
            mAction.NotifyMessage = sMessage
        End If

        bRet = mAction.NotifyCancel

        If bRet Then
            mAction.State = ActionInfo.ActionStateEnum.eCancelled
        End If

        Notify = Not bRet

    End Function

    ''' <summary>
    ''' Stores the credentials and language for the logon in StartWork, so it must run before the
    ''' first StartWork; values changed after a successful logon are not used until a new session,
    ''' and keys that fail to read are ignored.
    ''' </summary>
    Public Sub SetLogonInfo(Params As SAFParamsTypeLib.ISAFParams)

        On Error Resume Next

        ' The language goes into the UIStrings setting, which Logon receives and MsgBox uses for
        ' the No answer text.
        UIStrings.SAFLang = SAFServFunctions.ParamsValue(Params, "SAFLang")
        DBSource = SAFServFunctions.ParamsValue(Params, "DBSource")
        Username = SAFServFunctions.ParamsValue(Params, "Username")
        Password = SAFServFunctions.ParamsValue(Params, "Password")
        DBType = SAFServFunctions.ParamsValue(Params, "DBType")

    End Sub

End Class

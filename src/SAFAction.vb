' Queues SAF actions keyed by session ID, runs them one at a time on a single clsWorker, shows
' their progress in a frmAgent window and raises Completed, Cancelled, ErrorOccured and Notify
' events to the host. AddAction stores an entry in dQueue and creates the window on first use. The
' window's DoActions event then drives fAgent_DoActions, which walks the queue, reads each entry's
' state and progress, and starts the next added entry on a new STAThread once the worker is ready.
' SetLogonInfo and Server should be set before the first AddAction, because the worker takes the
' stored logon info when it is created and captions without a Name are translated through Server.
Imports System.Windows.Forms
Imports Mellaria.SAF.SAFParamsTypeLib
Imports Mellaria.SAF.SAFTypeLibNET
Imports Mellaria.SAF.ServFunctions

Public Class SAFAction
    Implements SAFTypeLibNET.ISAFCallback
    Implements IDisposable

    Public Event Completed(ByVal SessionID As Integer, ByVal Message As String)
    Public Event Cancelled(ByVal SessionID As Integer, ByVal Message As String)
    Public Event ErrorOccured(ByVal SessionID As Integer, ByVal ErrorDescription As String, ByVal ErrorNumber As Integer)
    Public Event Notify(ByVal SessionID As Integer, ByVal eNotify As enuSAFNotifies, ByVal sMessage As String, ByVal vParam As Object, ByVal Percent As Integer)
    Public Event IsAlive(ByRef ParentIsAlive As Boolean)

    Private bLogged As Boolean
    Private DBSource As String
    Private Username As String
    Private Password As String
    Private DBType As DBTypeEnum
    ''' <summary>
    ''' Progress window created lazily by DelayedStart; its BtnClick and DoActions events drive
    ''' cancellation and queue processing.
    ''' </summary>
    Private WithEvents fAgent As frmAgent
    ''' <summary>
    ''' Single worker, created with the first queued action; later actions are handed to it through
    ''' SetActionInfo once IsReady is true.
    ''' </summary>
    Private mWorker As clsWorker
    ''' <summary>
    ''' Set by the window's cancel button; while it is set, the next entry found completed is
    ''' reported as cancelled, and it is reset on cancellation or when a new action starts.
    ''' </summary>
    Private mCancel As Boolean
    ''' <summary>
    ''' Actions keyed by SessionID; entries are never removed one by one, and the whole dictionary
    ''' is cleared when a pass ends on a finished entry.
    ''' </summary>
    Private dQueue As Dictionary(Of Integer, ActionInfo)
    Private mLogonInfo As ISAFParams
    ''' <summary>
    ''' 1-based queue position of the last action handed to the worker; it stays 0 until the first
    ''' one starts, which AddAction uses to tell whether processing has begun.
    ''' </summary>
    Private CurrentAction As Integer

    ''' <summary>
    ''' Added text built by AddAction, which is shown at once, passed to a newly created window, or
    ''' dropped.
    ''' </summary>
    Private mDelayedMessage As String

    ''' <summary>
    ''' Read whenever a caption is needed for an entry that has no Name.
    ''' </summary>
    Public Property Server As ISAFServer

    ''' <summary>
    ''' Hides the window without terminating it or touching the queue.
    ''' </summary>
    Public Sub HideWindow()
        If Not fAgent Is Nothing Then
            If fAgent.Visible Then
                fAgent.Hide()
            End If
        End If
    End Sub

    Public Function AddAction(ByRef Params As ISAFParams) As ActionInfo
        ' Under On Error Resume Next a failing statement is skipped and the next one runs, so this
        ' method does not throw to the caller.
        On Error Resume Next

        ' Prepare specifics for Add, Upd, Rem, toBatch
        If dQueue Is Nothing Then
            dQueue = New Dictionary(Of Integer, ActionInfo)
        End If
        ' Ensure a unique integer will be generated, also in place of one already queued
        Do While CInt(ParamsValue(Params, "SessionID")) = 0 OrElse dQueue.ContainsKey(CInt(ParamsValue(Params, "SessionID")))
            Randomize()
            ' The new value is written back into the caller's Params; e.g. a caller passing 0, or
            ' 4711 while 4711 is queued, gets a value from 0 to 99999, redrawn until it is
            ' non-zero and unused.
            ParamsValue(Params, "SessionID") = Int(Rnd() * 100000)
        Loop

        ' Add to action queue
        Dim Act As ActionInfo = New ActionInfo()
        With Act
            .FuncName = CStr(ParamsValue(Params, "FuncName"))
            .FuncParams = CType(ParamsValue(Params, "FuncParams"), ISAFParams)
            ' Batch For Add, Upd, Rem
            .SAFType = CStr(ParamsValue(Params, "SAFType"))
            ' Name is optional; when it is empty, captions fall back to the translated SAFType.
            If Params.Exists("Name") Then .Name = CStr(ParamsValue(Params, "Name"))
            .SessionID = CInt(ParamsValue(Params, "SessionID"))
            ' Every new entry starts as eAdded, the state DoActions looks for when handing work to
            ' the worker.
            .State = ActionInfo.ActionStateEnum.eAdded
            .ID = CInt(ParamsValue(Params, "ID"))
        End With
        ' The key is free because of the loop above, so Add does not collide.
        dQueue.Add(Act.SessionID, Act)

        ' Sub-Caption(required for batch) and Adding messages
        mDelayedMessage = UIStrings.SStr(UIStrings.safStrings.strAdded) & " (" & If(Act.Name <> "", Act.Name, Server.Translate(Act.SAFType, SAFLanguageEnum.enuENU, UIStrings.SAFLang)) & ")"

        ' Just add message if processing already has started
        If CurrentAction > 0 Then
            If Not fAgent Is Nothing Then
                fAgent.AllCompleted = False
                fAgent.AddMessage(Act.SessionID, mDelayedMessage)
                ' Shows position over total, e.g. 2/5 when the second entry is running and a fifth
                ' has just been added.
                fAgent.txtQueue.Text = CurrentAction & "/" & dQueue.Count
                ' Processes pending window messages so the new text appears before AddAction
                ' returns.
                Application.DoEvents()
            End If
        End If

        ' Start form, move away since it passes THIS
        If fAgent Is Nothing Then
            DelayedStart(cAgentTimerInterval)
        Else
            ' A window already exists, so the pending text is discarded; it was shown above only
            ' if processing had started.
            mDelayedMessage = ""
        End If

        If mWorker Is Nothing Then
            ' The worker receives the logon info stored by SetLogonInfo at this moment; later
            ' SetLogonInfo calls do not reach it.
            mWorker = New clsWorker(Act)
            mWorker.SetLogonInfo(mLogonInfo)
        End If

        AddAction = Act
        Act = Nothing
    End Function

    ''' <summary>
    ''' Does nothing when the window exists; otherwise it creates the window, seeds it with the
    ''' pending text under session 0 and starts its timer with the given interval.
    ''' </summary>
    Public Function DelayedStart(Optional ByRef Delay As Integer = cAgentTimerInterval) As Integer
        On Error Resume Next

        If fAgent Is Nothing Then
            fAgent = New frmAgent
            fAgent.AllCompleted = False
            fAgent.Interval = Delay
            'Remember messages
            fAgent.AddMessage(0, mDelayedMessage)
            mDelayedMessage = ""
            fAgent.StartTimer()
        End If
    End Function

    ''' <summary>
    ''' Keeps the whole parameter set for the worker and copies language and connection values into
    ''' fields; the language goes into the shared UIStrings setting, so every caption built
    ''' afterwards uses it.
    ''' </summary>
    Public Sub SetLogonInfo(ByRef Params As ISAFParams)
        On Error Resume Next

        mLogonInfo = Params

        UIStrings.SAFLang = CType(ParamsValue(Params, "SAFLang"), SAFLanguageEnum)
        DBSource = CStr(ParamsValue(Params, "DBSource"))
        Username = CStr(ParamsValue(Params, "Username"))
        Password = CStr(ParamsValue(Params, "Password"))
        DBType = CType(ParamsValue(Params, "DBType"), DBTypeEnum)
    End Sub

    ''' <summary>
    ''' Tears down the window and drops the queue and logon info; the worker and Server are left as
    ''' they are.
    ''' </summary>
    Private Sub Cleanup()

        On Error Resume Next

        If Not fAgent Is Nothing Then
            fAgent.Terminate()
            fAgent.Close()
            fAgent = Nothing
        End If

        If Not dQueue Is Nothing Then
            dQueue.Clear()
        End If
        mLogonInfo = Nothing
        dQueue = Nothing

    End Sub

    ''' <summary>
    ''' A true Cancel marks only the first started or running entry with NotifyCancel and leaves
    ''' mCancel set, so DoActions reports that entry as cancelled once it completes; a false Cancel
    ''' clears the flag.
    ''' </summary>
    Private Sub fAgent_BtnClick(Cancel As Boolean) Handles fAgent.BtnClick
        Dim Act As ActionInfo

        On Error Resume Next

        Dim lock As New Object()

        ' When running hide, else Cancel action
        mCancel = Cancel
        If mCancel Then
            For Each Act In dQueue.Values
                SyncLock (lock)
                    If Act.State = ActionInfo.ActionStateEnum.eRunning OrElse _
                      Act.State = ActionInfo.ActionStateEnum.eStarted Then
                        Act.NotifyCancel = True
                        Exit For
                    End If
                End SyncLock
            Next
        End If

        ' The window is hidden only when nothing is queued.
        If dQueue.Count = 0 Then fAgent.Visible = False
    End Sub

    ''' <summary>
    ''' Makes one pass over the queue per event: it stops at the first preparing or running entry,
    ''' reports each finished entry and sets it to eSkipped so its event is raised once, and starts
    ''' an added entry when the worker can take it.
    ''' </summary>
    Private Sub fAgent_DoActions() Handles fAgent.DoActions

        Dim Index As Integer
        Dim NoAction As Boolean
        Dim iNotifyValue As Integer
        Dim oAction As ActionInfo

        For Each oAction In dQueue.Values

            ' If Cancel is requested, wait for completion before showing next action
            If oAction.State = ActionInfo.ActionStateEnum.eStarted Then
                fAgent.AllCompleted = False
                ' Started is shown once and turned into running, so the running branch below
                ' handles it in the same pass.
                oAction.State = ActionInfo.ActionStateEnum.eRunning
                fAgent.AddMessage(oAction.SessionID, UIStrings.SStr(UIStrings.safStrings.strStarted) & " (" & If(oAction.Name <> "", oAction.Name, Server.Translate(oAction.SAFType, SAFLanguageEnum.enuENU, UIStrings.SAFLang)) & ")")
                fAgent.NotifyMessage = ""
            End If
            ' Run an action if State=Running, get progress to todate and starts the thread
            If oAction.State = ActionInfo.ActionStateEnum.eRunning OrElse oAction.State = ActionInfo.ActionStateEnum.ePreparing Then
                fAgent.AllCompleted = False
                NoAction = False

                ' If current action is running, assign appropriate values.
                If oAction.State = ActionInfo.ActionStateEnum.eRunning Then
                    ' Integer division, e.g. 30 of 120 gives 3000 \ 120 = 25; with NotifyMax 0 it
                    ' stays 0 and the tooltip is cleared.
                    If oAction.NotifyMax > 0 Then iNotifyValue = oAction.NotifyValue * 100 \ oAction.NotifyMax

                    ' Go on with current value
                    If fAgent.Max <> oAction.NotifyMax Then
                        ' Only one of max or value is pushed per pass: a changed maximum is
                        ' reported as a progress notify carrying the new maximum, and the value
                        ' catches up on a later pass.
                        fAgent.Max = oAction.NotifyMax
                        RaiseEvent Notify(oAction.SessionID, enuSAFNotifies.enuSAFNotifyProgress, oAction.NotifyMessage, oAction.NotifyMax, iNotifyValue)
                    ElseIf fAgent.Value <> oAction.NotifyValue Then
                        fAgent.Value = oAction.NotifyValue
                        RaiseEvent Notify(oAction.SessionID, oAction.NotifyType, oAction.NotifyMessage, oAction.NotifyValue, iNotifyValue)
                    End If
                    If iNotifyValue > 0 Then
                        fAgent.SetTooltip(iNotifyValue & "%")
                    Else
                        fAgent.SetTooltip("")
                    End If
                    fAgent.AddMessage(oAction.SessionID, oAction.MsgBoxMessage)
                    fAgent.NotifyMessage = oAction.NotifyMessage
                End If
                ' Stopping at the active entry makes later entries wait until it finishes.
                Exit For

            Else

                If oAction.State = ActionInfo.ActionStateEnum.eSkipped Then
                    fAgent.AddMessage(oAction.SessionID, oAction.MsgBoxMessage)
                    fAgent.NotifyMessage = oAction.NotifyMessage
                    NoAction = True
                    ' Skipped entries still count toward the position shown as n/total.
                    Index += 1
                Else
                    If oAction.State = ActionInfo.ActionStateEnum.eCompleted Then
                        'Is it completed because of cancellation?
                        If mCancel Then
                            ' Yes.
                            mCancel = False
                            ' Turned into cancelled so the cancelled branch below reports it in
                            ' this same pass instead of raising Completed.
                            oAction.State = ActionInfo.ActionStateEnum.eCancelled
                        Else
                            ' No.
                            NoAction = True
                            fAgent.Value = fAgent.Max
                            RaiseEvent Completed(oAction.SessionID, UIStrings.SStr(UIStrings.safStrings.strCompleted))
                            fAgent.AddMessage(oAction.SessionID, UIStrings.SStr(UIStrings.safStrings.strCompleted) & " (" & If(oAction.Name <> "", oAction.Name, Server.Translate(oAction.SAFType, SAFLanguageEnum.enuENU, UIStrings.SAFLang)) & ")")
                            fAgent.NotifyMessage = UIStrings.SStr(UIStrings.safStrings.strCompleted)
                            Dim sCaption As String
                            If oAction.Name <> "" Then
                                sCaption = oAction.Name & vbCrLf
                            Else
                                sCaption = Server.Translate(oAction.SAFType, SAFLanguageEnum.enuENU, UIStrings.SAFLang) & vbCrLf
                            End If
                            fAgent.SetTooltip("")
                            fAgent.ShowBalloon(sCaption & UIStrings.SStr(UIStrings.safStrings.strCompleted), ToolTipIcon.Info)
                            ' Marking it skipped keeps the Completed event and balloon from
                            ' repeating on the next pass.
                            oAction.State = ActionInfo.ActionStateEnum.eSkipped
                        End If
                    End If
                    If oAction.State = ActionInfo.ActionStateEnum.eCancelled Then
                        mCancel = False
                        RaiseEvent Cancelled(oAction.SessionID, UIStrings.SStr(UIStrings.safStrings.strCancelled))
                        fAgent.AddMessage(oAction.SessionID, UIStrings.SStr(UIStrings.safStrings.strCancelled) & " (" & If(oAction.Name <> "", oAction.Name, Server.Translate(oAction.SAFType, SAFLanguageEnum.enuENU, UIStrings.SAFLang)) & ")")
                        NoAction = True
                        fAgent.SetTooltip("")
                        Dim lock As New Object()
                        SyncLock (lock)
                            oAction.State = ActionInfo.ActionStateEnum.eSkipped
                        End SyncLock
                    End If
                    If oAction.State = ActionInfo.ActionStateEnum.eError Then
                        RaiseEvent ErrorOccured(oAction.SessionID, oAction.ErrorDescription, oAction.ErrorNumber)
                        fAgent.AddMessage(oAction.SessionID, UIStrings.SStr(UIStrings.safStrings.strError) & " (" & If(oAction.Name <> "", oAction.Name, Server.Translate(oAction.SAFType, SAFLanguageEnum.enuENU, UIStrings.SAFLang)) & ")" & vbCrLf & oAction.ErrorDescription)
                        NoAction = True
                        Dim sCaption As String
                        If oAction.Name <> "" Then
                            sCaption = oAction.Name & vbCrLf
                        Else
                            sCaption = Server.Translate(oAction.SAFType, SAFLanguageEnum.enuENU, UIStrings.SAFLang) & vbCrLf
                        End If
                        fAgent.SetTooltip("")
                        fAgent.ShowBalloon(sCaption & UIStrings.SStr(UIStrings.safStrings.strError), ToolTipIcon.Error)
                        oAction.State = ActionInfo.ActionStateEnum.eSkipped
                    End If
                    If oAction.State = ActionInfo.ActionStateEnum.eAdded Then
                        fAgent.AllCompleted = False
                        NoAction = False
                        ' If the worker is busy, the entry stays added and is retried on a later
                        ' pass; Continue For also skips the position increment.
                        If mWorker.IsReady Then
                            mWorker.SetActionInfo(oAction)

                            fAgent.Value = 0
                            fAgent.Max = 0
                            fAgent.txtFunction.Text = Server.Translate(oAction.FuncName, SAFLanguageEnum.enuENU, UIStrings.SAFLang)
                            If oAction.Name <> "" Then
                                fAgent.txtTable.Text = oAction.Name
                            Else
                                fAgent.txtTable.Text = Server.Translate(oAction.SAFType, SAFLanguageEnum.enuENU, UIStrings.SAFLang)
                            End If
                            fAgent.txtSessionID.Text = CStr(oAction.SessionID)
                            ' e.g. the third entry of four shows 3/4.
                            fAgent.txtQueue.Text = (Index + 1) & "/" & dQueue.Count
                            CurrentAction = Index + 1
                            fAgent.SetTooltip("")

                            ' The work is posted to a new STA background thread's message loop, so
                            ' this handler returns to the window while the worker runs.
                            Dim s As New STAThread("SAF Agent")
                            s.BeginInvoke(
                                Sub()
                                    mWorker.StartWork()
                                End Sub, Nothing)
                            ' A cancel request left from the previous action is dropped once a new
                            ' action starts.
                            mCancel = False
                        Else
                            Continue For
                        End If
                    End If
                    Index += 1
                End If

            End If
        Next

        ' When queue is empty
        If dQueue.Count = 0 OrElse NoAction Then
            ' NoAction keeps the value set by the last entry that changed it, so the whole queue
            ' is cleared and the window told all is done when that entry was a finished one.
            dQueue.Clear()
            fAgent.AllCompleted = True
        End If
    End Sub


    Private Function CallBack(callerID As Integer, sCommand As String, Optional sMessage As String = "", Optional vParam As Object = Nothing) As Object Implements SAFTypeLibNET.ISAFCallback.CallBack
        Return Nothing
    End Function

    Private Function InputBox(callerID As Integer, ByRef Params As ISAFParams, Optional Buttons As SAFMsgBoxStyle = SAFMsgBoxStyle.MsgBoxOKCancel, Optional Title As String = "") As Boolean Implements SAFTypeLibNET.ISAFCallback.InputBox
        'Not yet implemented
    End Function

    Private Function MsgBox(callerID As Integer, Prompt As String, Optional Buttons As SAFMsgBoxStyle = SAFMsgBoxStyle.MsgBoxOK, Optional Title As String = "", Optional ByVal Helpfile As String = "", Optional ByVal Context As Integer = 0) As SAFTypeLibNET.SAFMsgBoxResult Implements SAFTypeLibNET.ISAFCallback.MsgBox
        ' Answers worker message boxes with the modal SAFMsgBox dialog.
        Return SAFMsgBox(Prompt, Buttons, Title, Helpfile, Context)
    End Function

    Private Function ISAFCallback_Notify(callerID As Integer, eNotify As enuSAFNotifies, Optional sMessage As String = "", Optional vParam As Object = Nothing) As Boolean Implements SAFTypeLibNET.ISAFCallback.Notify
        'Not yet implemented
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not fAgent Is Nothing Then
                    fAgent.Terminate()
                    fAgent.Dispose()
                    fAgent = Nothing
                End If
            End If
        End If
        ' The flag is set even when disposing is False, and only the window is released here; the
        ' queue and worker stay as they are.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

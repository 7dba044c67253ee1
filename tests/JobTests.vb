' One test a job of shared/JOBS.md, through SAFAction as the SAF application joins it.
Imports Mellaria.SAF.SAFAgent
Imports Mellaria.SAF.SAFTypeLibNET
Imports Mellaria.SAF.ServFunctions

''' <summary>
''' Each test builds a Host, queues actions on its SAFAction through AddAction or Host.Add, pumps
''' messages with WaitOutcomes or PumpUntil until the expected events have arrived, and then checks
''' the recorded outcome lines, notification lines, queue texts and agent window controls. Outcome
''' lines read "SessionID Event Message", so the expected strings join the SessionID with the event
''' name and text. The window and the events only advance while messages are dispatched on the
''' test's thread, and tests never run in parallel, so one Host at a time owns the message loop.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub RunOneAction()
        Using h As New Host
            ' ReturnID starts empty; the test keeps this FuncParams object so that it can later
            ' read back the ID 42 that the run wrote into it.
            Dim FuncParams = Host.NewParams("Steps", 2, "ReturnID", "")
            ' A nonzero SessionID of 5 is kept as given, as the first outcome line shows; Name is
            ' what the window log shows in parentheses.
            h.Action.AddAction(Host.NewParams("FuncName", "Recalc", "FuncParams", FuncParams, "SAFType", "Invoices", "ID", 42, "SessionID", 5, "Name", "Monthly invoices"))
            Assert.True(h.WaitOutcomes(1))
            Assert.Equal({"5 Completed Task completed"}, h.Outcomes)
            ' The fields are SessionID, notify kind, message, vParam and percent: Recalc opened
            ' its progress with a maximum of 2 at 0 percent.
            Assert.Contains("5 enuSAFNotifyProgress Recalc 2 0", h.Notifies)
            Assert.Equal("42", ParamsValue(FuncParams, "ReturnID"))
            For Each Line As String In {"Task added (Monthly invoices)", "Task started (Monthly invoices)", "Task completed (Monthly invoices)"}
                Assert.Contains(Line, h.Window.txtMessage.Text)
            Next
            ' The server's function fails on a step count that it can't read.
            h.Action.AddAction(Host.NewParams("FuncName", "Recalc", "FuncParams", Host.NewParams("Steps", "many"), "SAFType", "Invoices", "ID", 43, "SessionID", 6))
            Assert.True(h.WaitOutcomes(2))
            ' "many" cannot be converted to a step count, so the action ends as ErrorOccured, with
            ' the conversion message as its description and 13 as its number, the last field of
            ' the line.
            Assert.StartsWith("6 ErrorOccured Conversion from string ""many""", h.Outcomes(1))
            Assert.EndsWith(" 13", h.Outcomes(1))
        End Using
    End Sub

    <Fact>
    Public Sub QueueSeveralActions()
        Using h As New Host
            ' Host.Add always passes SessionID 0, and the fourth slot stays 0 until the
            ' resubmitted action's SessionID is read back.
            Dim SessionIDs = {h.Add("Invoices", "Recalc", 1, 2), h.Add("Orders", "Close", 2, 1), h.Add("Stock", "Count", 3, 1), 0}
            ' A SessionID already queued gets a new one too.
            Dim Again = Host.NewParams("FuncName", "Close", "FuncParams", Host.NewParams("Steps", 1), "SAFType", "Orders", "ID", 4, "SessionID", SessionIDs(0))
            ' AddAction overwrites the SessionID in Again's Params, even though the first action
            ' already holds that ID.
            h.Action.AddAction(Again)
            SessionIDs(3) = ParamsValue(Again, "SessionID")
            Assert.True(h.WaitOutcomes(4))
            Assert.DoesNotContain(0, SessionIDs)
            Assert.Equal(4, SessionIDs.Distinct().Count)
            Assert.Equal(SessionIDs.Select(Function(id) id & " Completed Task completed"), h.Outcomes)
            ' Queues keeps txtQueue at each outcome, so "n/4" shows the window counting each
            ' finished action against all four that were queued.
            Assert.Equal({"1/4", "2/4", "3/4", "4/4"}, h.Queues)
            Assert.Contains("Task completed (Stock)", h.Window.txtMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ProgressReachesCallerAndWindow()
        Using h As New Host
            Dim SessionID = h.Add("Invoices", "Recalc", 1, 4)
            ' With 4 steps, the label text of "step 2 of 4" comes from a SetProgress notify; the
            ' bar may already have moved on, hence the range check below.
            Assert.True(Host.PumpUntil(Function() h.Window.lblNotifyMessage.Text = "step 2 of 4"))
            Assert.Equal(4, h.Window.safProgress.Maximum)
            Assert.InRange(h.Window.safProgress.Value, 2, 4)
            Assert.True(h.WaitOutcomes(1))
            ' Step 2 of 4 is reported as 50 percent.
            Assert.Contains(SessionID & " enuSAFNotifySetProgress step 2 of 4 2 50", h.Notifies)
        End Using
    End Sub

    <Fact>
    Public Sub CancelStopsTheRunningAction()
        Using h As New Host
            ' 30 steps keep the action running long enough to be cancelled, and waiting for a
            ' value of at least 1 ensures that it has started.
            Dim SessionID = h.Add("Invoices", "Recalc", 1, 30)
            Assert.True(Host.PumpUntil(Function() h.Window.safProgress.Value >= 1))
            h.ClickTrayIcon()
            h.Window.cmdCancel.PerformClick()
            Assert.True(h.WaitOutcomes(1))
            Assert.Equal({SessionID & " Cancelled Task cancelled"}, h.Outcomes)
            ' Fewer than 10 of the 30 steps ran, so the cancel stopped the action well before its
            ' end.
            Assert.True(h.Window.safProgress.Value < 10)
            ' The caller cancels through the ActionInfo that AddAction returned.
            Dim Act = h.Action.AddAction(Host.NewParams("FuncName", "Recalc", "FuncParams", Host.NewParams("Steps", 30), "SAFType", "Invoices", "ID", 2, "SessionID", 0))
            ' NotifyValue on the returned ActionInfo follows the progress, so the cancel is sent
            ' only once the action is running.
            Assert.True(Host.PumpUntil(Function() Act.NotifyValue >= 1))
            Act.NotifyCancel = True
            Assert.True(h.WaitOutcomes(2))
            Assert.Equal(Act.SessionID & " Cancelled Task cancelled", h.Outcomes(1))
        End Using
    End Sub

    <Fact>
    Public Sub ServerQuestionsAnsweredWithoutUser()
        Using h As New Host
            Dim Question = h.Add("Orders", "Close", 7, 1, "Prompt", "Close the order?", "Buttons", MsgBoxStyle.YesNo)
            Dim Warning = h.Add("Stock", "Count", 8, 1, "Prompt", "Stock is low", "Buttons", MsgBoxStyle.Exclamation)
            Dim Returned = h.Add("Stock", "Count", 9, 1, "Prompt", "Stock is low", "Buttons", MsgBoxStyle.Exclamation, "ReturnID", "")
            Assert.True(h.WaitOutcomes(3))
            ' The YesNo question is answered No and still completes; the Exclamation warning
            ' without ReturnID ends as ErrorOccured with an empty description and number 0, while
            ' the same warning with ReturnID completes.
            Assert.Equal({Question & " Completed Task completed", Warning & " ErrorOccured  0", Returned & " Completed Task completed"}, h.Outcomes)
            Assert.Contains("Close the order? No", h.Window.txtMessage.Text)
            Assert.Contains("Stock is low OK", h.Window.txtMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LogonFailureIsReportedForEachAction()
        Using h As New Host(User:="")
            Dim First = h.Add("Invoices", "Recalc", 1, 1)
            Dim Second = h.Add("Orders", "Close", 2, 1)
            Assert.True(h.WaitOutcomes(2))
            ' Every queued action gets the same failure: LogonFailed, a line break, the server's
            ' message and the server's ErrNoUser number.
            Dim Failure As String = " ErrorOccured LogonFailed" & vbCrLf & "No user name was given for test " & SAFServer.SAFServ.ErrNoUser
            Assert.Equal({First & Failure, Second & Failure}, h.Outcomes)
        End Using
    End Sub

    <Fact>
    Public Sub LanguageOfTheLogonInfo()
        Using h As New Host(Lang:=4)
            Dim SessionID = h.Add("Invoices", "Recalc", 1, 1)
            Assert.True(h.WaitOutcomes(1))
            ' Lang 4 from the logon info switches both the outcome message and the window labels
            ' to that language's texts.
            Assert.Equal(SessionID & " Completed Arvutamine l" & ChrW(245) & "petatud", h.Outcomes(0))
            Assert.Equal("J" & ChrW(228) & "rjekord:", h.Window.lblQueue.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AgentWindow()
        Using h As New Host
            h.Add("Invoices", "Recalc", 1, 1)
            ' The window is created with the first action and is read by reflection, so it stays
            ' Nothing until then, and it starts hidden.
            Assert.True(Host.PumpUntil(Function() h.Window IsNot Nothing))
            Assert.False(h.Window.Visible)
            h.ClickTrayIcon()
            Assert.True(h.Window.Visible)
            Assert.True(h.WaitOutcomes(1))
            Assert.Contains(Application.OpenForms.Cast(Of Form), Function(b) b.Text = "Invoices" & vbCrLf & "Task completed")
            Assert.Equal("1/1", h.Window.txtQueue.Text)
            Assert.Equal("Invoices", h.Window.txtTable.Text)
            Assert.Equal("Recalc", h.Window.txtFunction.Text)
            ' Each log line starts with an HH:mm:ss time stamp.
            Dim Stamp = Date.ParseExact(h.Window.txtMessage.Lines(0).Substring(0, 8), "HH:mm:ss", Nothing)
            Assert.InRange(Stamp, Now.AddMinutes(-1), Now.AddMinutes(1))
            ' cmdCancel becomes "&OK" once all actions have completed, and a click on it then
            ' hides the window.
            Assert.True(Host.PumpUntil(Function() h.Window.cmdCancel.Text = "&OK"))
            h.Window.cmdClear.PerformClick()
            Assert.Equal("", h.Window.txtMessage.Text)
            h.Window.cmdCancel.PerformClick()
            Assert.False(h.Window.Visible)
            h.ClickTrayIcon()
            ' Closing the window only hides it; the same form is reused by later tray clicks.
            h.Window.Close()
            Assert.False(h.Window.Visible)
            Assert.False(h.Window.IsDisposed)
            h.ClickTrayIcon()
            h.Action.HideWindow()
            Assert.False(h.Window.Visible)
            Dim Icon As NotifyIcon = h.TrayIcon
            Assert.True(Icon.Visible)
            ' Disposing the action takes the tray icon off the screen.
            h.Action.Dispose()
            Assert.False(Icon.Visible)
        End Using
        ' The window closed after Terminate, as SAFAction's Cleanup does.
        Dim Errors As New List(Of Exception)
        ' Exceptions raised while the window closes after Terminate would reach
        ' Application.ThreadException, so collecting them and expecting none checks that this
        ' order of calls is handled.
        Dim OnError As Threading.ThreadExceptionEventHandler = Sub(s, e) Errors.Add(e.Exception)
        AddHandler Application.ThreadException, OnError
        Using h As New Host
            h.Add("Invoices", "Recalc", 1, 1)
            Assert.True(h.WaitOutcomes(1))
            h.ClickTrayIcon()
            h.Window.Terminate()
            h.Window.Close()
            RemoveHandler Application.ThreadException, OnError
            Assert.Empty(Errors)
        End Using
    End Sub

    <Fact>
    Public Sub SAFMessageBox()
        Using h As New Host
            Dim Shown As frmMsgBox = Nothing
            ' The timer ticks inside MsgBox's modal loop, waits for a visible frmMsgBox, activates
            ' it and clicks its active control, which is the default button.
            Dim t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Shown = Application.OpenForms.OfType(Of frmMsgBox).FirstOrDefault()
                                   If Shown Is Nothing OrElse Not Shown.Visible Then Exit Sub
                                   t.Stop()
                                   ' What a window manager does when the dialog gets the focus.
                                   GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Shown, {EventArgs.Empty})
                                   CType(Shown.ActiveControl, Button).PerformClick()
                               End Sub
            t.Start()
            Dim Answer = CType(h.Action, ISAFCallback).MsgBox(0, "Close the order?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2)
            ' DefaultButton2 makes No the active button, so the simulated click answers vbNo.
            Assert.Equal(SAFMsgBoxResult.vbNo, Answer)
            Assert.Equal("&No", Shown.cmdNo.Text)
            ' A fourth default button, which the box doesn't have, leaves the first.
            t.Start()
            Answer = CType(h.Action, ISAFCallback).MsgBox(0, "Close the order?", MsgBoxStyle.YesNoCancel Or 768)
            ' The box falls back to the first button, Yes.
            Assert.Equal(SAFMsgBoxResult.vbYes, Answer)
        End Using
    End Sub

End Class

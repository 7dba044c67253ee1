' The rules that the jobs rest on, each path once.
Imports System.Reflection
Imports Mellaria.SAF.SAFAgent
Imports Mellaria.SAF.SAFTypeLibNET

''' <summary>
''' The building blocks are tested directly, without a server: UIStrings looks up texts by language,
''' clsWorker answers server questions and tracks progress on an ActionInfo, frmAgent keeps its log
''' and progress bar, and frmMsgBox lays out its buttons, keys and prompt. UIStrings.SAFLang is a
''' global setting that each test reads through, so every test that checks texts sets it first.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub TextsFollowTheLanguage()
        UIStrings.SAFLang = SAFLanguageEnum.SAFEstLatin
        Assert.Equal("Ei", UIStrings.SStr(UIStrings.safStrings.strNo))
        UIStrings.SAFLang = SAFLanguageEnum.SAFEngLatin
        Assert.Equal("No", UIStrings.SStr(UIStrings.safStrings.strNo))
        ' A language value of 1, which has no texts of its own here, falls back to the English
        ' text.
        UIStrings.SAFLang = 1
        Assert.Equal("No", UIStrings.SStr(UIStrings.safStrings.strNo))
        ' strzFirst and strzLast only mark the ends of the list and have no text.
        Assert.Equal("", UIStrings.SStr(UIStrings.safStrings.strzFirst))
        Assert.Equal("", UIStrings.SStr(UIStrings.safStrings.strzLast))
    End Sub

    <Fact>
    Public Sub WorkerAnswersServerQuestions()
        UIStrings.SAFLang = SAFLanguageEnum.SAFEstLatin
        Dim Act As New ActionInfo
        Dim Worker As ISAFCallback = New clsWorker(Act)
        ' Without a user, YesNo and YesNoCancel are answered No and OKCancel is answered OK, and
        ' MsgBoxMessage records the prompt followed by the chosen caption in the current language.
        Assert.Equal(SAFMsgBoxResult.vbNo, Worker.MsgBox(0, "Close?", SAFMsgBoxStyle.vbYesNo))
        Assert.Equal("Close? Ei", Act.MsgBoxMessage)
        Assert.Equal(SAFMsgBoxResult.vbNo, Worker.MsgBox(0, "Save?", SAFMsgBoxStyle.vbYesNoCancel))
        Assert.Equal(SAFMsgBoxResult.vbOK, Worker.MsgBox(0, "Go on?", SAFMsgBoxStyle.vbOKCancel))
        Assert.Equal("Go on? OK", Act.MsgBoxMessage)
        ' The Exclamation flag overrides YesNo and answers OK.
        Assert.Equal(SAFMsgBoxResult.vbOK, Worker.MsgBox(0, "Stock is low", SAFMsgBoxStyle.vbExclamation Or SAFMsgBoxStyle.vbYesNo))
        Assert.Equal("Stock is low OK", Act.MsgBoxMessage)
    End Sub

    <Fact>
    Public Sub WorkerFollowsProgressUntilCancelled()
        Dim Act As New ActionInfo
        Dim Worker As ISAFCallback = New clsWorker(Act)
        Assert.True(Worker.Notify(0, enuSAFNotifies.enuSAFNotifyStartProgress, "Recalc", 10))
        Assert.Equal(10, Act.NotifyMax)
        Worker.Notify(0, enuSAFNotifies.enuSAFNotifySetProgress, "step", 4)
        Assert.Equal(4, Act.NotifyValue)
        ' IncProgress adds its value, so 4 + 3 = 7, and an empty message keeps the earlier "step";
        ' with no value given, the next call adds 1, giving 8.
        Worker.Notify(0, enuSAFNotifies.enuSAFNotifyIncProgress, "", 3)
        Assert.Equal(7, Act.NotifyValue)
        Assert.Equal("step", Act.NotifyMessage)
        Worker.Notify(0, enuSAFNotifies.enuSAFNotifyIncProgress)
        Assert.Equal(8, Act.NotifyValue)
        Act.NotifyCancel = True
        ' Once NotifyCancel is set, Notify answers False, which tells the server to stop, and the
        ' state becomes eCancelled.
        Assert.False(Worker.Notify(0, enuSAFNotifies.enuSAFNotifySetProgress))
        Assert.Equal(ActionInfo.ActionStateEnum.eCancelled, Act.State)
    End Sub

    <Fact>
    Public Sub AgentWindowLogAndProgress()
        UIStrings.SAFLang = SAFLanguageEnum.SAFEngLatin
        Dim f As New frmAgent
        Try
            f.AddMessage(1, "Task added")
            f.AddMessage(2, "Task started")
            f.AddMessage(1, "TASK ADDED")
            ' The third call repeats the first ID's message in other letter case and adds no line;
            ' after AllCompleted, the same message adds a line again.
            Assert.Equal(2, f.txtMessage.Lines.Length)
            f.AllCompleted = True
            Assert.Equal("&OK", f.cmdCancel.Text)
            f.AddMessage(1, "Task added")
            Assert.Equal(3, f.txtMessage.Lines.Length)
            f.AllCompleted = False
            Assert.Equal("&Cancel", f.cmdCancel.Text)
            f.Max = 10
            ' A Value above Max raises Max to that value, 10 becoming 15.
            f.Value = 15
            Assert.Equal(15, f.Max)
        Finally
            f.Terminate()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The captions from left to right, and the result that each button gives.
    ''' </summary>
    <Theory>
    <InlineData(MsgBoxStyle.OkOnly, "&OK=1")>
    <InlineData(MsgBoxStyle.OkCancel, "&OK=1 &Cancel=2")>
    <InlineData(MsgBoxStyle.AbortRetryIgnore, "&Abort=3 &Retry=4 &Ignore=5")>
    <InlineData(MsgBoxStyle.YesNoCancel, "&Yes=6 &No=7 &Cancel=2")>
    <InlineData(MsgBoxStyle.YesNo, "&Yes=6 &No=7")>
    <InlineData(MsgBoxStyle.RetryCancel, "&Retry=4 &Cancel=2")>
    Public Sub MessageBoxButtonsFollowTheStyle(Style As Integer, Buttons As String)
        UIStrings.SAFLang = SAFLanguageEnum.SAFEngLatin
        Using f As New frmMsgBox
            f.ShowBox("Prompt", Style)
            f.Show()
            ' Only the visible buttons count, sorted by position, and each Tag holds the result
            ' that the button gives.
            Dim Shown = f.Controls.OfType(Of Button).Where(Function(b) b.Visible).OrderBy(Function(b) b.Left)
            Assert.Equal(Buttons, String.Join(" ", Shown.Select(Function(b) b.Text & "=" & CInt(b.Tag))))
        End Using
    End Sub

    <Fact>
    Public Sub MessageBoxKeys()
        UIStrings.SAFLang = SAFLanguageEnum.SAFEngLatin
        Using f As New frmMsgBox
            f.ShowBox("Close the order?", MsgBoxStyle.YesNo)
            f.Show()
            ' The key "n" chooses No on a YesNo box, and Escape on an OK-only box gives OK.
            GetType(Form).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New KeyPressEventArgs("n"c)})
            Assert.Equal(SAFMsgBoxResult.vbNo, f.Clicked)
        End Using
        Using f As New frmMsgBox
            f.ShowBox("Done", MsgBoxStyle.OkOnly)
            f.Show()
            GetType(Form).GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Keys.Escape})
            Assert.Equal(SAFMsgBoxResult.vbOK, f.Clicked)
        End Using
    End Sub

    <Fact>
    Public Sub LongPromptsWrapAndScroll()
        Using f As New frmMsgBox
            f.ShowBox(String.Join(" ", Enumerable.Repeat("wide", 100)), MsgBoxStyle.OkOnly)
            f.Show()
            ' A single line of 100 words keeps the label width between 100 and 500 and shows
            ' txtPrompt; 100 lines cap the label height at 400 and show the scrolling txtPromptS.
            Assert.InRange(f.lblPrompt.Width, 100, 500)
            Assert.True(f.txtPrompt.Visible)
        End Using
        Using f As New frmMsgBox
            f.ShowBox(String.Join(vbCrLf, Enumerable.Repeat("tall", 100)), MsgBoxStyle.OkOnly)
            f.Show()
            Assert.Equal(400, f.lblPrompt.Height)
            Assert.True(f.txtPromptS.Visible)
        End Using
    End Sub

End Class

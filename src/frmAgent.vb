''' <summary>
''' Hosts a background agent's status window. A timer raises DoActions on each tick so the host can
''' do its work, and a tray NotifyIcon reopens the window when clicked. Incoming messages are
''' written to a log textbox with a timestamp, and Max and Value drive a progress bar. While the
''' form is visible, a user close only hides it, so the icon stays in the tray. Terminate disposes
''' the icon and stops the timer, and the icon's Disposed handler clears the field that FormClosed
''' later checks. AddMessage filters repeats through dMessages, which is emptied when AllCompleted
''' is set to True.
''' </summary>
Friend Class frmAgent
	Inherits System.Windows.Forms.Form
	Public Event DoActions()
    Public Event BtnClick(ByVal Cancel As Boolean)
	
	Private mInterval As Integer
	
	Private bAllCompleted As Boolean
    Private WithEvents mNotifyIcon As NotifyIcon

    Private mLastMessage As String
    ''' <summary>
    ''' Keys combine the session number and the message text, compared case-insensitively, so text
    ''' repeated from the same session that differs only by letter case is skipped.
    ''' </summary>
    Private dMessages As Dictionary(Of String, String)

    Public Sub New()
        ' El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
        Me.dMessages = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Me.mNotifyIcon = New NotifyIcon
        Me.mNotifyIcon.Icon = Me.Icon
        Me.mNotifyIcon.Visible = True

        txtMessage.Text = ""
        lblNotifyMessage.Text = ""
        lblFunction.Text = UIStrings.SStr(UIStrings.safStrings.strFuncName)
        lblQueue.Text = UIStrings.SStr(UIStrings.safStrings.strQueue)
        lblTable.Text = UIStrings.SStr(UIStrings.safStrings.strTable)
        lblSessionID.Text = UIStrings.SStr(UIStrings.safStrings.strSessionID)

        cmdCancel.Text = UIStrings.SStr(UIStrings.safStrings.str_cmdCancel)
        cmdClear.Text = UIStrings.SStr(UIStrings.safStrings.str_cmdClear)

    End Sub

	Public WriteOnly Property AllCompleted() As Boolean
		Set(ByVal Value As Boolean)
			bAllCompleted = Value
			If bAllCompleted Then
				Me.cmdCancel.Text = UIStrings.SStr(UIStrings.safStrings.str_cmdOK)
                ' Emptying the repeat filter lets the same session and message pairs be logged
                ' again in a later run.
                Me.dMessages.Clear()
			Else
				Me.cmdCancel.Text = UIStrings.SStr(UIStrings.safStrings.str_cmdCancel)
			End If
		End Set
	End Property

    Private Sub frmAgent_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Terminate may have disposed the icon already, and its Disposed handler cleared the field.
        If Me.mNotifyIcon Is Nothing Then Exit Sub
        Me.mNotifyIcon.Icon = Nothing
        Me.mNotifyIcon.Visible = False
        Me.mNotifyIcon.Dispose()
    End Sub
	Private Sub frmAgent_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
		On Error Resume Next

        ' The close is cancelled only while the window is shown; a close that arrives while it is
        ' hidden goes through, and FormClosed then releases the tray icon.
        If (Me.Visible) Then
            e.Cancel = True
            Me.Hide()
            Exit Sub
        End If
    End Sub

    Private Sub Form_Terminate_Renamed()
        On Error Resume Next
    End Sub
	
	Public Sub Terminate()
		On Error Resume Next
		
        mNotifyIcon.Visible = False
        ' Because of On Error Resume Next, a failure here still lets KillTimer and the hide run.
        mNotifyIcon.Icon.Dispose()
        mNotifyIcon.Icon = Nothing

        mNotifyIcon.Dispose()

        KillTimer()
        Me.Visible = False
    End Sub

    Private Sub tTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tTimer.Tick
        On Error Resume Next
        RaiseEvent DoActions()
    End Sub


    Public Sub StartTimer()
		On Error Resume Next
		tTimer.Stop()

		' An Interval of zero or less leaves the timer's existing interval in place.
		If mInterval > 0 Then
			tTimer.Interval = mInterval
		End If
		tTimer.Start()
	End Sub
	
	Public Sub KillTimer()
		On Error Resume Next

        tTimer.Stop()
	End Sub

    Private Sub mNotifyIcon_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNotifyIcon.BalloonTipClicked
        ShowWindow()
    End Sub
    Private Sub mNotifyIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNotifyIcon.Click
        Me.ShowWindow()
    End Sub

    Private Sub ShowWindow()
        TopLevel = True

        Me.Show()
        Me.BringToFront()
    End Sub
    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        txtMessage.Clear()
    End Sub

    Private Sub mNotifyIcon_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNotifyIcon.Disposed
        mNotifyIcon = Nothing
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        ' Passes True while the button still shows the Cancel caption, and False once AllCompleted
        ' has switched it to OK.
        RaiseEvent BtnClick(cmdCancel.Text = UIStrings.SStr(UIStrings.safStrings.str_cmdCancel))
    End Sub
  
    ''' <summary>
    ''' Add message, accumulating
    ''' </summary>
    ''' <param name="SessionID"></param>
    ''' <param name="Message"></param>
    ''' <remarks></remarks>
    Public Sub AddMessage(ByVal SessionID As Integer, ByVal Message As String)
        ' For example, session 3 with the text "Done" gives the key "3_Done", so the same text
        ' from session 4 is still accepted.
        Dim mKey As String = SessionID.ToString & "_" & Message

        If Not Me.dMessages.ContainsKey(mKey) Then
            Me.dMessages.Add(mKey, Message)
            Me.Message = Message
        End If

    End Sub
    Private Property Message() As String
        Get
            On Error Resume Next

            Message = txtMessage.Text
        End Get
        Set(ByVal Value As String)
            On Error Resume Next

            ' A value equal to the previous one is ignored, even if it came from another session.
            ' An empty string is recorded as the last message but is not appended.
            If mLastMessage <> Value AndAlso Value IsNot Nothing Then
                mLastMessage = Value
                Dim sCurrentMessage As String = VB6Helper.VB6Helper.Vb6Format(Now, "HH:MM:SS") & " " & Value

                If Len(Value) > 0 Then
                    ' A line break goes in only between entries, so the log never starts with a
                    ' blank line.
                    txtMessage.Text = txtMessage.Text & If(Len(txtMessage.Text) > 0, vbCrLf, "") & sCurrentMessage
                End If

                ' Moving the caret to the end and scrolling keeps the newest line in view.
                txtMessage.SelectionStart = Len(txtMessage.Text)
                txtMessage.ScrollToCaret()
            End If
        End Set
    End Property
    Public Property NotifyMessage() As String
        Get
            On Error Resume Next

            NotifyMessage = lblNotifyMessage.Text
        End Get
        Set(ByVal Value As String)
            On Error Resume Next

            lblNotifyMessage.Text = Value
        End Set
    End Property
    Public Property Max() As Integer
        Get
            On Error Resume Next

            Return safProgress.Maximum
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next

            ' The current value is lowered first to keep it inside the new range: setting Max to
            ' 50 while Value is 80 drops Value to 50.
            If Value < safProgress.Value Then
                safProgress.Value = Value
            End If

            safProgress.Maximum = Value
        End Set
    End Property
    Public Property Value() As Integer
        Get
            On Error Resume Next

            Return safProgress.Value
        End Get
        Set(ByVal Value2 As Integer)
            On Error Resume Next

            ' An out-of-range value widens the bar instead of being clamped: 120 against a Maximum
            ' of 100 raises Maximum to 120.
            If Value2 < safProgress.Minimum Then
                safProgress.Minimum = Value2
            ElseIf Value2 > safProgress.Maximum Then
                safProgress.Maximum = Value2
            End If

            safProgress.Value = Value2
        End Set
    End Property
	Public Property Interval() As Integer
		Get
			Interval = mInterval
		End Get
		Set(ByVal Value As Integer)
			mInterval = Value
		End Set
    End Property
    Public Sub SetTooltip(Optional ByVal sMessage As String = "")
        On Error Resume Next

        ' An omitted or empty argument clears the balloon text.
        If sMessage = "" Then
            Me.mNotifyIcon.BalloonTipText = ""
            Exit Sub
        End If
        Me.mNotifyIcon.BalloonTipText = sMessage
    End Sub
    Public Sub ShowBalloon(ByVal sMessage As String, ByVal tipIcon As ToolTipIcon)

        On Error Resume Next

        ' Shows the balloon with a 100 ms timeout and a fixed title.
        Me.mNotifyIcon.ShowBalloonTip(100, "SAF Agent", sMessage, tipIcon)
    End Sub
End Class

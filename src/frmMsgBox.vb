' A custom replacement for the standard message box. ShowBox reads the style bits to decide which
' of the three reusable buttons (cmdYes, cmdNo, cmdCancel) appear, with which captions and which
' result values in their Tag. It then applies caption overrides from an optional params object,
' measures the prompt, and sizes the form, icon, prompt control and buttons. After the form is
' shown, Activated picks the default button and Paint draws the icon. A click, or typing a
' button's access key, copies that button's Tag into Clicked and closes the form. ShowBox should
' run before the form is displayed, because those handlers read the state it leaves in mButtons,
' mDefaultButton, iconTop and ShowIco.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports Mellaria.SAF.ServFunctions
Imports Mellaria.SAF.SAFTypeLibNET
Imports Mellaria.SAF.SAFParamsTypeLib
Imports System.Drawing
Imports System.Windows.Forms
Imports Mellaria.SAF.SAFCompNET

Friend Class frmMsgBox
	Inherits SAFIForm
	
	''' <summary>
	''' Result for the caller to read after the form closes. It is set from the Tag of the chosen
	''' button and reset to 0 on Load, so closing the window any other way leaves 0.
	''' </summary>
	Public Clicked As SAFMsgBoxResult
	Public DontDisplay As Boolean
	''' <summary>
	''' Style bits: And 7 gives the button set, And MB_ICONMASK gives the icon, and And 768 gives
	''' the default-button choice.
	''' </summary>
	Private mButtons As SAFMsgBoxStyle
	''' <summary>
	''' 1-based slot of the Help button in the button row. Activated compares it with the
	''' default-button position (2, 3 or 4), and 0 means no slot.
	''' </summary>
	Private tShowHelp As Integer
	Private showDNDisplay As Boolean
	''' <summary>
	''' Vertical position of the icon, computed in ShowBox and used by Paint.
	''' </summary>
	Private iconTop As Integer
	Private ShowIco As Boolean
    ''' <summary>
    ''' Name of the button that Enter in a prompt box moves focus to. Set by ShowBox and Activated.
    ''' </summary>
    Private mDefaultButton As String = ""
	''' <summary>
	''' Stays False while InitializeComponent runs, so check-state changes made by the designer code
	''' are not written into the params.
	''' </summary>
	Private isInitialized As Boolean
	Private mParams As ISAFParams
    Private ShowReport As Boolean
    ''' <summary>
    ''' Layout sizes in pixels. c_whiteSpace is used both as the margin and as the icon's left
    ''' offset.
    ''' </summary>
    Private Const c_btnWidth As Integer = 85
    Private Const c_btnHeight As Integer = 27
    Private Const c_btnSpacing As Integer = 6
    Private Const c_whiteSpace As Integer = 14
    ''' <summary>
    ''' Above this width the prompt is measured with word wrap, and above c_maxLHeight it is clipped
    ''' and scrolled.
    ''' </summary>
    Private Const c_maxLWidth As Integer = 500
    Private Const c_maxLHeight As Integer = 400
    ''' <summary>
    ''' Masks the MsgBoxStyle icon values Critical (16), Question (32), Exclamation (48) and
    ''' Information (64).
    ''' </summary>
    Public Const MB_ICONMASK As Integer = 240

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
       Me.InitializeComponent()
		'set flag
		isInitialized = True
		'add any initialization after the InitializeComponent() call	
	End Sub
	
	''' <summary>
	''' Keeps the "DontDisplay" params entry in step with the check box, so the caller can read the
	''' user's choice back from the same params object.
	''' </summary>
	Private Sub chkDontDisplay_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDontDisplay.CheckStateChanged
		
		If isInitialized Then
			If mParams Is Nothing = False Then
				' The second "=" is a comparison, so the param receives True or False for whether
				' the box is checked.
				SAFServFunctions.ParamsValue(mParams, "DontDisplay") = chkDontDisplay.CheckState = CheckState.Checked
			End If
		End If
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' The Tag was set by ShowBox for the current style, so this button can report Cancel or
        ' Ignore depending on the button set.
        Clicked = Me.cmdCancel.Tag
        Me.Close()
	End Sub
	
	Private Sub cmdNo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNo.Click
        Clicked = Me.cmdNo.Tag
		Me.Close()
	End Sub
	
	Private Sub cmdYes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYes.Click
		' Holding Shift and Ctrl while clicking sets the global AcceptIgnore flag. Any other click
		' clears it, so the flag reflects only the last choice.
		If My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.CtrlKeyDown Then
            mdlGlobal.AcceptIgnore = True
		Else
            mdlGlobal.AcceptIgnore = False
		End If
        Clicked = Me.cmdYes.Tag
        Me.Close()
	End Sub
	
    Private Sub frmMsgBox_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		On Error Resume Next
        ' The 768 mask isolates DefaultButton1 (0), DefaultButton2 (256), DefaultButton3 (512) and
        ' the fourth position (768). DefaultButton1 only records cmdYes and does not move focus,
        ' and errors are ignored throughout.
        If (mButtons And 768) = MsgBoxStyle.DefaultButton1 Then
            mDefaultButton = "cmdYes"
        ElseIf (mButtons And 768) = MsgBoxStyle.DefaultButton2 Then
            ' When Help occupies the requested slot, it wins and the button set is not consulted.
            If tShowHelp = 2 Then
                Me.cmdHelp.Select()
                mDefaultButton = "cmdHelp"
                Exit Sub
            End If
            ' Example: YesNo with DefaultButton2 is 4 + 256 = 260. Then 260 And 768 = 256 and 260
            ' And 7 = 4, so cmdNo gets focus. For RetryCancel the second visible button is
            ' cmdCancel, because cmdYes is hidden.
            Select Case (mButtons And 7)
                Case MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle.YesNoCancel, MsgBoxStyle.YesNo
                    Me.cmdNo.Select()
                    mDefaultButton = "cmdNo"
                Case MsgBoxStyle.OkCancel, MsgBoxStyle.RetryCancel
                    Me.cmdCancel.Select()
                    mDefaultButton = "cmdCancel"
            End Select
        ElseIf (mButtons And 768) = MsgBoxStyle.DefaultButton3 Then
            If tShowHelp = 3 Then
                Me.cmdHelp.Select()
                mDefaultButton = "cmdHelp"
                Exit Sub
            End If
            ' Only three-button sets have a third button, and it is always cmdCancel.
            Select Case (mButtons And 7)
                Case MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle.YesNoCancel
                    Me.cmdCancel.Select()
                    mDefaultButton = "cmdCancel"
            End Select
        ElseIf (mButtons And 768) = 768 Then
            If tShowHelp = 4 Then
                Me.cmdHelp.Select()
                mDefaultButton = "cmdHelp"
            End If
        End If
		
	End Sub
	
	''' <summary>
	''' Acts as an access-key handler. It scans visible controls named "cmd…" for the character
	''' after the first "&amp;" in their caption. Option Compare Text makes the match
	''' case-insensitive, so typing "y" selects "&amp;Yes".
	''' </summary>
	Private Sub frmMsgBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Dim Ctrl As Control
		Dim i As Integer
		Dim a As Integer
		a = AscW(eventArgs.KeyChar)
		' Any error jumps to NotFound, which also runs after a normal loop, so the key is always
		' passed on.
		On Error GoTo NotFound
        For Each Ctrl In Me.Controls
            If VB.Left(Ctrl.Name, 3) = "cmd" Then
                If Ctrl.Visible Then
                    ' InStr is 1-based, so Mid at i + 1 reads the character after the ampersand.
                    ' For "&Yes", i = 1 and Mid returns "Y".
                    i = InStr(Ctrl.Text, "&")
                    If i > 0 Then
                        If Mid(Ctrl.Text, i + 1, 1) = ChrW(a) Then
                            ' Same Shift+Ctrl rule as a mouse click on Yes, but applied to
                            ' whichever button matched.
                            If My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.CtrlKeyDown Then
                                mdlGlobal.AcceptIgnore = True
                            Else
                                mdlGlobal.AcceptIgnore = False
                            End If
                            Clicked = Ctrl.Tag
                            Me.Close()
                            Exit For
                        End If
                    End If
                End If
            End If
        Next Ctrl
NotFound:
        ' The character is written back unchanged, and only a NUL character is marked as handled.
        eventArgs.KeyChar = ChrW(a)
        If a = 0 Then
            eventArgs.Handled = True
        End If
	End Sub
	
	
    Private Sub frmMsgBox_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		On Error Resume Next
        ' BackgroundColor is an OLE color value. Zero keeps the designer colors, and anything else
        ' recolors the form and both text boxes.
        If BackgroundColor <> 0 Then
            Me.BackColor = System.Drawing.ColorTranslator.FromOle(BackgroundColor)
            Me.txtPrompt.BackColor = System.Drawing.ColorTranslator.FromOle(BackgroundColor)
            Me.txtPromptS.BackColor = System.Drawing.ColorTranslator.FromOle(BackgroundColor)
        End If
		' Resetting here means a close without a button press reports 0.
		Clicked = 0
		
	End Sub
	
	Private Sub frmMsgBox_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
		
        ' ShowIco is set only when ShowBox placed an icon. The icon is drawn at the left margin
        ' and at the height ShowBox computed.
        If ShowIco Then
            eventArgs.Graphics.DrawIcon(ShowIconEx(mButtons), c_whiteSpace, iconTop)
        End If
	End Sub

    ''' <summary>
    ''' Buttons is passed by value. The icon bit added for OkOnly or YesNo changes only this copy
    ''' until it is stored in mButtons at the end. Every size and position here is recalculated from
    ''' the prompt on each call.
    ''' </summary>
    Friend Sub ShowBox(ByVal Prompt As String, Optional ByVal Buttons As SAFMsgBoxStyle = 0, Optional ByVal Title As String = "", Optional ByVal Helpfile As String = "", Optional ByVal Context As Integer = 0, Optional ByVal Params As ISAFParams = Nothing)
        Dim iconSet As Boolean
        Dim buttonCount As Integer
        Dim iconLeft As Integer
        Dim scrollPrompt As Boolean
        Dim yBtn As Integer
        Dim xBtn As Integer
        Dim nBtn As Integer
        Dim maxButtonWidth As Integer
        Dim yesBtn As Integer
        Dim maxTopBorder As Integer
        Dim maxClientWidth As Integer
        Dim maxClientHeight As Integer
        Dim promptLeft As Integer
        Dim textSize As System.Drawing.Size
        Dim promptText As String = ""
        mButtons = Buttons 'buttonValue
        iconSet = ((Buttons And MB_ICONMASK) <> 0)
        mParams = Params
        nBtn = 0
        buttonCount = 0
        ' The low three bits choose the button set. Values 6 and 7 have no MsgBoxStyle member and
        ' fall back to a single OK.
        Select Case (Buttons And 7)
            Case MsgBoxStyle.OkOnly, 6, 7
                buttonCount = 1
                Me.cmdYes.Visible = True
                Me.cmdYes.Text = UIStrings.SStr(UIStrings.safStrings.strmboxOK)
                Me.cmdYes.Tag = SAFMsgBoxResult.ssmboxOK
                Me.cmdNo.Visible = False
                Me.cmdCancel.Visible = False
                ' yesBtn, nBtn and xBtn are 1-based slot positions of the Yes, No and
                ' Cancel buttons in the row. A slot of 0 leaves that button where the designer put
                ' it.
                yesBtn = 1
                ' A single-OK box with no icon gets the Information icon.
                If iconSet = False Then
                    Buttons = Buttons Or MsgBoxStyle.Information
                    iconSet = True
                End If
                mDefaultButton = "cmdYes"
                ' Escape triggers the OK button, so it returns OK.
                Me.CancelButton = Me.cmdYes
            Case MsgBoxStyle.OkCancel 'vbOKCancel
                buttonCount = 2
                Me.cmdYes.Visible = True
                Me.cmdYes.Text = UIStrings.SStr(UIStrings.safStrings.strmboxOK)
                Me.cmdYes.Tag = SAFMsgBoxResult.ssmboxOK
                Me.cmdNo.Visible = False
                Me.cmdCancel.Visible = True
                Me.CancelButton = Me.cmdCancel
                Me.cmdCancel.Text = UIStrings.SStr(UIStrings.safStrings.strmboxCancel)
                Me.cmdCancel.Tag = SAFMsgBoxResult.ssmboxCancel
                yesBtn = 1
                xBtn = 2
                mDefaultButton = "cmdYes"
            Case MsgBoxStyle.AbortRetryIgnore 'vbAbortRetryIgnore
                buttonCount = 3
                Me.cmdYes.Visible = True
                Me.cmdYes.Text = UIStrings.SStr(UIStrings.safStrings.strmboxAbort)
                Me.cmdYes.Tag = MsgBoxResult.Abort
                Me.cmdNo.Visible = True
                Me.cmdNo.Text = UIStrings.SStr(UIStrings.safStrings.strmboxRetry)
                Me.cmdNo.Tag = SAFMsgBoxResult.ssmboxRetry
                Me.cmdCancel.Visible = True
                Me.cmdCancel.Text = UIStrings.SStr(UIStrings.safStrings.strmboxIgnore)
                Me.cmdCancel.Tag = MsgBoxResult.Ignore
                yesBtn = 1
                nBtn = 2
                xBtn = 3
            Case MsgBoxStyle.YesNoCancel 'vbYesNoCancel
                buttonCount = 3
                Me.cmdYes.Visible = True
                Me.cmdYes.Text = UIStrings.SStr(UIStrings.safStrings.strmboxYes)
                Me.cmdYes.Tag = SAFMsgBoxResult.ssmboxYes
                Me.cmdNo.Visible = True
                Me.cmdNo.Text = UIStrings.SStr(UIStrings.safStrings.strmboxNo)
                Me.cmdNo.Tag = SAFMsgBoxResult.ssmboxNo
                Me.cmdCancel.Visible = True
                Me.CancelButton = Me.cmdCancel
                Me.cmdCancel.Text = UIStrings.SStr(UIStrings.safStrings.strmboxCancel)
                Me.cmdCancel.Tag = SAFMsgBoxResult.ssmboxCancel
                yesBtn = 1
                nBtn = 2
                xBtn = 3
            Case MsgBoxStyle.YesNo 'vbYesNo
                buttonCount = 2
                Me.cmdYes.Visible = True
                Me.cmdYes.Text = UIStrings.SStr(UIStrings.safStrings.strmboxYes)
                Me.cmdYes.Tag = SAFMsgBoxResult.ssmboxYes
                Me.cmdNo.Visible = True
                Me.cmdNo.Text = UIStrings.SStr(UIStrings.safStrings.strmboxNo)
                Me.cmdNo.Tag = SAFMsgBoxResult.ssmboxNo
                Me.cmdCancel.Visible = False
                Me.CancelButton = Me.cmdCancel
                yesBtn = 1
                nBtn = 2
                ' A Yes/No box with no icon gets the Question icon.
                If iconSet = False Then
                    Buttons = Buttons Or MsgBoxStyle.Question
                    iconSet = True
                End If
            Case MsgBoxStyle.RetryCancel 'vbRetryCancel
                buttonCount = 2
                ' Retry uses cmdNo in slot 1, which keeps cmdCancel as the Cancel result in slot
                ' 2.
                Me.cmdYes.Visible = False
                Me.cmdNo.Visible = True
                Me.cmdNo.Text = UIStrings.SStr(UIStrings.safStrings.strmboxRetry)
                Me.cmdNo.Tag = SAFMsgBoxResult.ssmboxRetry
                Me.cmdCancel.Visible = True
                Me.CancelButton = Me.cmdCancel
                Me.cmdCancel.Text = UIStrings.SStr(UIStrings.safStrings.strmboxCancel)
                Me.cmdCancel.Tag = SAFMsgBoxResult.ssmboxCancel
                nBtn = 1
                xBtn = 2
        End Select
        Me.cmdHelp.Visible = False
        If mParams Is Nothing = False Then
            ' The "ShowDontDisplay" value is coerced with CBool, which also decides whether the
            ' check box row takes space in the layout.
            Me.showDNDisplay = CBool(SAFServFunctions.ParamsValue(mParams, "ShowDontDisplay"))
            If Me.showDNDisplay = True Then
                Me.chkDontDisplay.Text = UIStrings.SStr(UIStrings.safStrings.strmboxDontDisplay)
            End If
            'Caption for check box
            If mParams.Exists("chkDontDisplay") Then
                ' Each override applies only when its key exists and its caption is not empty.
                ' Otherwise the localized default stays.
                If Convert.ToString(SAFServFunctions.ParamsValue(mParams, "chkDontDisplay", "Caption")) <> "" Then
                    Me.chkDontDisplay.Text = Convert.ToString(SAFServFunctions.ParamsValue(mParams, "chkDontDisplay", "Caption"))
                End If
            End If
            'Caption for yes/ok button
            If mParams.Exists("cmdYes") Then
                If Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdYes", "Caption")) <> "" Then
                    Me.cmdYes.Text = Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdYes", "Caption"))
                End If
            End If
            'Caption for no button
            If mParams.Exists("cmdNo") Then
                If Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdNo", "Caption")) <> "" Then
                    Me.cmdNo.Text = Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdNo", "Caption"))
                End If
            End If
            'Caption for Cancel button
            If mParams.Exists("cmdCancel") Then
                If Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdCancel", "Caption")) <> "" Then
                    Me.cmdCancel.Text = Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdCancel", "Caption"))
                End If
            End If
            'Caption for Help button
            If mParams.Exists("cmdHelp") Then
                If Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdHelp", "Caption")) <> "" Then
                    Me.cmdHelp.Text = Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdHelp", "Caption"))
                End If
            End If
            'Caption for OK, if custom buttons overriden
            If mParams.Exists("cmdOK") Then
                ' Checked after cmdYes, so a non-empty cmdOK caption wins when both are given.
                If Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdOK", "Caption")) <> "" Then
                    Me.cmdYes.Text = Convert.ToString(SAFServFunctions.ParamsValue(mParams, "cmdOK", "Caption"))
                End If
            End If
        End If
        Me.chkDontDisplay.Visible = showDNDisplay
        'width of button row
        maxButtonWidth = (buttonCount * c_btnWidth) + ((buttonCount - 1) * c_btnSpacing)
        If iconSet Then
            ' The icon is 32 pixels wide plus a margin, so the prompt starts 46 pixels further
            ' right. maxTopBorder is the icon height, used as the minimum content height.
            iconLeft = 32 + c_whiteSpace
            maxTopBorder = 32
        End If
        ' With AutoSize on, the label's Width after the text is set is its natural single-line
        ' width, which is tested against c_maxLWidth.
        Me.lblPrompt.AutoSize = True
        promptText = Prompt
        'removed /r/n from beginning of prompt
        Do While VB.Left(promptText, 2) = vbCrLf
            promptText = VB.Right(promptText, Len(promptText) - 2)
        Loop
        'removed /r/n from end of prompt
        Do While VB.Right(promptText, 2) = vbCrLf
            promptText = VB.Left(promptText, Len(promptText) - 2)
        Loop
        'replaced All, with , ' to word wrap in label
        promptText = Replace(promptText, ", ", ",")
        promptText = Replace(promptText, ",", ", ")

        'SET TEXT
        Me.lblPrompt.Text = promptText
        Me.txtPrompt.Text = promptText
        Me.txtPromptS.Text = promptText

        If Me.lblPrompt.Width > c_maxLWidth Then
            ' Long text is wrapped within 500 pixels, and the result's height grows with the
            ' number of lines.
            textSize = System.Windows.Forms.TextRenderer.MeasureText(promptText, Me.lblPrompt.Font, New System.Drawing.Size(c_maxLWidth, 0), System.Windows.Forms.TextFormatFlags.WordBreak Or System.Windows.Forms.TextFormatFlags.TextBoxControl)
        Else
            textSize = System.Windows.Forms.TextRenderer.MeasureText(promptText, Me.lblPrompt.Font, New System.Drawing.Size(0, 0), System.Windows.Forms.TextFormatFlags.TextBoxControl)
        End If

        'set text field size
        Me.lblPrompt.AutoSize = False
        Me.lblPrompt.Width = textSize.Width
        Me.lblPrompt.Height = textSize.Height
        Me.txtPrompt.Width = Me.lblPrompt.Width

        'height of text control
        If lblPrompt.Height > c_maxLHeight Then
            ' A prompt taller than 400 is clipped to 400. scrollPrompt then switches the display to
            ' txtPromptS, which has a vertical scroll bar.
            lblPrompt.Height = c_maxLHeight
            scrollPrompt = True
        End If
        ' Content width is the icon offset plus the prompt width. Content height is the larger of
        ' the prompt height and the icon height.
        maxClientWidth = iconLeft + lblPrompt.Width
        maxClientHeight = If(lblPrompt.Height > maxTopBorder, lblPrompt.Height, maxTopBorder)
        If maxClientWidth > maxButtonWidth Then
            ' Centers the button row under wider content. Example: content 346 and two buttons 176
            ' give 14 + (346 - 176)/2 = 99.
            promptLeft = CInt(c_whiteSpace + (maxClientWidth - maxButtonWidth) / 2)
        Else
            promptLeft = c_whiteSpace
        End If
        With Me
            ' The form is wide enough for the wider of content and buttons, plus both margins and
            ' 6. Example: 346 + 28 + 6 = 380.
            .Width = If(maxClientWidth > maxButtonWidth, maxClientWidth + 2 * c_whiteSpace, maxButtonWidth + 2 * c_whiteSpace) + 6
            ' The height adds the button row, three margins, the window frame (the outer height
            ' minus the client height) and, if shown, a 28-pixel check box row.
            .Height = maxClientHeight + c_btnHeight + 3 * c_whiteSpace + (Me.Height - Me.ClientRectangle.Height) + If(showDNDisplay, (2 * c_whiteSpace), 0)
        End With
        If VB.Len(Title) > 0 Then
            Me.Text = Title
        End If
        If iconLeft > 0 Then
            ' A prompt shorter than the icon is centered against it. Example: a 16-pixel label
            ' gets a top of 14 + (32 - 16)/2 = 22, and buttons start at 32 + 28 = 60.
            If lblPrompt.Height < maxTopBorder Then
                iconTop = c_whiteSpace
                yBtn = maxTopBorder + 2 * c_whiteSpace
                ' Location-only SetBounds keeps the measured size. Both text boxes then copy the
                ' label's final bounds.
                Call lblPrompt.SetBounds(c_whiteSpace + iconLeft, CInt(c_whiteSpace + (maxTopBorder - lblPrompt.Height) / 2), 0, 0, BoundsSpecified.Location)

                Call txtPrompt.SetBounds(lblPrompt.Left, lblPrompt.Top, lblPrompt.Width, lblPrompt.Height)
                Call txtPromptS.SetBounds(lblPrompt.Left, lblPrompt.Top, lblPrompt.Width, lblPrompt.Height)
            Else
                ' For a taller prompt, the icon is centered against the prompt instead.
                iconTop = CInt((maxClientHeight - maxTopBorder) / 2 + c_whiteSpace)
                yBtn = maxClientHeight + 2 * c_whiteSpace
                Call lblPrompt.SetBounds(c_whiteSpace + iconLeft, c_whiteSpace, 0, 0, BoundsSpecified.Location)

                Call txtPrompt.SetBounds(lblPrompt.Left, lblPrompt.Top, lblPrompt.Width, lblPrompt.Height)
                Call txtPromptS.SetBounds(lblPrompt.Left, lblPrompt.Top, lblPrompt.Width, lblPrompt.Height)
            End If
        Else
            Call lblPrompt.SetBounds(c_whiteSpace, c_whiteSpace, 0, 0, BoundsSpecified.Location)

            Call txtPrompt.SetBounds(lblPrompt.Left, lblPrompt.Top, lblPrompt.Width, lblPrompt.Height)
            Call txtPromptS.SetBounds(lblPrompt.Left, lblPrompt.Top, lblPrompt.Width, lblPrompt.Height)

            yBtn = maxClientHeight + 2 * c_whiteSpace
        End If
        If Me.showDNDisplay Then
            ' The check box takes the row where the buttons would have been, and the buttons move
            ' down 28 pixels.
            Call chkDontDisplay.SetBounds(If(buttonCount > 1, promptLeft, lblPrompt.Left), yBtn, 0, 0, BoundsSpecified.Location)
            yBtn = yBtn + 2 * c_whiteSpace
        End If

        If (yesBtn > 0) Then
            ' Slot n starts at promptLeft + (n - 1)*91. Example: slot 3 is promptLeft + 182.
            Call cmdYes.SetBounds(promptLeft + ((yesBtn - 1) * (c_btnWidth + c_btnSpacing)), yBtn, c_btnWidth, c_btnHeight)
        End If
        If (nBtn > 0) Then
            Call cmdNo.SetBounds(promptLeft + ((nBtn - 1) * (c_btnWidth + c_btnSpacing)), yBtn, c_btnWidth, c_btnHeight)
        End If
        If (xBtn > 0) Then
            Call cmdCancel.SetBounds(promptLeft + ((xBtn - 1) * (c_btnWidth + c_btnSpacing)), yBtn, c_btnWidth, c_btnHeight)
        End If
        If tShowHelp > 0 Then
            Call cmdHelp.SetBounds(promptLeft + ((tShowHelp - 1) * (c_btnWidth + c_btnSpacing)), yBtn, c_btnWidth, c_btnHeight)
        End If
        ' Stored again because Buttons may have gained an icon bit, which Paint and Activated
        ' read.
        mButtons = Buttons
        Me.lblPrompt.Visible = False 'hide text prompt
        Me.txtPromptS.Visible = False
        Me.txtPrompt.Visible = False
        ' Mask 48 equals 32 only for Question. Question prompts use the label, even when clipped.
        ' Other prompts use the scrolling box when clipped and the plain box otherwise.
        If (Buttons And 48) = MsgBoxStyle.Question Then
            Me.lblPrompt.Visible = True 'show label prompt for questions
        ElseIf scrollPrompt Then
            Me.txtPromptS.Visible = True
        Else
            Me.txtPrompt.Visible = True
        End If
        If iconLeft > 0 Then Me.ShowIco = True
	End Sub

    ''' <summary>
    ''' On Enter, focus moves to the recorded default button. The keystroke itself is still passed
    ''' through unchanged.
    ''' </summary>
    Private Sub txtPrompt_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPrompt.KeyPress
        Dim KeyAscii As Integer = AscW(eventArgs.KeyChar)
        'initial cursor problems in dialogs
        'this will solve the initial focus problem.
        On Error Resume Next
        If KeyAscii = 13 Then
            Select Case mDefaultButton
                Case "cmdHelp"
                    Me.cmdHelp.Select()
                Case "cmdYes"
                    Me.cmdYes.Select()
                Case "cmdNo"
                    Me.cmdNo.Select()
                Case "cmdCancel"
                    Me.cmdCancel.Select()
            End Select
        End If
        eventArgs.KeyChar = ChrW(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same Enter handling as txtPrompt, for the scrolling prompt box.
    ''' </summary>
    Private Sub txtPromptS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPromptS.KeyPress
        Dim KeyAscii As Integer = AscW(eventArgs.KeyChar)
        'initial cursor problems in dialogs
        'this will solve the initial focus problem.
        On Error Resume Next
        If KeyAscii = 13 Then
            Select Case mDefaultButton
                Case "cmdHelp"
                    Me.cmdHelp.Select()
                Case "cmdYes"
                    Me.cmdYes.Select()
                Case "cmdNo"
                    Me.cmdNo.Select()
                Case "cmdCancel"
                    Me.cmdCancel.Select()
            End Select
        End If
        eventArgs.KeyChar = ChrW(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Maps the icon bits to a system icon. Critical is shown as Hand, and any unrecognized value
    ''' returns Nothing.
    ''' </summary>
    Private Shared Function ShowIconEx(ByVal whatIcon As SAFMsgBoxStyle) As System.Drawing.Icon
        Select Case (whatIcon And MB_ICONMASK)
            Case MsgBoxStyle.Critical
                Return System.Drawing.SystemIcons.Hand
            Case MsgBoxStyle.Information
                Return System.Drawing.SystemIcons.Information
            Case MsgBoxStyle.Question
                Return System.Drawing.SystemIcons.Question
            Case MsgBoxStyle.Exclamation
                Return System.Drawing.SystemIcons.Exclamation
            Case Else
                Return Nothing
        End Select
    End Function
End Class

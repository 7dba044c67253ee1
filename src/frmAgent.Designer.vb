<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAgent
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			Static fTerminateCalled As Boolean
			If Not fTerminateCalled Then
				Form_Terminate_Renamed()
				fTerminateCalled = True
			End If
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
#End Region
#Region "Windows Form Designer generated code "
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAgent))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtMessage = New System.Windows.Forms.TextBox
		Me.txtFunction = New System.Windows.Forms.TextBox
		Me.txtTable = New System.Windows.Forms.TextBox
		Me.txtSessionID = New System.Windows.Forms.TextBox
		Me.txtQueue = New System.Windows.Forms.TextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.tTimer = New System.Windows.Forms.Timer(components)
		Me.safProgress = New System.Windows.Forms.ProgressBar
		Me.lblFunction = New System.Windows.Forms.Label
		Me.lblTable = New System.Windows.Forms.Label
		Me.lblSessionID = New System.Windows.Forms.Label
		Me.lblQueue = New System.Windows.Forms.Label
		Me.lblNotifyMessage = New System.Windows.Forms.Label
		Me.cmdClear = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'txtMessage
		'
		Me.txtMessage.AcceptsReturn = True
		Me.txtMessage.BackColor = System.Drawing.SystemColors.Window
		Me.txtMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtMessage.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMessage.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMessage.Location = New System.Drawing.Point(20, 100)
		Me.txtMessage.MaxLength = 0
		Me.txtMessage.Multiline = True
		Me.txtMessage.Name = "txtMessage"
		Me.txtMessage.ReadOnly = True
		Me.txtMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtMessage.Size = New System.Drawing.Size(392, 162)
		Me.txtMessage.TabIndex = 11
		'
		'txtFunction
		'
		Me.txtFunction.AcceptsReturn = True
		Me.txtFunction.BackColor = System.Drawing.SystemColors.Window
		Me.txtFunction.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtFunction.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFunction.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFunction.Location = New System.Drawing.Point(110, 70)
		Me.txtFunction.MaxLength = 0
		Me.txtFunction.Name = "txtFunction"
		Me.txtFunction.ReadOnly = True
		Me.txtFunction.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFunction.Size = New System.Drawing.Size(302, 22)
		Me.txtFunction.TabIndex = 10
		'
		'txtTable
		'
		Me.txtTable.AcceptsReturn = True
		Me.txtTable.BackColor = System.Drawing.SystemColors.Window
		Me.txtTable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtTable.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTable.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTable.Location = New System.Drawing.Point(110, 40)
		Me.txtTable.MaxLength = 0
		Me.txtTable.Name = "txtTable"
		Me.txtTable.ReadOnly = True
		Me.txtTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTable.Size = New System.Drawing.Size(302, 22)
		Me.txtTable.TabIndex = 9
		'
		'txtSessionID
		'
		Me.txtSessionID.AcceptsReturn = True
		Me.txtSessionID.BackColor = System.Drawing.SystemColors.Window
		Me.txtSessionID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtSessionID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSessionID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSessionID.Location = New System.Drawing.Point(230, 330)
		Me.txtSessionID.MaxLength = 0
		Me.txtSessionID.Name = "txtSessionID"
		Me.txtSessionID.ReadOnly = True
		Me.txtSessionID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSessionID.Size = New System.Drawing.Size(62, 22)
		Me.txtSessionID.TabIndex = 8
		Me.txtSessionID.Visible = False
		'
		'txtQueue
		'
		Me.txtQueue.AcceptsReturn = True
		Me.txtQueue.BackColor = System.Drawing.SystemColors.Window
		Me.txtQueue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtQueue.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtQueue.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtQueue.Location = New System.Drawing.Point(110, 10)
		Me.txtQueue.MaxLength = 0
		Me.txtQueue.Name = "txtQueue"
		Me.txtQueue.ReadOnly = True
		Me.txtQueue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtQueue.Size = New System.Drawing.Size(302, 22)
		Me.txtQueue.TabIndex = 7
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(310, 330)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(102, 29)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'tTimer
		'
		Me.tTimer.Interval = 200
		'
		'safProgress
		'
		Me.safProgress.Location = New System.Drawing.Point(20, 289)
		Me.safProgress.Name = "safProgress"
		Me.safProgress.Size = New System.Drawing.Size(389, 24)
		Me.safProgress.TabIndex = 0
		'
		'lblFunction
		'
		Me.lblFunction.BackColor = System.Drawing.SystemColors.Control
		Me.lblFunction.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFunction.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFunction.Location = New System.Drawing.Point(20, 70)
		Me.lblFunction.Name = "lblFunction"
		Me.lblFunction.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFunction.Size = New System.Drawing.Size(82, 22)
		Me.lblFunction.TabIndex = 6
		Me.lblFunction.Text = "Function:"
		'
		'lblTable
		'
		Me.lblTable.BackColor = System.Drawing.SystemColors.Control
		Me.lblTable.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTable.Location = New System.Drawing.Point(20, 40)
		Me.lblTable.Name = "lblTable"
		Me.lblTable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTable.Size = New System.Drawing.Size(82, 22)
		Me.lblTable.TabIndex = 5
		Me.lblTable.Text = "Table:"
		'
		'lblSessionID
		'
		Me.lblSessionID.BackColor = System.Drawing.SystemColors.Control
		Me.lblSessionID.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSessionID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSessionID.Location = New System.Drawing.Point(150, 330)
		Me.lblSessionID.Name = "lblSessionID"
		Me.lblSessionID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSessionID.Size = New System.Drawing.Size(62, 22)
		Me.lblSessionID.TabIndex = 4
		Me.lblSessionID.Text = "SessionID:"
		Me.lblSessionID.Visible = False
		'
		'lblQueue
		'
		Me.lblQueue.BackColor = System.Drawing.SystemColors.Control
		Me.lblQueue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblQueue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblQueue.Location = New System.Drawing.Point(20, 10)
		Me.lblQueue.Name = "lblQueue"
		Me.lblQueue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblQueue.Size = New System.Drawing.Size(82, 22)
		Me.lblQueue.TabIndex = 3
		Me.lblQueue.Text = "Queue:"
		'
		'lblNotifyMessage
		'
		Me.lblNotifyMessage.BackColor = System.Drawing.Color.Transparent
		Me.lblNotifyMessage.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNotifyMessage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNotifyMessage.Location = New System.Drawing.Point(22, 270)
		Me.lblNotifyMessage.Name = "lblNotifyMessage"
		Me.lblNotifyMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNotifyMessage.Size = New System.Drawing.Size(318, 19)
		Me.lblNotifyMessage.TabIndex = 1
		Me.lblNotifyMessage.Text = "'m doing something..."
		'
		'cmdClear
		'
		Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClear.Location = New System.Drawing.Point(20, 330)
		Me.cmdClear.Name = "cmdClear"
		Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClear.Size = New System.Drawing.Size(102, 29)
		Me.cmdClear.TabIndex = 12
		Me.cmdClear.Text = "Clear"
		Me.cmdClear.UseVisualStyleBackColor = True
		'
		'frmAgent
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(430, 375)
		Me.Controls.Add(Me.cmdClear)
		Me.Controls.Add(Me.txtMessage)
		Me.Controls.Add(Me.txtFunction)
		Me.Controls.Add(Me.txtTable)
		Me.Controls.Add(Me.txtSessionID)
		Me.Controls.Add(Me.txtQueue)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.safProgress)
		Me.Controls.Add(Me.lblFunction)
		Me.Controls.Add(Me.lblTable)
		Me.Controls.Add(Me.lblSessionID)
		Me.Controls.Add(Me.lblQueue)
		Me.Controls.Add(Me.lblNotifyMessage)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 37)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAgent"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = "SAF Agent"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents txtMessage As System.Windows.Forms.TextBox
	Public WithEvents txtFunction As System.Windows.Forms.TextBox
	Public WithEvents txtTable As System.Windows.Forms.TextBox
	Public WithEvents txtSessionID As System.Windows.Forms.TextBox
	Public WithEvents txtQueue As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents tTimer As System.Windows.Forms.Timer
	Public WithEvents safProgress As System.Windows.Forms.ProgressBar
	Public WithEvents lblFunction As System.Windows.Forms.Label
	Public WithEvents lblTable As System.Windows.Forms.Label
	Public WithEvents lblSessionID As System.Windows.Forms.Label
	Public WithEvents lblQueue As System.Windows.Forms.Label
	Public WithEvents lblNotifyMessage As System.Windows.Forms.Label
	Public WithEvents cmdClear As System.Windows.Forms.Button
#End Region 
End Class

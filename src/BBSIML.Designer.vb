<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BBSIML
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BBSIML))
        Me.lblReqCnt = New System.Windows.Forms.Label()
        Me.lbl_cnt = New System.Windows.Forms.Label()
        Me.chkbox_ErrLog = New System.Windows.Forms.CheckBox()
        Me.chkBox_MessLog = New System.Windows.Forms.CheckBox()
        Me.lbl_RemoteStatus = New System.Windows.Forms.Label()
        Me.lbl_CTCLStatus = New System.Windows.Forms.Label()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblReqCnt
        '
        Me.lblReqCnt.AutoSize = True
        Me.lblReqCnt.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReqCnt.Location = New System.Drawing.Point(22, 83)
        Me.lblReqCnt.Name = "lblReqCnt"
        Me.lblReqCnt.Size = New System.Drawing.Size(114, 13)
        Me.lblReqCnt.TabIndex = 2
        Me.lblReqCnt.Text = "Receive Records"
        '
        'lbl_cnt
        '
        Me.lbl_cnt.AutoSize = True
        Me.lbl_cnt.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_cnt.Location = New System.Drawing.Point(151, 83)
        Me.lbl_cnt.Name = "lbl_cnt"
        Me.lbl_cnt.Size = New System.Drawing.Size(15, 13)
        Me.lbl_cnt.TabIndex = 3
        Me.lbl_cnt.Text = "0"
        '
        'chkbox_ErrLog
        '
        Me.chkbox_ErrLog.AutoSize = True
        Me.chkbox_ErrLog.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkbox_ErrLog.Location = New System.Drawing.Point(22, 22)
        Me.chkbox_ErrLog.Name = "chkbox_ErrLog"
        Me.chkbox_ErrLog.Size = New System.Drawing.Size(87, 17)
        Me.chkbox_ErrLog.TabIndex = 6
        Me.chkbox_ErrLog.Text = "Error Log"
        Me.chkbox_ErrLog.UseVisualStyleBackColor = True
        '
        'chkBox_MessLog
        '
        Me.chkBox_MessLog.AutoSize = True
        Me.chkBox_MessLog.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBox_MessLog.Location = New System.Drawing.Point(151, 22)
        Me.chkBox_MessLog.Name = "chkBox_MessLog"
        Me.chkBox_MessLog.Size = New System.Drawing.Size(109, 17)
        Me.chkBox_MessLog.TabIndex = 7
        Me.chkBox_MessLog.Text = "Message Log"
        Me.chkBox_MessLog.UseVisualStyleBackColor = True
        '
        'lbl_RemoteStatus
        '
        Me.lbl_RemoteStatus.AutoSize = True
        Me.lbl_RemoteStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_RemoteStatus.Location = New System.Drawing.Point(19, 135)
        Me.lbl_RemoteStatus.Name = "lbl_RemoteStatus"
        Me.lbl_RemoteStatus.Size = New System.Drawing.Size(149, 13)
        Me.lbl_RemoteStatus.TabIndex = 8
        Me.lbl_RemoteStatus.Text = "Remote Server Status"
        '
        'lbl_CTCLStatus
        '
        Me.lbl_CTCLStatus.AutoSize = True
        Me.lbl_CTCLStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_CTCLStatus.Location = New System.Drawing.Point(19, 197)
        Me.lbl_CTCLStatus.Name = "lbl_CTCLStatus"
        Me.lbl_CTCLStatus.Size = New System.Drawing.Size(83, 13)
        Me.lbl_CTCLStatus.TabIndex = 9
        Me.lbl_CTCLStatus.Text = "CTCL Status"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.BalloonTipText = "IBSS IML"
        Me.NotifyIcon1.BalloonTipTitle = "IBSS IML"
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "iBSS IML 1.01"
        Me.NotifyIcon1.Visible = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 3000
        '
        'BBSIML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 266)
        Me.Controls.Add(Me.lbl_CTCLStatus)
        Me.Controls.Add(Me.lbl_RemoteStatus)
        Me.Controls.Add(Me.chkBox_MessLog)
        Me.Controls.Add(Me.chkbox_ErrLog)
        Me.Controls.Add(Me.lbl_cnt)
        Me.Controls.Add(Me.lblReqCnt)
        Me.MaximizeBox = False
        Me.Name = "BBSIML"
        Me.Text = "BBSIML Ver 1.01"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblReqCnt As System.Windows.Forms.Label
    Friend WithEvents lbl_cnt As System.Windows.Forms.Label
    Friend WithEvents chkbox_ErrLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkBox_MessLog As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_RemoteStatus As System.Windows.Forms.Label
    Friend WithEvents lbl_CTCLStatus As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class

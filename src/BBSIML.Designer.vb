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
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.lbl_CTCLStatus = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MesaageLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProxyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsiniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaDownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomDownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TMR_SENDMSGTOSERVER = New System.Windows.Forms.Timer(Me.components)
        Me.lbl_BroadCastMsg = New System.Windows.Forms.Label()
        Me.lbl_RemoteStatus = New System.Windows.Forms.Label()
        Me.pnl_CustomDownload = New System.Windows.Forms.Panel()
        Me.btn_download = New System.Windows.Forms.Button()
        Me.txt_orderno = New System.Windows.Forms.TextBox()
        Me.lbl_orderno = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.pnl_CustomDownload.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.BalloonTipText = "OTD Ver 3.1"
        Me.NotifyIcon1.BalloonTipTitle = "OTD Ver 3.1"
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Trade Message 3.1"
        Me.NotifyIcon1.Visible = True
        '
        'lbl_CTCLStatus
        '
        Me.lbl_CTCLStatus.AutoSize = True
        Me.lbl_CTCLStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_CTCLStatus.Location = New System.Drawing.Point(22, 120)
        Me.lbl_CTCLStatus.Name = "lbl_CTCLStatus"
        Me.lbl_CTCLStatus.Size = New System.Drawing.Size(0, 13)
        Me.lbl_CTCLStatus.TabIndex = 8
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolStripMenuItem, Me.DownloadToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(429, 24)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuToolStripMenuItem
        '
        Me.MenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MesaageLogToolStripMenuItem, Me.ProxyToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.MenuToolStripMenuItem.Name = "MenuToolStripMenuItem"
        Me.MenuToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.MenuToolStripMenuItem.Text = "Menu"
        '
        'MesaageLogToolStripMenuItem
        '
        Me.MesaageLogToolStripMenuItem.Name = "MesaageLogToolStripMenuItem"
        Me.MesaageLogToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.MesaageLogToolStripMenuItem.Text = "Error Log"
        '
        'ProxyToolStripMenuItem
        '
        Me.ProxyToolStripMenuItem.Name = "ProxyToolStripMenuItem"
        Me.ProxyToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.ProxyToolStripMenuItem.Text = "Proxy"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'DownloadToolStripMenuItem
        '
        Me.DownloadToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsiniToolStripMenuItem, Me.DeltaDownloadToolStripMenuItem, Me.CustomDownloadToolStripMenuItem})
        Me.DownloadToolStripMenuItem.Name = "DownloadToolStripMenuItem"
        Me.DownloadToolStripMenuItem.Size = New System.Drawing.Size(73, 20)
        Me.DownloadToolStripMenuItem.Text = "Download"
        '
        'SettingsiniToolStripMenuItem
        '
        Me.SettingsiniToolStripMenuItem.Name = "SettingsiniToolStripMenuItem"
        Me.SettingsiniToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.SettingsiniToolStripMenuItem.Text = "Settings.ini"
        '
        'DeltaDownloadToolStripMenuItem
        '
        Me.DeltaDownloadToolStripMenuItem.Name = "DeltaDownloadToolStripMenuItem"
        Me.DeltaDownloadToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.DeltaDownloadToolStripMenuItem.Text = "Delta Download"
        '
        'CustomDownloadToolStripMenuItem
        '
        Me.CustomDownloadToolStripMenuItem.Name = "CustomDownloadToolStripMenuItem"
        Me.CustomDownloadToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.CustomDownloadToolStripMenuItem.Text = "Custom Download"
        '
        'TMR_SENDMSGTOSERVER
        '
        Me.TMR_SENDMSGTOSERVER.Enabled = True
        Me.TMR_SENDMSGTOSERVER.Interval = 300000
        '
        'lbl_BroadCastMsg
        '
        Me.lbl_BroadCastMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_BroadCastMsg.ForeColor = System.Drawing.Color.Red
        Me.lbl_BroadCastMsg.Location = New System.Drawing.Point(13, 27)
        Me.lbl_BroadCastMsg.Name = "lbl_BroadCastMsg"
        Me.lbl_BroadCastMsg.Size = New System.Drawing.Size(405, 40)
        Me.lbl_BroadCastMsg.TabIndex = 15
        '
        'lbl_RemoteStatus
        '
        Me.lbl_RemoteStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_RemoteStatus.Location = New System.Drawing.Point(10, 72)
        Me.lbl_RemoteStatus.Name = "lbl_RemoteStatus"
        Me.lbl_RemoteStatus.Size = New System.Drawing.Size(405, 56)
        Me.lbl_RemoteStatus.TabIndex = 16
        Me.lbl_RemoteStatus.Text = "Remote Server Status"
        '
        'pnl_CustomDownload
        '
        Me.pnl_CustomDownload.BackColor = System.Drawing.Color.Silver
        Me.pnl_CustomDownload.Controls.Add(Me.btn_download)
        Me.pnl_CustomDownload.Controls.Add(Me.txt_orderno)
        Me.pnl_CustomDownload.Controls.Add(Me.lbl_orderno)
        Me.pnl_CustomDownload.Location = New System.Drawing.Point(12, 148)
        Me.pnl_CustomDownload.Name = "pnl_CustomDownload"
        Me.pnl_CustomDownload.Size = New System.Drawing.Size(406, 80)
        Me.pnl_CustomDownload.TabIndex = 17
        '
        'btn_download
        '
        Me.btn_download.Location = New System.Drawing.Point(116, 49)
        Me.btn_download.Name = "btn_download"
        Me.btn_download.Size = New System.Drawing.Size(103, 23)
        Me.btn_download.TabIndex = 2
        Me.btn_download.Text = "Download"
        Me.btn_download.UseVisualStyleBackColor = True
        '
        'txt_orderno
        '
        Me.txt_orderno.Location = New System.Drawing.Point(175, 20)
        Me.txt_orderno.Name = "txt_orderno"
        Me.txt_orderno.Size = New System.Drawing.Size(217, 20)
        Me.txt_orderno.TabIndex = 1
        '
        'lbl_orderno
        '
        Me.lbl_orderno.AutoSize = True
        Me.lbl_orderno.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_orderno.Location = New System.Drawing.Point(7, 22)
        Me.lbl_orderno.Name = "lbl_orderno"
        Me.lbl_orderno.Size = New System.Drawing.Size(155, 13)
        Me.lbl_orderno.TabIndex = 0
        Me.lbl_orderno.Text = "Please Enter Order No:"
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.ForeColor = System.Drawing.Color.Red
        Me.lblDate.Location = New System.Drawing.Point(327, 28)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(34, 13)
        Me.lblDate.TabIndex = 18
        Me.lblDate.Text = "Date"
        '
        'BBSIML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(429, 136)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.pnl_CustomDownload)
        Me.Controls.Add(Me.lbl_RemoteStatus)
        Me.Controls.Add(Me.lbl_BroadCastMsg)
        Me.Controls.Add(Me.lbl_CTCLStatus)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "BBSIML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ONLINE TRADE DOWNLOAD - BANK Ver 3.1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.pnl_CustomDownload.ResumeLayout(False)
        Me.pnl_CustomDownload.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents lbl_CTCLStatus As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MesaageLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TMR_SENDMSGTOSERVER As System.Windows.Forms.Timer
    Friend WithEvents lbl_BroadCastMsg As System.Windows.Forms.Label
    Friend WithEvents lbl_RemoteStatus As System.Windows.Forms.Label
    Friend WithEvents DownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsiniToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProxyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeltaDownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomDownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnl_CustomDownload As System.Windows.Forms.Panel
    Friend WithEvents lbl_orderno As System.Windows.Forms.Label
    Friend WithEvents txt_orderno As System.Windows.Forms.TextBox
    Friend WithEvents btn_download As System.Windows.Forms.Button
    Friend WithEvents lblDate As System.Windows.Forms.Label

End Class

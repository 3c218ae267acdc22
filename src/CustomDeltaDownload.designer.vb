<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomDeltaDownload
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_download = New System.Windows.Forms.Button()
        Me.lbl_customdownload = New System.Windows.Forms.Label()
        Me.txt_orderno = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btn_download)
        Me.GroupBox1.Controls.Add(Me.lbl_customdownload)
        Me.GroupBox1.Controls.Add(Me.txt_orderno)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 143)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Custom Delta Download"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(172, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "lblmessage"
        '
        'btn_download
        '
        Me.btn_download.Location = New System.Drawing.Point(137, 97)
        Me.btn_download.Name = "btn_download"
        Me.btn_download.Size = New System.Drawing.Size(116, 23)
        Me.btn_download.TabIndex = 2
        Me.btn_download.Text = "Download"
        Me.btn_download.UseVisualStyleBackColor = True
        '
        'lbl_customdownload
        '
        Me.lbl_customdownload.AutoSize = True
        Me.lbl_customdownload.Location = New System.Drawing.Point(16, 64)
        Me.lbl_customdownload.Name = "lbl_customdownload"
        Me.lbl_customdownload.Size = New System.Drawing.Size(183, 13)
        Me.lbl_customdownload.TabIndex = 1
        Me.lbl_customdownload.Text = "Please Enter Order No To Download:"
        '
        'txt_orderno
        '
        Me.txt_orderno.Location = New System.Drawing.Point(223, 61)
        Me.txt_orderno.MaxLength = 50
        Me.txt_orderno.Name = "txt_orderno"
        Me.txt_orderno.Size = New System.Drawing.Size(212, 20)
        Me.txt_orderno.TabIndex = 0
        '
        'CustomDeltaDownload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(475, 167)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "CustomDeltaDownload"
        Me.Text = "CustomDeltaDownload"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_download As System.Windows.Forms.Button
    Friend WithEvents lbl_customdownload As System.Windows.Forms.Label
    Friend WithEvents txt_orderno As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

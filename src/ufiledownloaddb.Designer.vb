<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ufiledownloaddb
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ufiledownloaddb))
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblpath = New System.Windows.Forms.Label()
        Me.lblclickpath = New System.Windows.Forms.Label()
        Me.btncancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtdb = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbltime1 = New System.Windows.Forms.Label()
        Me.lblTimeNow = New System.Windows.Forms.Label()
        Me.lblvalue = New System.Windows.Forms.Label()
        Me.lblfile = New System.Windows.Forms.Label()
        Me.prgbar = New System.Windows.Forms.ProgressBar()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel2.Controls.Add(Me.lblpath)
        Me.Panel2.Controls.Add(Me.lblclickpath)
        Me.Panel2.Controls.Add(Me.btncancel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 93)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(458, 47)
        Me.Panel2.TabIndex = 6
        '
        'lblpath
        '
        Me.lblpath.AutoSize = True
        Me.lblpath.ForeColor = System.Drawing.Color.Red
        Me.lblpath.Location = New System.Drawing.Point(8, 25)
        Me.lblpath.Name = "lblpath"
        Me.lblpath.Size = New System.Drawing.Size(70, 13)
        Me.lblpath.TabIndex = 568
        Me.lblpath.Text = "C:\Download"
        '
        'lblclickpath
        '
        Me.lblclickpath.AutoSize = True
        Me.lblclickpath.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblclickpath.Location = New System.Drawing.Point(6, 6)
        Me.lblclickpath.Name = "lblclickpath"
        Me.lblclickpath.Size = New System.Drawing.Size(86, 13)
        Me.lblclickpath.TabIndex = 567
        Me.lblclickpath.Text = "Download Drive:"
        '
        'btncancel
        '
        Me.btncancel.Location = New System.Drawing.Point(362, 14)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.Size = New System.Drawing.Size(82, 25)
        Me.btncancel.TabIndex = 337
        Me.btncancel.Text = "Save."
        Me.btncancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtdb)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.lbltime1)
        Me.Panel1.Controls.Add(Me.lblTimeNow)
        Me.Panel1.Controls.Add(Me.lblvalue)
        Me.Panel1.Controls.Add(Me.lblfile)
        Me.Panel1.Controls.Add(Me.prgbar)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(458, 93)
        Me.Panel1.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(92, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 566
        Me.Label2.Text = "FileName:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(308, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 565
        Me.Label1.Text = "Time Download"
        '
        'txtdb
        '
        Me.txtdb.Location = New System.Drawing.Point(146, 11)
        Me.txtdb.Name = "txtdb"
        Me.txtdb.Size = New System.Drawing.Size(149, 20)
        Me.txtdb.TabIndex = 564
        Me.txtdb.Text = "Itm2023"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(334, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 563
        Me.Label3.Text = "Time Now"
        '
        'lbltime1
        '
        Me.lbltime1.AutoSize = True
        Me.lbltime1.Location = New System.Drawing.Point(395, 39)
        Me.lbltime1.Name = "lbltime1"
        Me.lbltime1.Size = New System.Drawing.Size(49, 13)
        Me.lbltime1.TabIndex = 562
        Me.lbltime1.Text = "00:01:59"
        '
        'lblTimeNow
        '
        Me.lblTimeNow.AutoSize = True
        Me.lblTimeNow.Location = New System.Drawing.Point(394, 14)
        Me.lblTimeNow.Name = "lblTimeNow"
        Me.lblTimeNow.Size = New System.Drawing.Size(49, 13)
        Me.lblTimeNow.TabIndex = 561
        Me.lblTimeNow.Text = "00:00:00"
        '
        'lblvalue
        '
        Me.lblvalue.Location = New System.Drawing.Point(308, 74)
        Me.lblvalue.Name = "lblvalue"
        Me.lblvalue.Size = New System.Drawing.Size(135, 12)
        Me.lblvalue.TabIndex = 559
        '
        'lblfile
        '
        Me.lblfile.Location = New System.Drawing.Point(95, 74)
        Me.lblfile.Name = "lblfile"
        Me.lblfile.Size = New System.Drawing.Size(192, 12)
        Me.lblfile.TabIndex = 337
        '
        'prgbar
        '
        Me.prgbar.Location = New System.Drawing.Point(95, 61)
        Me.prgbar.Name = "prgbar"
        Me.prgbar.Size = New System.Drawing.Size(348, 12)
        Me.prgbar.TabIndex = 558
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.uposappicon
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(70, 71)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(389, 35)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(57, 20)
        Me.TextBox1.TabIndex = 568
        Me.TextBox1.Text = "00:01:59"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ufiledownloaddb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 140)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ufiledownloaddb"
        Me.Text = "ufiledownloaddb"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btncancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblvalue As System.Windows.Forms.Label
    Friend WithEvents lblfile As System.Windows.Forms.Label
    Friend WithEvents prgbar As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblTimeNow As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbltime1 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtdb As TextBox
    Friend WithEvents lblclickpath As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lblpath As Label
    Friend WithEvents TextBox1 As TextBox
End Class

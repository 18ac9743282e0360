<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSFMGuncelleniyor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSFMGuncelleniyor))
        Me.pbcGuncelleme = New System.Windows.Forms.ProgressBar()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.PanelControl1 = New System.Windows.Forms.Panel()
        Me.ClosePictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tmDownload = New System.Windows.Forms.Timer(Me.components)
        Me.lblGuncelleme = New System.Windows.Forms.Label()
        Me.PanelControl1.SuspendLayout()
        CType(Me.ClosePictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbcGuncelleme
        '
        Me.pbcGuncelleme.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pbcGuncelleme.Location = New System.Drawing.Point(0, 129)
        Me.pbcGuncelleme.Name = "pbcGuncelleme"
        Me.pbcGuncelleme.Size = New System.Drawing.Size(490, 18)
        Me.pbcGuncelleme.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pbcGuncelleme.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(435, 1)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(53, 20)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "İptal"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.btnCancel)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(0, 147)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(490, 23)
        Me.PanelControl1.TabIndex = 6
        '
        'ClosePictureBox1
        '
        Me.ClosePictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.ClosePictureBox1.Image = CType(resources.GetObject("ClosePictureBox1.Image"), System.Drawing.Image)
        Me.ClosePictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.ClosePictureBox1.Name = "ClosePictureBox1"
        Me.ClosePictureBox1.Size = New System.Drawing.Size(467, 92)
        Me.ClosePictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ClosePictureBox1.TabIndex = 0
        Me.ClosePictureBox1.TabStop = False
        '
        'tmDownload
        '
        Me.tmDownload.Enabled = True
        Me.tmDownload.Interval = 3000
        '
        'lblGuncelleme
        '
        Me.lblGuncelleme.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGuncelleme.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.lblGuncelleme.Location = New System.Drawing.Point(14, 107)
        Me.lblGuncelleme.Name = "lblGuncelleme"
        Me.lblGuncelleme.Size = New System.Drawing.Size(465, 19)
        Me.lblGuncelleme.TabIndex = 125
        Me.lblGuncelleme.Text = "Güncellemeler Kontrol Ediliyor"
        Me.lblGuncelleme.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmSFMGuncelleniyor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(490, 170)
        Me.Controls.Add(Me.lblGuncelleme)
        Me.Controls.Add(Me.pbcGuncelleme)
        Me.Controls.Add(Me.ClosePictureBox1)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSFMGuncelleniyor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Yükleme Yapılıyor"
        Me.TopMost = True
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.ClosePictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ClosePictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pbcGuncelleme As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents PanelControl1 As System.Windows.Forms.Panel
    Friend WithEvents tmDownload As System.Windows.Forms.Timer
    Friend WithEvents lblGuncelleme As System.Windows.Forms.Label
End Class

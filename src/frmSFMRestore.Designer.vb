<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSFMRestore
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

    Friend WithEvents pbRestore As System.Windows.Forms.PictureBox
    Friend WithEvents tmRestore As System.Windows.Forms.Timer
    Friend WithEvents btnReInstall As System.Windows.Forms.Button
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnRepairShortCuts As System.Windows.Forms.Button
    Friend WithEvents btnApplicationStart As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSFMRestore))
        Me.pbRestore = New System.Windows.Forms.PictureBox()
        Me.tmRestore = New System.Windows.Forms.Timer(Me.components)
        Me.btnReInstall = New System.Windows.Forms.Button()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.btnRepairShortCuts = New System.Windows.Forms.Button()
        Me.btnApplicationStart = New System.Windows.Forms.Button()
        CType(Me.pbRestore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbRestore
        '
        Me.pbRestore.BackColor = System.Drawing.SystemColors.Control
        Me.pbRestore.Dock = System.Windows.Forms.DockStyle.Top
        Me.pbRestore.Image = CType(resources.GetObject("pbRestore.Image"), System.Drawing.Image)
        Me.pbRestore.Location = New System.Drawing.Point(0, 0)
        Me.pbRestore.Margin = New System.Windows.Forms.Padding(5)
        Me.pbRestore.Name = "pbRestore"
        Me.pbRestore.Padding = New System.Windows.Forms.Padding(2)
        Me.pbRestore.Size = New System.Drawing.Size(425, 92)
        Me.pbRestore.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbRestore.TabIndex = 126
        Me.pbRestore.TabStop = False
        '
        'tmRestore
        '
        Me.tmRestore.Interval = 3000
        '
        'btnReInstall
        '
        Me.btnReInstall.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnReInstall.Location = New System.Drawing.Point(12, 104)
        Me.btnReInstall.Name = "btnReInstall"
        Me.btnReInstall.Size = New System.Drawing.Size(200, 52)
        Me.btnReInstall.TabIndex = 2
        Me.btnReInstall.Text = "Yeniden Yükle"
        Me.btnReInstall.UseVisualStyleBackColor = True
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnRemoveAll.Location = New System.Drawing.Point(12, 155)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(200, 52)
        Me.btnRemoveAll.TabIndex = 3
        Me.btnRemoveAll.Text = "Tamamen Kaldır"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'btnRepairShortCuts
        '
        Me.btnRepairShortCuts.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnRepairShortCuts.Location = New System.Drawing.Point(212, 104)
        Me.btnRepairShortCuts.Name = "btnRepairShortCuts"
        Me.btnRepairShortCuts.Size = New System.Drawing.Size(200, 52)
        Me.btnRepairShortCuts.TabIndex = 1
        Me.btnRepairShortCuts.Text = "Kısayolu Onar"
        Me.btnRepairShortCuts.UseVisualStyleBackColor = True
        '
        'btnApplicationStart
        '
        Me.btnApplicationStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnApplicationStart.Location = New System.Drawing.Point(212, 155)
        Me.btnApplicationStart.Name = "btnApplicationStart"
        Me.btnApplicationStart.Size = New System.Drawing.Size(200, 52)
        Me.btnApplicationStart.TabIndex = 0
        Me.btnApplicationStart.Text = "Uygulamayı Çalıştır"
        Me.btnApplicationStart.UseVisualStyleBackColor = True
        '
        'frmSFMRestore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(425, 218)
        Me.Controls.Add(Me.btnApplicationStart)
        Me.Controls.Add(Me.btnRepairShortCuts)
        Me.Controls.Add(Me.btnRemoveAll)
        Me.Controls.Add(Me.btnReInstall)
        Me.Controls.Add(Me.pbRestore)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSFMRestore"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fendanor Bakım"
        Me.TopMost = True
        CType(Me.pbRestore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnLiDe1 = New System.Windows.Forms.Button()
        Me.btnLiDe2 = New System.Windows.Forms.Button()
        Me.btnLiDe3 = New System.Windows.Forms.Button()
        Me.btnLiDe4 = New System.Windows.Forms.Button()
        Me.btnLiDe5 = New System.Windows.Forms.Button()
        Me.btnLiDe6 = New System.Windows.Forms.Button()
        Me.btnLiDe7 = New System.Windows.Forms.Button()
        Me.btnLiDe8 = New System.Windows.Forms.Button()
        Me.lblLitho = New System.Windows.Forms.Label()
        Me.txtLitho = New System.Windows.Forms.TextBox()
        Me.DbTimer = New System.Windows.Forms.Timer(Me.components)
        Me.lblLinie = New System.Windows.Forms.Label()
        Me.lblDeco = New System.Windows.Forms.Label()
        Me.PanelStatus = New System.Windows.Forms.Panel()
        Me.lblStatus2 = New System.Windows.Forms.Label()
        Me.lblStatus1 = New System.Windows.Forms.Label()
        Me.lblPlus = New System.Windows.Forms.Label()
        Me.btnLitho = New System.Windows.Forms.Button()
        Me.btnHist = New System.Windows.Forms.Button()
        Me.lvLitho = New System.Windows.Forms.ListView()
        Me.PanelStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 10000
        '
        'btnLiDe1
        '
        Me.btnLiDe1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLiDe1.Location = New System.Drawing.Point(114, 8)
        Me.btnLiDe1.Name = "btnLiDe1"
        Me.btnLiDe1.Size = New System.Drawing.Size(100, 40)
        Me.btnLiDe1.TabIndex = 2
        Me.btnLiDe1.Text = "Button2"
        Me.btnLiDe1.UseVisualStyleBackColor = True
        '
        'btnLiDe2
        '
        Me.btnLiDe2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLiDe2.Location = New System.Drawing.Point(236, 8)
        Me.btnLiDe2.Name = "btnLiDe2"
        Me.btnLiDe2.Size = New System.Drawing.Size(100, 40)
        Me.btnLiDe2.TabIndex = 3
        Me.btnLiDe2.Text = "Button3"
        Me.btnLiDe2.UseVisualStyleBackColor = True
        '
        'btnLiDe3
        '
        Me.btnLiDe3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLiDe3.Location = New System.Drawing.Point(358, 8)
        Me.btnLiDe3.Name = "btnLiDe3"
        Me.btnLiDe3.Size = New System.Drawing.Size(100, 40)
        Me.btnLiDe3.TabIndex = 4
        Me.btnLiDe3.Text = "Button4"
        Me.btnLiDe3.UseVisualStyleBackColor = True
        '
        'btnLiDe4
        '
        Me.btnLiDe4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLiDe4.Location = New System.Drawing.Point(476, 8)
        Me.btnLiDe4.Name = "btnLiDe4"
        Me.btnLiDe4.Size = New System.Drawing.Size(100, 40)
        Me.btnLiDe4.TabIndex = 5
        Me.btnLiDe4.Text = "Button5"
        Me.btnLiDe4.UseVisualStyleBackColor = True
        '
        'btnLiDe5
        '
        Me.btnLiDe5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLiDe5.Location = New System.Drawing.Point(114, 72)
        Me.btnLiDe5.Name = "btnLiDe5"
        Me.btnLiDe5.Size = New System.Drawing.Size(100, 40)
        Me.btnLiDe5.TabIndex = 6
        Me.btnLiDe5.Text = "Button6"
        Me.btnLiDe5.UseVisualStyleBackColor = True
        '
        'btnLiDe6
        '
        Me.btnLiDe6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLiDe6.Location = New System.Drawing.Point(236, 72)
        Me.btnLiDe6.Name = "btnLiDe6"
        Me.btnLiDe6.Size = New System.Drawing.Size(100, 40)
        Me.btnLiDe6.TabIndex = 7
        Me.btnLiDe6.Text = "Button7"
        Me.btnLiDe6.UseVisualStyleBackColor = True
        '
        'btnLiDe7
        '
        Me.btnLiDe7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLiDe7.Location = New System.Drawing.Point(358, 72)
        Me.btnLiDe7.Name = "btnLiDe7"
        Me.btnLiDe7.Size = New System.Drawing.Size(100, 40)
        Me.btnLiDe7.TabIndex = 8
        Me.btnLiDe7.Text = "Button8"
        Me.btnLiDe7.UseVisualStyleBackColor = True
        '
        'btnLiDe8
        '
        Me.btnLiDe8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLiDe8.Location = New System.Drawing.Point(476, 72)
        Me.btnLiDe8.Name = "btnLiDe8"
        Me.btnLiDe8.Size = New System.Drawing.Size(100, 40)
        Me.btnLiDe8.TabIndex = 9
        Me.btnLiDe8.Text = "Button9"
        Me.btnLiDe8.UseVisualStyleBackColor = True
        '
        'lblLitho
        '
        Me.lblLitho.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLitho.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLitho.Location = New System.Drawing.Point(602, 8)
        Me.lblLitho.Name = "lblLitho"
        Me.lblLitho.Size = New System.Drawing.Size(212, 40)
        Me.lblLitho.TabIndex = 10
        Me.lblLitho.Text = "Label1"
        Me.lblLitho.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtLitho
        '
        Me.txtLitho.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLitho.Location = New System.Drawing.Point(602, 72)
        Me.txtLitho.MinimumSize = New System.Drawing.Size(4, 36)
        Me.txtLitho.Name = "txtLitho"
        Me.txtLitho.Size = New System.Drawing.Size(177, 29)
        Me.txtLitho.TabIndex = 11
        Me.txtLitho.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DbTimer
        '
        Me.DbTimer.Enabled = True
        Me.DbTimer.Interval = 360000
        '
        'lblLinie
        '
        Me.lblLinie.AutoSize = True
        Me.lblLinie.BackColor = System.Drawing.Color.Transparent
        Me.lblLinie.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLinie.Location = New System.Drawing.Point(8, 8)
        Me.lblLinie.Name = "lblLinie"
        Me.lblLinie.Size = New System.Drawing.Size(50, 24)
        Me.lblLinie.TabIndex = 12
        Me.lblLinie.Text = "Linie"
        Me.lblLinie.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDeco
        '
        Me.lblDeco.AutoSize = True
        Me.lblDeco.BackColor = System.Drawing.Color.Transparent
        Me.lblDeco.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeco.Location = New System.Drawing.Point(8, 72)
        Me.lblDeco.Name = "lblDeco"
        Me.lblDeco.Size = New System.Drawing.Size(55, 24)
        Me.lblDeco.TabIndex = 13
        Me.lblDeco.Text = "Deco"
        Me.lblDeco.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelStatus
        '
        Me.PanelStatus.BackColor = System.Drawing.Color.Green
        Me.PanelStatus.Controls.Add(Me.lblStatus2)
        Me.PanelStatus.Controls.Add(Me.lblStatus1)
        Me.PanelStatus.Location = New System.Drawing.Point(1038, 8)
        Me.PanelStatus.Name = "PanelStatus"
        Me.PanelStatus.Size = New System.Drawing.Size(167, 67)
        Me.PanelStatus.TabIndex = 14
        '
        'lblStatus2
        '
        Me.lblStatus2.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus2.Location = New System.Drawing.Point(0, 35)
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.Size = New System.Drawing.Size(167, 32)
        Me.lblStatus2.TabIndex = 14
        Me.lblStatus2.Text = "letzte Nr.:"
        Me.lblStatus2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStatus1
        '
        Me.lblStatus1.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStatus1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus1.Location = New System.Drawing.Point(0, 0)
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.Size = New System.Drawing.Size(167, 30)
        Me.lblStatus1.TabIndex = 13
        Me.lblStatus1.Text = "exportieren"
        Me.lblStatus1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPlus
        '
        Me.lblPlus.AutoSize = True
        Me.lblPlus.BackColor = System.Drawing.Color.Transparent
        Me.lblPlus.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlus.Location = New System.Drawing.Point(27, 38)
        Me.lblPlus.Name = "lblPlus"
        Me.lblPlus.Size = New System.Drawing.Size(21, 24)
        Me.lblPlus.TabIndex = 15
        Me.lblPlus.Text = "+"
        Me.lblPlus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnLitho
        '
        Me.btnLitho.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLitho.Location = New System.Drawing.Point(778, 72)
        Me.btnLitho.Name = "btnLitho"
        Me.btnLitho.Size = New System.Drawing.Size(36, 36)
        Me.btnLitho.TabIndex = 16
        Me.btnLitho.Text = ">"
        Me.btnLitho.UseVisualStyleBackColor = True
        '
        'btnHist
        '
        Me.btnHist.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHist.Location = New System.Drawing.Point(1038, 72)
        Me.btnHist.Name = "btnHist"
        Me.btnHist.Size = New System.Drawing.Size(167, 36)
        Me.btnHist.TabIndex = 17
        Me.btnHist.Text = "Litho Historie löschen"
        Me.btnHist.UseVisualStyleBackColor = True
        '
        'lvLitho
        '
        Me.lvLitho.Cursor = System.Windows.Forms.Cursors.Default
        Me.lvLitho.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvLitho.FullRowSelect = True
        Me.lvLitho.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvLitho.HideSelection = False
        Me.lvLitho.Location = New System.Drawing.Point(820, 8)
        Me.lvLitho.MultiSelect = False
        Me.lvLitho.Name = "lvLitho"
        Me.lvLitho.OwnerDraw = True
        Me.lvLitho.Size = New System.Drawing.Size(212, 97)
        Me.lvLitho.TabIndex = 19
        Me.lvLitho.UseCompatibleStateImageBehavior = False
        Me.lvLitho.View = System.Windows.Forms.View.Details
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1213, 116)
        Me.Controls.Add(Me.lvLitho)
        Me.Controls.Add(Me.btnHist)
        Me.Controls.Add(Me.btnLitho)
        Me.Controls.Add(Me.lblPlus)
        Me.Controls.Add(Me.PanelStatus)
        Me.Controls.Add(Me.lblDeco)
        Me.Controls.Add(Me.lblLinie)
        Me.Controls.Add(Me.txtLitho)
        Me.Controls.Add(Me.lblLitho)
        Me.Controls.Add(Me.btnLiDe8)
        Me.Controls.Add(Me.btnLiDe7)
        Me.Controls.Add(Me.btnLiDe6)
        Me.Controls.Add(Me.btnLiDe5)
        Me.Controls.Add(Me.btnLiDe4)
        Me.Controls.Add(Me.btnLiDe3)
        Me.Controls.Add(Me.btnLiDe2)
        Me.Controls.Add(Me.btnLiDe1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "LVS Export"
        Me.PanelStatus.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Timer1 As Timer
    Friend WithEvents btnLiDe1 As Button
    Friend WithEvents btnLiDe2 As Button
    Friend WithEvents btnLiDe3 As Button
    Friend WithEvents btnLiDe4 As Button
    Friend WithEvents btnLiDe5 As Button
    Friend WithEvents btnLiDe6 As Button
    Friend WithEvents btnLiDe7 As Button
    Friend WithEvents btnLiDe8 As Button
    Friend WithEvents lblLitho As Label
    Friend WithEvents txtLitho As TextBox
    Friend WithEvents DbTimer As Timer
    Friend WithEvents lblLinie As Label
    Friend WithEvents lblDeco As Label
    Friend WithEvents PanelStatus As Panel
    Friend WithEvents lblStatus2 As Label
    Friend WithEvents lblStatus1 As Label
    Friend WithEvents lblPlus As Label
    Friend WithEvents btnLitho As Button
    Friend WithEvents btnHist As Button
    Friend WithEvents lvLitho As ListView
End Class

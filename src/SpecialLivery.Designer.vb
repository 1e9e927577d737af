<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecialLivery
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
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lbSL = New System.Windows.Forms.ListBox()
        Me.btnTexture = New System.Windows.Forms.Button()
        Me.btnInstall = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(186, 23)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(153, 13)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Available Special Liveries"
        '
        'lbSL
        '
        Me.lbSL.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbSL.FormattingEnabled = True
        Me.lbSL.Location = New System.Drawing.Point(34, 54)
        Me.lbSL.Name = "lbSL"
        Me.lbSL.Size = New System.Drawing.Size(375, 238)
        Me.lbSL.TabIndex = 1
        '
        'btnTexture
        '
        Me.btnTexture.Location = New System.Drawing.Point(434, 108)
        Me.btnTexture.Name = "btnTexture"
        Me.btnTexture.Size = New System.Drawing.Size(87, 31)
        Me.btnTexture.TabIndex = 2
        Me.btnTexture.Text = "Select Texture"
        Me.btnTexture.UseVisualStyleBackColor = True
        '
        'btnInstall
        '
        Me.btnInstall.Location = New System.Drawing.Point(435, 159)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(86, 31)
        Me.btnInstall.TabIndex = 3
        Me.btnInstall.Text = "Install"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'SpecialLivery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(546, 322)
        Me.Controls.Add(Me.btnInstall)
        Me.Controls.Add(Me.btnTexture)
        Me.Controls.Add(Me.lbSL)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "SpecialLivery"
        Me.Text = "SpecialLivery"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lbSL As System.Windows.Forms.ListBox
    Friend WithEvents btnTexture As System.Windows.Forms.Button
    Friend WithEvents btnInstall As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectFromList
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
        Me.btnGo = New System.Windows.Forms.Button()
        Me.lbList = New System.Windows.Forms.ListBox()
        Me.btn2 = New System.Windows.Forms.Button()
        Me.cbSelect = New System.Windows.Forms.ComboBox()
        Me.btnUseIt = New System.Windows.Forms.Button()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(108, 21)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(38, 13)
        Me.lblTitle.TabIndex = 8
        Me.lblTitle.Text = "sTitle"
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(82, 572)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(98, 29)
        Me.btnGo.TabIndex = 7
        Me.btnGo.Text = "sLabel_Btn"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'lbList
        '
        Me.lbList.FormattingEnabled = True
        Me.lbList.Location = New System.Drawing.Point(22, 48)
        Me.lbList.Name = "lbList"
        Me.lbList.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lbList.Size = New System.Drawing.Size(351, 394)
        Me.lbList.TabIndex = 6
        '
        'btn2
        '
        Me.btn2.Location = New System.Drawing.Point(214, 572)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(95, 29)
        Me.btn2.TabIndex = 9
        Me.btn2.Text = "sLabel_Btn2"
        Me.btn2.UseVisualStyleBackColor = True
        '
        'cbSelect
        '
        Me.cbSelect.FormattingEnabled = True
        Me.cbSelect.Location = New System.Drawing.Point(24, 531)
        Me.cbSelect.Name = "cbSelect"
        Me.cbSelect.Size = New System.Drawing.Size(285, 21)
        Me.cbSelect.TabIndex = 10
        '
        'btnUseIt
        '
        Me.btnUseIt.Location = New System.Drawing.Point(324, 526)
        Me.btnUseIt.Name = "btnUseIt"
        Me.btnUseIt.Size = New System.Drawing.Size(51, 29)
        Me.btnUseIt.TabIndex = 11
        Me.btnUseIt.Text = "Use It"
        Me.btnUseIt.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(165, 458)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(47, 13)
        Me.lblMessage.TabIndex = 12
        Me.lblMessage.Text = "lblSelect"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'SelectFromList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(397, 673)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnUseIt)
        Me.Controls.Add(Me.cbSelect)
        Me.Controls.Add(Me.btn2)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.lbList)
        Me.Name = "SelectFromList"
        Me.Text = "ListSelect"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents lbList As System.Windows.Forms.ListBox
    Friend WithEvents btn2 As System.Windows.Forms.Button
    Friend WithEvents cbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents btnUseIt As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TreeView))
        Me.chkUser1 = New System.Windows.Forms.CheckBox()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.lblBase = New System.Windows.Forms.Label()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.tv = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.chkUser2 = New System.Windows.Forms.CheckBox()
        Me.chkUser3 = New System.Windows.Forms.CheckBox()
        Me.chkUser4 = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkUser1
        '
        Me.chkUser1.AutoSize = True
        Me.chkUser1.Location = New System.Drawing.Point(61, 595)
        Me.chkUser1.Name = "chkUser1"
        Me.chkUser1.Size = New System.Drawing.Size(72, 17)
        Me.chkUser1.TabIndex = 16
        Me.chkUser1.Text = "chkUser1"
        Me.chkUser1.UseVisualStyleBackColor = True
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions.Location = New System.Drawing.Point(26, 37)
        Me.lblInstructions.MaximumSize = New System.Drawing.Size(400, 0)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(86, 13)
        Me.lblInstructions.TabIndex = 14
        Me.lblInstructions.Text = "lblInstructions"
        Me.lblInstructions.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblBase
        '
        Me.lblBase.AutoSize = True
        Me.lblBase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBase.Location = New System.Drawing.Point(26, 9)
        Me.lblBase.MaximumSize = New System.Drawing.Size(400, 0)
        Me.lblBase.Name = "lblBase"
        Me.lblBase.Size = New System.Drawing.Size(40, 13)
        Me.lblBase.TabIndex = 13
        Me.lblBase.Text = "lblbase"
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(181, 692)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(82, 37)
        Me.btnGo.TabIndex = 12
        Me.btnGo.Text = "btnGo"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'tv
        '
        Me.tv.CheckBoxes = True
        Me.tv.ImageIndex = 0
        Me.tv.ImageList = Me.ImageList1
        Me.tv.Location = New System.Drawing.Point(18, 72)
        Me.tv.Name = "tv"
        Me.tv.SelectedImageIndex = 0
        Me.tv.Size = New System.Drawing.Size(392, 512)
        Me.tv.TabIndex = 11
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "folder_closed")
        Me.ImageList1.Images.SetKeyName(1, "folder_open")
        Me.ImageList1.Images.SetKeyName(2, "drive")
        Me.ImageList1.Images.SetKeyName(3, "file")
        Me.ImageList1.Images.SetKeyName(4, "empty")
        '
        'chkUser2
        '
        Me.chkUser2.AutoSize = True
        Me.chkUser2.Location = New System.Drawing.Point(61, 618)
        Me.chkUser2.Name = "chkUser2"
        Me.chkUser2.Size = New System.Drawing.Size(72, 17)
        Me.chkUser2.TabIndex = 17
        Me.chkUser2.Text = "chkUser2"
        Me.chkUser2.UseVisualStyleBackColor = True
        '
        'chkUser3
        '
        Me.chkUser3.AutoSize = True
        Me.chkUser3.Location = New System.Drawing.Point(61, 641)
        Me.chkUser3.Name = "chkUser3"
        Me.chkUser3.Size = New System.Drawing.Size(72, 17)
        Me.chkUser3.TabIndex = 18
        Me.chkUser3.Text = "chkUser3"
        Me.chkUser3.UseVisualStyleBackColor = True
        '
        'chkUser4
        '
        Me.chkUser4.AutoSize = True
        Me.chkUser4.Location = New System.Drawing.Point(61, 664)
        Me.chkUser4.Name = "chkUser4"
        Me.chkUser4.Size = New System.Drawing.Size(72, 17)
        Me.chkUser4.TabIndex = 19
        Me.chkUser4.Text = "chkUser4"
        Me.chkUser4.UseVisualStyleBackColor = True
        '
        'TreeView
        '
        Me.AcceptButton = Me.btnGo
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 741)
        Me.Controls.Add(Me.chkUser4)
        Me.Controls.Add(Me.chkUser3)
        Me.Controls.Add(Me.chkUser2)
        Me.Controls.Add(Me.chkUser1)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.lblBase)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.tv)
        Me.Name = "TreeView"
        Me.Text = "TreeView_Path"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkUser1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents lblBase As System.Windows.Forms.Label
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents chkUser2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkUser3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkUser4 As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompileDialog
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
        Me.tbFolder = New System.Windows.Forms.TextBox
        Me.btnSelect = New System.Windows.Forms.Button
        Me.rbFS9 = New System.Windows.Forms.RadioButton
        Me.rbFSX = New System.Windows.Forms.RadioButton
        Me.btnCompile = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkSuffix = New System.Windows.Forms.CheckBox
        Me.chkResequence = New System.Windows.Forms.CheckBox
        Me.chkSWS = New System.Windows.Forms.CheckBox
        Me.tbFileName = New System.Windows.Forms.TextBox
        Me.chkUseStructuredFN = New System.Windows.Forms.CheckBox
        Me.tbStructuredFNKey = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbFolder
        '
        Me.tbFolder.Location = New System.Drawing.Point(36, 40)
        Me.tbFolder.Name = "tbFolder"
        Me.tbFolder.Size = New System.Drawing.Size(347, 20)
        Me.tbFolder.TabIndex = 0
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(398, 34)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(60, 31)
        Me.btnSelect.TabIndex = 1
        Me.btnSelect.Text = "Select"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'rbFS9
        '
        Me.rbFS9.AutoSize = True
        Me.rbFS9.Location = New System.Drawing.Point(5, 12)
        Me.rbFS9.Name = "rbFS9"
        Me.rbFS9.Size = New System.Drawing.Size(44, 17)
        Me.rbFS9.TabIndex = 2
        Me.rbFS9.TabStop = True
        Me.rbFS9.Text = "FS9"
        Me.rbFS9.UseVisualStyleBackColor = True
        '
        'rbFSX
        '
        Me.rbFSX.AutoSize = True
        Me.rbFSX.Location = New System.Drawing.Point(55, 12)
        Me.rbFSX.Name = "rbFSX"
        Me.rbFSX.Size = New System.Drawing.Size(45, 17)
        Me.rbFSX.TabIndex = 3
        Me.rbFSX.TabStop = True
        Me.rbFSX.Text = "FSX"
        Me.rbFSX.UseVisualStyleBackColor = True
        '
        'btnCompile
        '
        Me.btnCompile.Location = New System.Drawing.Point(199, 242)
        Me.btnCompile.Name = "btnCompile"
        Me.btnCompile.Size = New System.Drawing.Size(77, 31)
        Me.btnCompile.TabIndex = 5
        Me.btnCompile.Text = "&Compile"
        Me.btnCompile.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(144, 119)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Compile for:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbFSX)
        Me.GroupBox1.Controls.Add(Me.rbFS9)
        Me.GroupBox1.Location = New System.Drawing.Point(212, 105)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(109, 35)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Traffic File Name"
        '
        'chkSuffix
        '
        Me.chkSuffix.AutoSize = True
        Me.chkSuffix.Location = New System.Drawing.Point(136, 157)
        Me.chkSuffix.Name = "chkSuffix"
        Me.chkSuffix.Size = New System.Drawing.Size(232, 17)
        Me.chkSuffix.TabIndex = 10
        Me.chkSuffix.Text = "Add/remove file name suffix (_FS9 or _FSX)"
        Me.chkSuffix.UseVisualStyleBackColor = True
        '
        'chkResequence
        '
        Me.chkResequence.AutoSize = True
        Me.chkResequence.Location = New System.Drawing.Point(136, 180)
        Me.chkResequence.Name = "chkResequence"
        Me.chkResequence.Size = New System.Drawing.Size(247, 17)
        Me.chkResequence.TabIndex = 11
        Me.chkResequence.Text = "Sequence Flight Plans for Best AI Performance"
        Me.chkResequence.UseVisualStyleBackColor = True
        '
        'chkSWS
        '
        Me.chkSWS.AutoSize = True
        Me.chkSWS.Location = New System.Drawing.Point(127, 17)
        Me.chkSWS.Name = "chkSWS"
        Me.chkSWS.Size = New System.Drawing.Size(204, 17)
        Me.chkSWS.TabIndex = 12
        Me.chkSWS.Text = "Save to ""Scenery\World\Scenery"" or"
        Me.chkSWS.UseVisualStyleBackColor = True
        '
        'tbFileName
        '
        Me.tbFileName.Location = New System.Drawing.Point(126, 79)
        Me.tbFileName.Name = "tbFileName"
        Me.tbFileName.Size = New System.Drawing.Size(332, 20)
        Me.tbFileName.TabIndex = 13
        '
        'chkUseStructuredFN
        '
        Me.chkUseStructuredFN.AutoSize = True
        Me.chkUseStructuredFN.Location = New System.Drawing.Point(136, 203)
        Me.chkUseStructuredFN.Name = "chkUseStructuredFN"
        Me.chkUseStructuredFN.Size = New System.Drawing.Size(169, 17)
        Me.chkUseStructuredFN.TabIndex = 14
        Me.chkUseStructuredFN.Text = "Use Structured Filename - Key"
        Me.chkUseStructuredFN.UseVisualStyleBackColor = True
        '
        'tbStructuredFNKey
        '
        Me.tbStructuredFNKey.Location = New System.Drawing.Point(311, 200)
        Me.tbStructuredFNKey.Name = "tbStructuredFNKey"
        Me.tbStructuredFNKey.Size = New System.Drawing.Size(37, 20)
        Me.tbStructuredFNKey.TabIndex = 15
        '
        'CompileDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 297)
        Me.Controls.Add(Me.tbStructuredFNKey)
        Me.Controls.Add(Me.chkUseStructuredFN)
        Me.Controls.Add(Me.tbFileName)
        Me.Controls.Add(Me.chkSWS)
        Me.Controls.Add(Me.chkResequence)
        Me.Controls.Add(Me.chkSuffix)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCompile)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.tbFolder)
        Me.Name = "CompileDialog"
        Me.Text = "Compile"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents rbFS9 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFSX As System.Windows.Forms.RadioButton
    Friend WithEvents btnCompile As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkSuffix As System.Windows.Forms.CheckBox
    Friend WithEvents chkResequence As System.Windows.Forms.CheckBox
    Friend WithEvents chkSWS As System.Windows.Forms.CheckBox
    Friend WithEvents tbFileName As System.Windows.Forms.TextBox
    Friend WithEvents chkUseStructuredFN As System.Windows.Forms.CheckBox
    Friend WithEvents tbStructuredFNKey As System.Windows.Forms.TextBox
End Class

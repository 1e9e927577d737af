<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MissingACs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MissingACs))
        Me.lbDummy = New System.Windows.Forms.ListBox
        Me.btnDownload = New System.Windows.Forms.Button
        Me.btnSubstitute = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnInstall = New System.Windows.Forms.Button
        Me.btnAssign = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.gbTarget = New System.Windows.Forms.GroupBox
        Me.rbFSX = New System.Windows.Forms.RadioButton
        Me.rbFS9 = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnInstallAll = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.rbRefNo = New System.Windows.Forms.RadioButton
        Me.rbTitle = New System.Windows.Forms.RadioButton
        Me.Label16 = New System.Windows.Forms.Label
        Me.chkShowRegNos = New System.Windows.Forms.CheckBox
        Me.chkSaveAllTextures = New System.Windows.Forms.CheckBox
        Me.chkUse32bitTextures = New System.Windows.Forms.CheckBox
        Me.gbTarget.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbDummy
        '
        Me.lbDummy.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbDummy.FormattingEnabled = True
        Me.lbDummy.Location = New System.Drawing.Point(39, 119)
        Me.lbDummy.Name = "lbDummy"
        Me.lbDummy.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbDummy.Size = New System.Drawing.Size(593, 43)
        Me.lbDummy.TabIndex = 0
        '
        'btnDownload
        '
        Me.btnDownload.Location = New System.Drawing.Point(51, 208)
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.Size = New System.Drawing.Size(78, 27)
        Me.btnDownload.TabIndex = 1
        Me.btnDownload.Text = "Download"
        Me.btnDownload.UseVisualStyleBackColor = True
        '
        'btnSubstitute
        '
        Me.btnSubstitute.Location = New System.Drawing.Point(515, 208)
        Me.btnSubstitute.Name = "btnSubstitute"
        Me.btnSubstitute.Size = New System.Drawing.Size(84, 27)
        Me.btnSubstitute.TabIndex = 3
        Me.btnSubstitute.Text = "Substitute"
        Me.btnSubstitute.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(102, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(433, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "The following required aircraft are not installed for the selected FS version."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnInstall
        '
        Me.btnInstall.Location = New System.Drawing.Point(280, 208)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(84, 27)
        Me.btnInstall.TabIndex = 5
        Me.btnInstall.Text = "Install"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'btnAssign
        '
        Me.btnAssign.Location = New System.Drawing.Point(142, 208)
        Me.btnAssign.Name = "btnAssign"
        Me.btnAssign.Size = New System.Drawing.Size(78, 27)
        Me.btnAssign.TabIndex = 6
        Me.btnAssign.Text = "Assign"
        Me.btnAssign.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(48, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(570, 39)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = resources.GetString("Label2.Text")
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'gbTarget
        '
        Me.gbTarget.Controls.Add(Me.rbFSX)
        Me.gbTarget.Controls.Add(Me.rbFS9)
        Me.gbTarget.Location = New System.Drawing.Point(132, 80)
        Me.gbTarget.Name = "gbTarget"
        Me.gbTarget.Size = New System.Drawing.Size(115, 33)
        Me.gbTarget.TabIndex = 304
        Me.gbTarget.TabStop = False
        '
        'rbFSX
        '
        Me.rbFSX.AutoSize = True
        Me.rbFSX.Location = New System.Drawing.Point(64, 11)
        Me.rbFSX.Name = "rbFSX"
        Me.rbFSX.Size = New System.Drawing.Size(45, 17)
        Me.rbFSX.TabIndex = 101
        Me.rbFSX.TabStop = True
        Me.rbFSX.Text = "FSX"
        Me.rbFSX.UseVisualStyleBackColor = True
        '
        'rbFS9
        '
        Me.rbFS9.AutoSize = True
        Me.rbFS9.Location = New System.Drawing.Point(10, 11)
        Me.rbFS9.Name = "rbFS9"
        Me.rbFS9.Size = New System.Drawing.Size(44, 17)
        Me.rbFS9.TabIndex = 100
        Me.rbFS9.TabStop = True
        Me.rbFS9.Text = "FS9"
        Me.rbFS9.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(36, 93)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 305
        Me.Label3.Text = "For FS Version"
        '
        'btnInstallAll
        '
        Me.btnInstallAll.Location = New System.Drawing.Point(380, 208)
        Me.btnInstallAll.Name = "btnInstallAll"
        Me.btnInstallAll.Size = New System.Drawing.Size(84, 27)
        Me.btnInstallAll.TabIndex = 306
        Me.btnInstallAll.Text = "Install All"
        Me.btnInstallAll.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbRefNo)
        Me.GroupBox5.Controls.Add(Me.rbTitle)
        Me.GroupBox5.Location = New System.Drawing.Point(359, 82)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(132, 31)
        Me.GroupBox5.TabIndex = 307
        Me.GroupBox5.TabStop = False
        '
        'rbRefNo
        '
        Me.rbRefNo.AutoSize = True
        Me.rbRefNo.Location = New System.Drawing.Point(66, 9)
        Me.rbRefNo.Name = "rbRefNo"
        Me.rbRefNo.Size = New System.Drawing.Size(62, 17)
        Me.rbRefNo.TabIndex = 80
        Me.rbRefNo.TabStop = True
        Me.rbRefNo.Text = "Ref No."
        Me.rbRefNo.UseVisualStyleBackColor = True
        '
        'rbTitle
        '
        Me.rbTitle.AutoSize = True
        Me.rbTitle.Location = New System.Drawing.Point(6, 9)
        Me.rbTitle.Name = "rbTitle"
        Me.rbTitle.Size = New System.Drawing.Size(45, 17)
        Me.rbTitle.TabIndex = 79
        Me.rbTitle.TabStop = True
        Me.rbTitle.Text = "Title"
        Me.rbTitle.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(272, 93)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(81, 13)
        Me.Label16.TabIndex = 81
        Me.Label16.Text = "Sequence by"
        '
        'chkShowRegNos
        '
        Me.chkShowRegNos.AutoSize = True
        Me.chkShowRegNos.Location = New System.Drawing.Point(515, 92)
        Me.chkShowRegNos.Name = "chkShowRegNos"
        Me.chkShowRegNos.Size = New System.Drawing.Size(117, 17)
        Me.chkShowRegNos.TabIndex = 308
        Me.chkShowRegNos.Text = "Show Registrations"
        Me.chkShowRegNos.UseVisualStyleBackColor = True
        '
        'chkSaveAllTextures
        '
        Me.chkSaveAllTextures.AutoSize = True
        Me.chkSaveAllTextures.Location = New System.Drawing.Point(142, 185)
        Me.chkSaveAllTextures.Name = "chkSaveAllTextures"
        Me.chkSaveAllTextures.Size = New System.Drawing.Size(109, 17)
        Me.chkSaveAllTextures.TabIndex = 311
        Me.chkSaveAllTextures.Text = "Save All Textures"
        Me.chkSaveAllTextures.UseVisualStyleBackColor = True
        '
        'chkUse32bitTextures
        '
        Me.chkUse32bitTextures.AutoSize = True
        Me.chkUse32bitTextures.Location = New System.Drawing.Point(347, 185)
        Me.chkUse32bitTextures.Name = "chkUse32bitTextures"
        Me.chkUse32bitTextures.Size = New System.Drawing.Size(188, 17)
        Me.chkUse32bitTextures.TabIndex = 312
        Me.chkUse32bitTextures.Text = "Use 32-bit textures when available"
        Me.chkUse32bitTextures.UseVisualStyleBackColor = True
        '
        'MissingACs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(667, 270)
        Me.Controls.Add(Me.chkUse32bitTextures)
        Me.Controls.Add(Me.chkSaveAllTextures)
        Me.Controls.Add(Me.chkShowRegNos)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.btnInstallAll)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.gbTarget)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnAssign)
        Me.Controls.Add(Me.btnInstall)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSubstitute)
        Me.Controls.Add(Me.btnDownload)
        Me.Controls.Add(Me.lbDummy)
        Me.Name = "MissingACs"
        Me.Text = "MissingACs"
        Me.gbTarget.ResumeLayout(False)
        Me.gbTarget.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDownload As System.Windows.Forms.Button
    Friend WithEvents btnSubstitute As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents btnAssign As System.Windows.Forms.Button
    Friend WithEvents lbDummy As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbTarget As System.Windows.Forms.GroupBox
    Friend WithEvents rbFSX As System.Windows.Forms.RadioButton
    Friend WithEvents rbFS9 As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnInstallAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rbRefNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbTitle As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents chkShowRegNos As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveAllTextures As System.Windows.Forms.CheckBox
    Friend WithEvents chkUse32bitTextures As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CollectAirports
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
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkAddons_FS9 = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkFSX = New System.Windows.Forms.CheckBox()
        Me.chkFS9 = New System.Windows.Forms.CheckBox()
        Me.chkUpdate = New System.Windows.Forms.CheckBox()
        Me.chkAddons_FSX = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbCount = New System.Windows.Forms.TextBox()
        Me.btnCollect = New System.Windows.Forms.Button()
        Me.lbAirportList = New System.Windows.Forms.ListBox()
        Me.chkUseBase = New System.Windows.Forms.CheckBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSubset = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(220, 762)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(154, 34)
        Me.btnSave.TabIndex = 46
        Me.btnSave.Text = "&Save to ""AirportList.dat"""
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(62, 58)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(157, 13)
        Me.Label7.TabIndex = 45
        Me.Label7.Text = "and/or add-on airports for:"
        '
        'chkAddons_FS9
        '
        Me.chkAddons_FS9.AutoSize = True
        Me.chkAddons_FS9.Location = New System.Drawing.Point(220, 57)
        Me.chkAddons_FS9.Name = "chkAddons_FS9"
        Me.chkAddons_FS9.Size = New System.Drawing.Size(45, 17)
        Me.chkAddons_FS9.TabIndex = 44
        Me.chkAddons_FS9.Text = "FS9"
        Me.chkAddons_FS9.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(66, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(153, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Include stock airports for:"
        '
        'chkFSX
        '
        Me.chkFSX.AutoSize = True
        Me.chkFSX.Location = New System.Drawing.Point(271, 31)
        Me.chkFSX.Name = "chkFSX"
        Me.chkFSX.Size = New System.Drawing.Size(46, 17)
        Me.chkFSX.TabIndex = 42
        Me.chkFSX.Text = "FSX"
        Me.chkFSX.UseVisualStyleBackColor = True
        '
        'chkFS9
        '
        Me.chkFS9.AutoSize = True
        Me.chkFS9.Location = New System.Drawing.Point(220, 31)
        Me.chkFS9.Name = "chkFS9"
        Me.chkFS9.Size = New System.Drawing.Size(45, 17)
        Me.chkFS9.TabIndex = 41
        Me.chkFS9.Text = "FS9"
        Me.chkFS9.UseVisualStyleBackColor = True
        '
        'chkUpdate
        '
        Me.chkUpdate.AutoSize = True
        Me.chkUpdate.Location = New System.Drawing.Point(341, 57)
        Me.chkUpdate.Name = "chkUpdate"
        Me.chkUpdate.Size = New System.Drawing.Size(209, 17)
        Me.chkUpdate.TabIndex = 40
        Me.chkUpdate.Text = "Update stock airports with add-on data"
        Me.chkUpdate.UseVisualStyleBackColor = True
        '
        'chkAddons_FSX
        '
        Me.chkAddons_FSX.AutoSize = True
        Me.chkAddons_FSX.Location = New System.Drawing.Point(271, 57)
        Me.chkAddons_FSX.Name = "chkAddons_FSX"
        Me.chkAddons_FSX.Size = New System.Drawing.Size(46, 17)
        Me.chkAddons_FSX.TabIndex = 39
        Me.chkAddons_FSX.Text = "FSX"
        Me.chkAddons_FSX.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(280, 98)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Airports collected"
        '
        'tbCount
        '
        Me.tbCount.Location = New System.Drawing.Point(374, 95)
        Me.tbCount.Name = "tbCount"
        Me.tbCount.Size = New System.Drawing.Size(87, 20)
        Me.tbCount.TabIndex = 35
        '
        'btnCollect
        '
        Me.btnCollect.Location = New System.Drawing.Point(149, 87)
        Me.btnCollect.Name = "btnCollect"
        Me.btnCollect.Size = New System.Drawing.Size(70, 34)
        Me.btnCollect.TabIndex = 31
        Me.btnCollect.Text = "&Collect"
        Me.btnCollect.UseVisualStyleBackColor = True
        '
        'lbAirportList
        '
        Me.lbAirportList.FormattingEnabled = True
        Me.lbAirportList.HorizontalScrollbar = True
        Me.lbAirportList.Location = New System.Drawing.Point(21, 187)
        Me.lbAirportList.Name = "lbAirportList"
        Me.lbAirportList.Size = New System.Drawing.Size(572, 563)
        Me.lbAirportList.TabIndex = 30
        '
        'chkUseBase
        '
        Me.chkUseBase.AutoSize = True
        Me.chkUseBase.Location = New System.Drawing.Point(341, 31)
        Me.chkUseBase.Name = "chkUseBase"
        Me.chkUseBase.Size = New System.Drawing.Size(139, 17)
        Me.chkUseBase.TabIndex = 47
        Me.chkUseBase.Text = "Use provided base data"
        Me.chkUseBase.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(318, 138)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(92, 34)
        Me.btnDelete.TabIndex = 48
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnSubset
        '
        Me.btnSubset.Location = New System.Drawing.Point(192, 138)
        Me.btnSubset.Name = "btnSubset"
        Me.btnSubset.Size = New System.Drawing.Size(97, 34)
        Me.btnSubset.TabIndex = 49
        Me.btnSubset.Text = "&Make Subset"
        Me.btnSubset.UseVisualStyleBackColor = True
        '
        'CollectAirports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 808)
        Me.Controls.Add(Me.btnSubset)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.chkUseBase)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.chkAddons_FS9)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkFSX)
        Me.Controls.Add(Me.chkFS9)
        Me.Controls.Add(Me.chkUpdate)
        Me.Controls.Add(Me.chkAddons_FSX)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbCount)
        Me.Controls.Add(Me.btnCollect)
        Me.Controls.Add(Me.lbAirportList)
        Me.Name = "CollectAirports"
        Me.Text = "Collect Airport Data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkAddons_FS9 As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkFSX As System.Windows.Forms.CheckBox
    Friend WithEvents chkFS9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddons_FSX As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbCount As System.Windows.Forms.TextBox
    Friend WithEvents btnCollect As System.Windows.Forms.Button
    Friend WithEvents lbAirportList As System.Windows.Forms.ListBox
    Friend WithEvents chkUseBase As System.Windows.Forms.CheckBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSubset As System.Windows.Forms.Button
End Class

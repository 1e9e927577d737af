<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimezoneEditor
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
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.label50 = New System.Windows.Forms.Label
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnOpen = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbICAO_IATA = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbStandard = New System.Windows.Forms.TextBox
        Me.tbSummer = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.lblCountry = New System.Windows.Forms.Label
        Me.lblRegion = New System.Windows.Forms.Label
        Me.lblCity = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(178, 145)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 13)
        Me.Label8.TabIndex = 55
        Me.Label8.Text = "Country:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(120, 123)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 13)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Prov./State/Region:"
        '
        'label50
        '
        Me.label50.AutoSize = True
        Me.label50.Location = New System.Drawing.Point(154, 78)
        Me.label50.Name = "label50"
        Me.label50.Size = New System.Drawing.Size(71, 13)
        Me.label50.TabIndex = 53
        Me.label50.Text = "Airport Name:"
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(89, 259)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(98, 35)
        Me.btnApply.TabIndex = 48
        Me.btnApply.Text = "&Apply Update"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(253, 27)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(69, 29)
        Me.btnOpen.TabIndex = 50
        Me.btnOpen.Text = "&Open"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(197, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 13)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "City:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(86, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "ICAO/IATA Code"
        '
        'tbICAO_IATA
        '
        Me.tbICAO_IATA.Location = New System.Drawing.Point(181, 32)
        Me.tbICAO_IATA.Name = "tbICAO_IATA"
        Me.tbICAO_IATA.Size = New System.Drawing.Size(57, 20)
        Me.tbICAO_IATA.TabIndex = 40
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(120, 183)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 13)
        Me.Label3.TabIndex = 58
        Me.Label3.Text = "Offset from UTC/GMT"
        '
        'tbStandard
        '
        Me.tbStandard.Location = New System.Drawing.Point(238, 180)
        Me.tbStandard.Name = "tbStandard"
        Me.tbStandard.Size = New System.Drawing.Size(67, 20)
        Me.tbStandard.TabIndex = 57
        '
        'tbSummer
        '
        Me.tbSummer.Location = New System.Drawing.Point(238, 210)
        Me.tbSummer.Name = "tbSummer"
        Me.tbSummer.Size = New System.Drawing.Size(67, 20)
        Me.tbSummer.TabIndex = 59
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(75, 213)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(157, 13)
        Me.Label4.TabIndex = 60
        Me.Label4.Text = "Summer (leave blank if no DST)"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(230, 78)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(33, 13)
        Me.lblName.TabIndex = 61
        Me.lblName.Text = "name"
        '
        'lblCountry
        '
        Me.lblCountry.AutoSize = True
        Me.lblCountry.Location = New System.Drawing.Point(230, 145)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(42, 13)
        Me.lblCountry.TabIndex = 62
        Me.lblCountry.Text = "country"
        '
        'lblRegion
        '
        Me.lblRegion.AutoSize = True
        Me.lblRegion.Location = New System.Drawing.Point(230, 123)
        Me.lblRegion.Name = "lblRegion"
        Me.lblRegion.Size = New System.Drawing.Size(90, 13)
        Me.lblRegion.TabIndex = 63
        Me.lblRegion.Text = "prov/state/region"
        '
        'lblCity
        '
        Me.lblCity.AutoSize = True
        Me.lblCity.Location = New System.Drawing.Point(230, 100)
        Me.lblCity.Name = "lblCity"
        Me.lblCity.Size = New System.Drawing.Size(23, 13)
        Me.lblCity.TabIndex = 64
        Me.lblCity.Text = "city"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(233, 259)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(106, 36)
        Me.btnSave.TabIndex = 65
        Me.btnSave.Text = "&Save File and Exit"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'TimezoneEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 315)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblCity)
        Me.Controls.Add(Me.lblRegion)
        Me.Controls.Add(Me.lblCountry)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbSummer)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbStandard)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.label50)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbICAO_IATA)
        Me.Name = "TimezoneEditor"
        Me.Text = "Timezone Editor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents label50 As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbICAO_IATA As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbStandard As System.Windows.Forms.TextBox
    Friend WithEvents tbSummer As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblCountry As System.Windows.Forms.Label
    Friend WithEvents lblRegion As System.Windows.Forms.Label
    Friend WithEvents lblCity As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button

End Class

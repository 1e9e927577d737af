<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPTimetable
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
        Me.lblFP = New System.Windows.Forms.Label()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.tbTimetable = New System.Windows.Forms.TextBox()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblFP
        '
        Me.lblFP.AutoSize = True
        Me.lblFP.Location = New System.Drawing.Point(186, 24)
        Me.lblFP.Name = "lblFP"
        Me.lblFP.Size = New System.Drawing.Size(105, 13)
        Me.lblFP.TabIndex = 11
        Me.lblFP.Text = "Flight plan base data"
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(164, 403)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(82, 29)
        Me.btnPrint.TabIndex = 10
        Me.btnPrint.Text = "to &Notepad"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'tbTimetable
        '
        Me.tbTimetable.Location = New System.Drawing.Point(21, 73)
        Me.tbTimetable.Multiline = True
        Me.tbTimetable.Name = "tbTimetable"
        Me.tbTimetable.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbTimetable.Size = New System.Drawing.Size(369, 315)
        Me.tbTimetable.TabIndex = 9
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Location = New System.Drawing.Point(27, 57)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(61, 13)
        Me.lblHeader.TabIndex = 12
        Me.lblHeader.Text = "Header line"
        '
        'FPTimetable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(412, 444)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.lblFP)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.tbTimetable)
        Me.Name = "FPTimetable"
        Me.Text = "FP_Timetable"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFP As System.Windows.Forms.Label
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents tbTimetable As System.Windows.Forms.TextBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
End Class

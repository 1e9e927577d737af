<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Report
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
        Me.lblReport = New System.Windows.Forms.Label
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.btnPrint = New System.Windows.Forms.Button
        Me.tbReport = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblReport
        '
        Me.lblReport.AutoSize = True
        Me.lblReport.Location = New System.Drawing.Point(195, 19)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(49, 13)
        Me.lblReport.TabIndex = 1
        Me.lblReport.Text = "lblReport"
        '
        'PrintDocument1
        '
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(198, 560)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(68, 25)
        Me.btnPrint.TabIndex = 2
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'tbReport
        '
        Me.tbReport.Location = New System.Drawing.Point(16, 49)
        Me.tbReport.Multiline = True
        Me.tbReport.Name = "tbReport"
        Me.tbReport.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbReport.Size = New System.Drawing.Size(436, 499)
        Me.tbReport.TabIndex = 3
        '
        'Report
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(471, 598)
        Me.Controls.Add(Me.tbReport)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.lblReport)
        Me.Name = "Report"
        Me.Text = "Reports"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblReport As System.Windows.Forms.Label
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents tbReport As System.Windows.Forms.TextBox
End Class

Partial Class FPEditor

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lblAlt As System.Windows.Forms.Label
    Friend WithEvents lblArrTime As System.Windows.Forms.Label
    Friend WithEvents lblDepTime As System.Windows.Forms.Label
    Friend WithEvents lblDest As System.Windows.Forms.Label
    Friend WithEvents lblFN As System.Windows.Forms.Label
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents lblOrig As System.Windows.Forms.Label
    Friend WithEvents lblTailNumber As System.Windows.Forms.Label
    Friend WithEvents chkSun As System.Windows.Forms.CheckBox
    Friend WithEvents chkMon As System.Windows.Forms.CheckBox
    Friend WithEvents chkTue As System.Windows.Forms.CheckBox
    Friend WithEvents chkWed As System.Windows.Forms.CheckBox
    Friend WithEvents chkThu As System.Windows.Forms.CheckBox
    Friend WithEvents chkFri As System.Windows.Forms.CheckBox
    Friend WithEvents chkSat As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Compile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_CompileAgain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Merge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Open_Text As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Reload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Traffic_Convert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Traffic_FindFS9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Traffic_Validate As System.Windows.Forms.ToolStripMenuItem
End Class

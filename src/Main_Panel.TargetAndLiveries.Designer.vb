Partial Class Main_Panel
    Inherits System.Windows.Forms.Form

    Friend WithEvents gbTarget As System.Windows.Forms.GroupBox
    Friend WithEvents rbFSX As System.Windows.Forms.RadioButton
    Friend WithEvents rbFS9 As System.Windows.Forms.RadioButton
    Friend WithEvents mnuOptions_ShowMissingACs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rbRefNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbTitle As System.Windows.Forms.RadioButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAC_Renumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSpecialLivery As System.Windows.Forms.Button
    Friend WithEvents chkRenumber As System.Windows.Forms.CheckBox
    Friend WithEvents mnuHelp_Installer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuAC_Replace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSingleLivery As System.Windows.Forms.Button
    Friend WithEvents mnuFile_Traffic_UnusedACs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAC_Install As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAC_Download As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAC_Assign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnInstallArchive As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents chkUseACCfgCruiseSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents mnuAC_CheckDuplicates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents mnuFile_Open_Traffic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_CheckVisit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbCheckVisit As System.Windows.Forms.ToolStripTextBox
End Class

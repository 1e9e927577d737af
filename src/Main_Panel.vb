' Main_Panel is the main Windows Forms window, and this part of it sets up its shared state. It
' declares fixed label strings under INI_ names, plus one merged-files title. It also holds
' per-instance fields for paths, list box mouse positions, a missing-aircraft count and
' single-livery state, which other members of the class read and write. The constructor builds the
' designer controls, and Dispose releases the designer's component container before the base form
' cleans up.
Imports System.ComponentModel
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Main_Panel
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The labels are compile-time constants, so code that matches on them depends on their exact
    ''' text, including spacing, hyphens and underscores.
    ''' </summary>
    Private Const INI_ACCESS_ALL_DRIVES As String = "Access All Drives"
    Private Const INI_ACTIVITY_LEVEL_DISTRIBUTION_MODE As String = "Activity-level Distribution Mode"
    Private Const INI_BASE_FOLDER_FS9 As String = "FS9 Base Folder"
    Private Const INI_BASE_FOLDER_FSX As String = "FSX Base Folder"
    Private Const INI_CONSOLIDATE_WEEKLY_FPS As String = "Consolidate Weekly FPs"
    Private Const INI_DEFAULT_TO_FSX As String = "Default to FSX"
    Private Const INI_ETD_PRESET_INTERVAL As String = "ETD Preset Interval"
    Private Const INI_IDENTIFY_NON_STOCK_APS As String = "Identify Non-Stock APs"
    Private Const INI_LAST_AC_DIR As String = "Last AC Dir"
    Private Const INI_LAST_AI_FOLDER As String = "Last AI Folder"
    Private Const INI_LAST_AIFP_VERSION_RUN As String = "Last Version Run"
    Private Const INI_LAST_AIRPORT_EDIT_FS_VERSION As String = "Last Airport Edit FS Version"
    Private Const INI_LAST_COMPILE_FS_VERSION As String = "Last Compile FS Version"                                         ' Obsolete
    Private Const INI_LAST_COMPILE_TO_FOLDER As String = "Last Compile To Folder"                                           ' Obsolete
    Private Const INI_LAST_COMPILE_TO_FOLDER_FS9 As String = "Last Compile To Folder_FS9"
    Private Const INI_LAST_COMPILE_TO_FOLDER_FSX As String = "Last Compile To Folder_FSX"
    Private Const INI_LAST_FILE_LOADED As String = "Last File Loaded"
    Private Const INI_LAST_TEXT_FILE As String = "Last Text File"
    Private Const INI_LAST_TEXT_FILE_TITLEBAR As String = "Last FP File - TitleBar"
    Private Const INI_LAST_MESSAGE_CHECKED As String = "Last_Message_Checked"
    Private Const INI_LAST_TRAFFIC_FILE As String = "Last Traffic File"
    Private Const INI_LAST_UPDATE_CHECKED As String = "Last_Upate_Checked"
    Private Const INI_LAST_ZIP_FILE As String = "Last Zip File"
    Private Const INI_MINIMUM_SITTIME As String = "Minimum Sit-time"
    Private Const INI_NO_AUTOMATIC_UPDATES As String = "No Automatic Updates"
    Private Const INI_UPDATE_SERVER As String = "Update Server"
    Private Const INI_NO_BACKUPS As String = "No Backups"
    Private Const INI_NO_WARNINGS As String = "Suppress Warnings"
    Private Const INI_RELOAD_ON_STARTUP As String = "Reload on Startup"
    Private Const INI_TARGET_FSVERSION As String = "Target FSVer"
    Private Const INI_TIME_ZONE As String = "Time Zone"
    Private Const INI_USE_IATA_CODES As String = "Use IATA Codes"
    Private Const INI_USE_LOCAL_TIME As String = "Use Local Time"
    Private Const INI_USE_SUMMER_TIME As String = "Use Summer Time"
    Private Const INI_OPEN_FP_EDITOR As String = "Open FP Editor on Startup"
    Private Const INI_SHOW_MISSING_AC As String = "No-Show Missing ACs"
    Private Const INI_LAST_COMPILE_SUFFIX As String = "Last Compile Suffix Checked"
    Private Const INI_DEFAULT_REPAINT_FOLDER As String = "Default Repaint Folder"
    Private Const INI_PATH_FS9_CFG As String = "Manual Path to FS9.cfg"
    Private Const INI_PATH_FSX_CFG As String = "Manual Path to FSX.cfg"
    Private Const INI_RENUMBER_AC_FROM_1 As String = "RenumberFrom1"
    Private Const INI_USE_STRUCTURED_FILENAME As String = "Use Structured Filename"
    Private Const INI_STRUCTURED_FILENAME_KEY As String = "Structured Filename Key"
    Private Const INI_LAST_SIMOBJECTS_FOLDER As String = "Last SimObjects Folder"
    Private Const INI_USE_AC_CRUISE_SPEED As String = "Use Cruise Speed from Aircraft.cfg"
    Private Const INI_NO_TOOLTIPS As String = "Don't Show ToolTips"
    Private Const INI_RESEQUENCE_FPS As String = "Resequence FPs Before Compile"
    Private Const INI_SHOW_AIRPORT_NAME As String = "Show Airport Name"
    Private Const INI_SHOW_AIRPORT_CITY As String = "Show Airport City"
    Private Const INI_SHOW_AIRPORT_UTCOFFSET As String = "Show Airport UTC Offset"
    Private Const INI_SAVE_ALL_TEXTURES As String = "Save All Textures"
    Private Const INI_USE_32BIT_TEXTURES As String = "Use_32bit Textures"

    ''' <summary>
    ''' This title is kept as a constant so the same text is produced and recognised wherever merged
    ''' loads are handled.
    ''' </summary>
    Private Const TITLE_MERGED_FILES As String = "(Merged Files)"

    Private tmrStartUp As New Timer

    ''' <summary>
    ''' The three paths start as empty strings rather than Nothing, so string operations on them
    ''' work before any path has been chosen.
    ''' </summary>
    Private sPath_Source As String = ""
    Private sPath_SpecialLivery As String = ""
    Private sPath_Save As String = ""

    ''' <summary>
    ''' Paired with lbAC_RightEdge, this records a horizontal span on the aircraft list box taken at
    ''' the moment of a right-click.
    ''' </summary>
    Private lbAC_LeftEdge As Integer                                                        ' For keeping where user right-clicked on the Listbox
    Private lbAC_RightEdge As Integer
    Private iMouseOverItem As Integer                                               ' Which item the mouse is over - for tooltip display
    ''' <summary>
    ''' The count starts at zero for each new form instance and is not reset anywhere in this part
    ''' of the class.
    ''' </summary>
    Private nMissingACs As Integer = 0

    Private bSLEntryEnabled As Boolean
    Private sSLSceneryFolder As String

    ''' <summary>
    ''' False on a new instance; the flag lets one-time activation work be told apart from later
    ''' activations.
    ''' </summary>
    Private bMainPanelActivated As Boolean = False
    Private sAirline As String

    ''' <summary>
    ''' The array is declared without bounds, so it is Nothing until a ReDim sizes it, and it must
    ''' not be indexed before that.
    ''' </summary>
    Private sRegNo_SingleLivery() As String                                                 ' Will be Redim-ed and used only for a collection process in Acs.InstallTextureFolder
    Private bSLInstalled As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run first, because it creates the controls that every other member
    ''' expects to exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs even if disposing the components
        ' container throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone; components is also Nothing when the designer created no container
            ' entries.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base form receives the same disposing flag, so its own cleanup follows the same
            ' managed versus finalizer path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

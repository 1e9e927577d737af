''' <summary>
''' Display, time-basis and program options saved to AIFP.ini by Main_Panel.SaveIniFile
''' and read back by Main_Panel_Load at the next start; the update check (CheckForUpdate) against a
''' server started here on 127.0.0.1 over stubs/update-server; the About box; printing a report.
''' </summary>
Public Class OptionsTests

    Private Shared ReadOnly IniPath As String = Path.Combine(TestHome.SP, "AIFP.ini")

    ''' <summary>Shows and disposes a new Main_Panel, so that Main_Panel_Load reads AIFP.ini as at start.</summary>
    Private Shared Sub StartMainPanel(ByVal act As Action(Of Main_Panel))
        Common.sPath_FS9 = ""
        Common.sPath_FSX = ""
        Using f As New Main_Panel
            f.Show()
            act(f)
        End Using
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>The program's defaults for the options these tests change.</summary>
    Private Shared Sub ResetOptions()
        Common.bStartup = False
        Common.bBackupFiles = False
        Common.bSuppressWarnings = False
        Common.bIDNonStockAPs = False
        Common.bAccessAllDrives = False
        Common.bNoUpdateOnStartup = False
        Common.sUpdateServer = ""
        Common.bUseIATA = False
        Common.bUseLocalTime = False
        Common.bUseSummerTime = False
        Common.bShowAP_Name = True
        Common.bShowAP_City = True
        Common.bShowAP_UTCOffset = True
        Common.bToolTips = True
        Common.bAlwaysRenumberACs = False
        Common.bUseACCfgCruiseSpeed = False
        Common.bShowMissingACs = True
        Common.nSit_Minimum = 5
        Common.nETDPreset = 20
    End Sub

    ''' <summary>
    ''' The options in AIFP.ini are read at start into the flags, menu ticks and
    ''' boxes; changed from the Options menu ("Make Backup Files", "Check for Updates At Startup")
    ''' they are written back by SaveIniFile and read again at the next start.
    ''' </summary>
    <Fact>
    Public Sub OptionsAreSavedToIniAndReadBackAtTheNextStart()
        TestHome.Prepare()
        Try
            File.WriteAllLines(IniPath, {"No Automatic Updates=True", "No Backups=False", "Suppress Warnings=True",
                                         "Identify Non-Stock APs=True", "Access All Drives=True", "Use IATA Codes=True",
                                         "Use Local Time=True", "Use Summer Time=True", "Show Airport Name=False",
                                         "Show Airport City=True", "Show Airport UTC Offset=True", "Don't Show ToolTips=True",
                                         "RenumberFrom1=True", "Use Cruise Speed from Aircraft.cfg=True", "No-Show Missing ACs=True",
                                         "Minimum Sit-time=-45", "ETD Preset Interval=35", "Update Server=http://127.0.0.1:9"})
            StartMainPanel(Sub(f)
                               Assert.True(Common.bNoUpdateOnStartup)
                               Assert.True(Common.bBackupFiles)
                               Assert.True(Common.bSuppressWarnings AndAlso Common.bIDNonStockAPs AndAlso Common.bAccessAllDrives)
                               Assert.True(Common.bUseIATA AndAlso Common.bUseLocalTime AndAlso Common.bUseSummerTime)
                               Assert.Equal({False, True, True}, {Common.bShowAP_Name, Common.bShowAP_City, Common.bShowAP_UTCOffset})
                               Assert.False(Common.bToolTips)
                               Assert.True(f.chkRenumber.Checked AndAlso Common.bAlwaysRenumberACs)
                               Assert.True(f.chkUseACCfgCruiseSpeed.Checked AndAlso Common.bUseACCfgCruiseSpeed)
                               ' The sign of the sit-time keeps its tick; the box shows the minutes.
                               Assert.False(f.mnuFP_Sit_Minimum.Checked)
                               Assert.Equal("45", f.tbSit_Minimum.Text)
                               Assert.True(f.mnuFP_ETDPreset.Checked)
                               Assert.Equal("35", f.tbETDPreset.Text)
                               Assert.Equal("http://127.0.0.1:9", Common.sUpdateServer)

                               ' Options menu opened; "Make Backup Files" switched off and "Check for
                               ' Updates At Startup" on.
                               CallPrivate(f, "mnuOptions_Click", f.mnuOptions, EventArgs.Empty)
                               Assert.True(f.mnuOptions_Backup.Checked)
                               Assert.False(f.mnuOptions_Updates.Checked)
                               f.mnuOptions_Backup.PerformClick()
                               f.mnuOptions_Updates.PerformClick()
                               Assert.False(Common.bBackupFiles)
                               Assert.False(Common.bNoUpdateOnStartup)
                               ' Only the start-up check is switched on; the test runs none.
                               Common.sUpdateServer = "http://127.0.0.1:" & FreePort()
                               CallPrivate(f, "SaveIniFile")
                           End Sub)

            Dim sIni() As String = File.ReadAllLines(IniPath)
            For Each sLine As String In {"No Backups=True", "No Automatic Updates=False", "Suppress Warnings=True", "Use IATA Codes=True",
                                         "Use Summer Time=True", "Show Airport Name=False", "Don't Show ToolTips=True", "RenumberFrom1=True",
                                         "Minimum Sit-time=-45", "ETD Preset Interval=35", "Update Server=" & Common.sUpdateServer}
                Assert.Contains(sLine, sIni)
            Next

            Dim sServer As String = Common.sUpdateServer
            ResetOptions()
            Common.bBackupFiles = True
            StartMainPanel(Sub(f)
                               Assert.False(Common.bBackupFiles)
                               Assert.False(Common.bNoUpdateOnStartup)
                               Assert.Equal(sServer, Common.sUpdateServer)
                               Assert.True(Common.bUseSummerTime)
                               Assert.Equal(-45, Common.nSit_Minimum)
                           End Sub)
        Finally
            File.Delete(IniPath)
            ResetOptions()
        End Try
    End Sub

    ''' <summary>
    ''' Help / Check for Update asks the server of "Update Server" for Update.dat, finds the
    ''' newer version, downloads its zip into the program folder and checks that it is a zip.
    ''' </summary>
    <Fact>
    Public Sub UpdateCheckFindsTheNewerVersionAndDownloadsItsZip()
        TestHome.Prepare()
        Dim nPort As Integer = FreePort()
        Dim sZip As String = Path.Combine(TestHome.SP, "aifp_v2.2.0.zip")
        Dim pServer As Process = Process.Start(New ProcessStartInfo("python3", "-m http.server --bind 127.0.0.1 " & nPort) With {
            .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True,
            .WorkingDirectory = Path.Combine(TestHome.Repo, "stubs", "update-server")})
        Try
            WaitFor(Function()
                        Try
                            Using c As New Net.Sockets.TcpClient("127.0.0.1", nPort)
                                Return True
                            End Using
                        Catch ex As Net.Sockets.SocketException
                            Return False
                        End Try
                    End Function, "the update server")
            File.Delete(sZip)
            Common.bNoUpdateOnStartup = False
            Common.sUpdateServer = "http://127.0.0.1:" & nPort
            ' Yes to the download; No to closing the program to install it.
            Using boxes As New UiDriver(Function(s) If(s.Contains("Do you wish to download it?"), Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.No))
                Dim chk As New CheckForUpdate
                chk.Start(True)
                WaitFor(Function() boxes.Texts.Count >= 2, "the download")
                Assert.StartsWith("AI Flight Planner Version 2.2.0 is available.", boxes.Texts(0))
                Assert.StartsWith("The archive file ""aifp_v2.2.0.zip"" has been placed in your AI Flight Planner folder.", boxes.Texts(1))
            End Using
            Assert.True(Utilities.IsZip(sZip, False, True))
            Assert.Equal(New FileInfo(Path.Combine(TestHome.Repo, "stubs", "update-server", "aifp_v2.2.0.zip")).Length, New FileInfo(sZip).Length)
        Finally
            pServer.Kill()
            pServer.WaitForExit()
            File.Delete(sZip)
            Common.sUpdateServer = ""
        End Try
    End Sub

    ''' <summary>With no server at the address, the check says it cannot connect.</summary>
    <Fact>
    Public Sub UpdateCheckWithNoServerSaysItCannotConnect()
        TestHome.Prepare()
        Try
            Common.bNoUpdateOnStartup = False
            Common.sUpdateServer = "http://127.0.0.1:" & FreePort()
            Using boxes As New UiDriver()
                Dim chk As New CheckForUpdate
                chk.Start(True)
                WaitFor(Function() boxes.Texts.Count >= 1, "the message")
                Assert.StartsWith("Unable to establish communication with the AI Flight Planner server.", boxes.Texts(0))
                Assert.Contains("ConnectFailure", boxes.Texts(0))
            End Using
        Finally
            Common.sUpdateServer = ""
        End Try
    End Sub

    ''' <summary>Help / About shows the program's name and version.</summary>
    <Fact>
    Public Sub AboutBoxShowsNameAndVersion()
        Dim sText As String = ""
        Using New UiDriver(, Sub(frm)
                                If TypeOf frm Is AboutBox Then
                                    sText = frm.Controls.OfType(Of Windows.Forms.Label).First.Text
                                    frm.Close()
                                End If
                            End Sub)
            AboutBox.Open()
        End Using
        Assert.Equal("AI Flight Planner" & vbCrLf & vbCrLf & "Version 2.1.21", sText)
    End Sub

    ''' <summary>Counts the pages a print makes, drawing them on a bitmap instead of sending them.</summary>
    Private Class PageCounter
        Inherits Drawing.Printing.PrintController
        Friend nPages, nLines As Integer
        Private bmp As Drawing.Bitmap
        ' A blank page of the paper's size in points at 72 dpi, as Mono's print Graphics draws.
        Public Overrides Function OnStartPage(ByVal document As Drawing.Printing.PrintDocument, ByVal e As Drawing.Printing.PrintPageEventArgs) As Drawing.Graphics
            nPages += 1
            bmp = New Drawing.Bitmap(e.PageBounds.Width * 72 \ 100, e.PageBounds.Height * 72 \ 100)
            bmp.SetResolution(72, 72)
            Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
            g.Clear(Drawing.Color.White)
            Return g
        End Function
        ' Counts the rows of text that start at the left margin, 50 (the heading and the lines).
        Public Overrides Sub OnEndPage(ByVal document As Drawing.Printing.PrintDocument, ByVal e As Drawing.Printing.PrintPageEventArgs)
            Dim bWasInk As Boolean
            For y As Integer = 0 To bmp.Height - 1
                Dim bInk As Boolean = Enumerable.Range(48, 6).Any(Function(x) bmp.GetPixel(x, y).R < 128)
                If bInk AndAlso Not bWasInk Then nLines += 1
                bWasInk = bInk
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A report of more than five lines opens in the Report window; its Print prints the
    ''' title and lines on as many pages as they need. The page size comes from the default printer,
    ''' so a printer must be installed (see README, Printer).
    ''' </summary>
    <Fact>
    Public Sub ReportPrintsItsLinesOnPages()
        Dim listMsg As List(Of String) = Enumerable.Range(1, 150).Select(Function(n) "Line " & n).ToList
        ' Reports that earlier tests left open are closed first.
        For Each frm As Report In Windows.Forms.Application.OpenForms.OfType(Of Report).ToList
            frm.Close()
        Next
        WaitFor(Function() Not Windows.Forms.Application.OpenForms.OfType(Of Report).Any, "the earlier reports to close")
        Common.OutputListMsg(listMsg, "Observations:", "Test Report", Nothing, Nothing, "")
        WaitFor(Function() Windows.Forms.Application.OpenForms.OfType(Of Report).Any, "the report")
        Dim rep As Report = Windows.Forms.Application.OpenForms.OfType(Of Report).Single
        Try
            Assert.Equal("Test Report", rep.Text)
            Assert.StartsWith("Line 1" & vbCrLf & "Line 2" & vbCrLf, rep.tbReport.Text)
            Dim pc As New PageCounter
            rep.PrintDocument1.PrintController = pc
            Press(rep.btnPrint)
            Assert.InRange(pc.nPages, 2, 3)
            ' Every line is on a page: 150 and the heading "Observations:".
            Assert.Equal(151, pc.nLines)
            pc.nPages = 0
            rep.tbReport.Text = "Line 1" & vbCrLf & "Line 2"
            Press(rep.btnPrint)
            Assert.Equal(1, pc.nPages)
        Finally
            rep.Close()
        End Try
    End Sub

End Class

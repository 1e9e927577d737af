Imports System.Net
Imports System.IO
Imports System.ComponentModel

Public Class CheckForUpdate

    ''' <summary>
    ''' nReTrys starts at this value and drops by one per finished download, so MAX_RETRYS = 2
    ''' allows 3 download attempts in all.
    ''' </summary>
    Const MAX_RETRYS As Integer = 2
    ''' <summary>
    ''' Start creates the visible form and stores it here, in the field of the instance that Start
    ''' was called on.
    ''' </summary>
    Dim frmAutoUpdate As CheckForUpdate = Nothing
    Dim sInstructions As String = "To install the update, unzip the archive (.zip) file into your AI Flight Planner folder.  "
    Dim sProblem As String = "There was a problem running the Auto Update. Please try again later.  If the problem persists, please report it in the AI Flight Planner support forum." & vbCrLf & vbCrLf & _
        "Description of problem: " & vbCrLf & vbCrLf
    Dim sCorrupt As String = "The update control file on the AI Flight Planner server appears to be corrupt.  If this situation persists, please post a noticer in the fsDeveloper support forum."
    ''' <summary>
    ''' After a successful fetch this holds the control file split on "|": index 0 is the version,
    ''' index 1 the zip URL, and any further fields are message text.
    ''' </summary>
    Dim data() As String = {"", "", ""}
    Dim sZipName As String
    Dim sZipSave As String
    Dim urlUpdate As Uri
    Dim sRemotePath As String = "http://updates.example/AIFP"
    Dim sURL As String
    Dim sMsg_NoConnection As String = "Unable to establish communication with the AI Flight Planner server."
    Dim bNoConnect As Boolean = False
    ''' <summary>
    ''' -1 means no further download attempt should be made.
    ''' </summary>
    Dim nReTrys As Integer = -1

    ''' <summary>
    ''' These are Shared, so the confirm flag, timer and WebClient are seen by every instance,
    ''' including the new form Start opens.
    ''' </summary>
    Private Shared bConfirmNoUpdate As Boolean = False
    Private Shared tmrUpdate As System.Windows.Forms.Timer = Nothing
    Private Shared wc As System.Net.WebClient = Nothing


    ''' <summary>
    ''' bConfirm is true for a user-requested check, which also reports "already current" and errors
    ''' that a silent start-up check would not.
    ''' </summary>
    Friend Sub Start(ByVal bConfirm As Boolean)
        bConfirmNoUpdate = bConfirm
        If frmAutoUpdate IsNot Nothing Then frmAutoUpdate.Close()
        frmAutoUpdate = New CheckForUpdate
        frmAutoUpdate.Show()
    End Sub

    ''' <summary>
    ''' Initialization: display Auto Update form
    ''' </summary>
    Private Sub CheckUpdates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "AI Flight Planner"
        ' The check is started from the shared timer rather than directly from Load.
        Utilities.MakeTimer(tmrUpdate, 10, AddressOf GoCheck)
    End Sub

    Private Sub GoCheck(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The timer is cleared first so that GoCheck runs only once.
        Utilities.ClearTimer(tmrUpdate)
        GetControlFile()

    End Sub

    Private Sub GetControlFile()
        Try
            bNoConnect = False
            ' A non-empty sUpdateServer replaces the default remote path, and relative zip URLs
            ' are later resolved against it too.
            If sUpdateServer <> "" Then sRemotePath = sUpdateServer
            nReTrys = MAX_RETRYS
            wc = New System.Net.WebClient()
            ' NoCacheNoStore makes every check fetch the control file fresh, not from a cache.
            wc.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
            Dim sFile As String = "Update.dat"
            AddHandler wc.DownloadStringCompleted, AddressOf CheckUpdateControlFile
            wc.DownloadStringAsync(New Uri(sRemotePath & "/" & sFile))
        Catch ex As System.Net.WebException
            If ex.Status = WebExceptionStatus.ConnectFailure Then
                bNoConnect = True
                NoConnection(Nothing, Nothing)
            Else
                If bConfirmNoUpdate Then
                    MsgBox(sMsg_NoConnection & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                    Me.Close()
                End If
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Updates timed out.  Report and exit
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NoConnection(ByVal sender As System.Object, ByVal e As System.Net.DownloadStringCompletedEventArgs)
        ' An earlier opt-out gets a short notice. A connect failure asks whether to turn checking
        ' off, and Yes sets bNoUpdateOnStartup. Otherwise e.Error is shown, which is the path
        ' taken from CheckUpdateControlFile. Every branch closes the form.
        If bNoUpdateOnStartup Then
            MsgBox(sMsg_NoConnection)
        ElseIf bNoConnect Then
            bNoUpdateOnStartup = (MsgBox("Your computer system does not currently have Internet access or otherwise is unable to access the AI Flight Planner server.  Do you wish automatic update checking to be turned off?  (It can be reinstated at any time by setting the ""No Automatic Updates"" item in the SAMM.ini file to ""False"".", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
        Else
            MsgBox(sMsg_NoConnection & vbCrLf & vbCrLf & e.Error.ToString & vbCrLf & vbCrLf & "  Please try again later.")
        End If
        Me.Close()
    End Sub

    Private Sub CheckUpdateControlFile(ByVal sender As System.Object, ByVal e As System.Net.DownloadStringCompletedEventArgs)
        ' Updated update control file has been downloaded...check it
        Dim sError As String = ""
        Utilities.ClearTimer(tmrUpdate)
        Me.WindowState = FormWindowState.Minimized
        Try
            ' A cancelled fetch with no error matches neither branch and simply reaches Finally,
            ' which closes the form.
            If Not e.Cancelled And e.Error Is Nothing Then
                data = Split(e.Result, "|")
                ' For example, "2.1.0|aifp.zip|Bug fixes" passes, but "2.1.0" alone or "|aifp.zip"
                ' is treated as corrupt. Exit Try still runs Finally, which shows the error.
                If data.GetUpperBound(0) < 1 OrElse data(0).Trim = "" OrElse data(1).Trim = "" Then
                    sError = sCorrupt
                    Exit Try
                ElseIf IsNewerVersion(data(0)) Then
                    Dim i As Integer
                    Dim Result As MsgBoxResult

                    ' Result stays 0 unless a prompt is answered, so the later "continue checking"
                    ' question is asked only after a No.
                    Result = 0
                    sURL = data(1).Trim
                    If sURL.EndsWith(".zip") Then
                        i = sURL.LastIndexOf("/")
                        ' The version text becomes part of a file name, so a version such as "2/1"
                        ' is rejected as corrupt.
                        sZipName = "aifp_v" & data(0) & ".zip"
                        If sZipName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                            sError = sCorrupt
                            Exit Try
                        End If
                        sZipSave = Application.StartupPath & "\" & sZipName
                        ' A relative entry such as "aifp.zip" becomes sRemotePath & "/aifp.zip".
                        If Not sURL.StartsWith("http://", StringComparison.OrdinalIgnoreCase) AndAlso Not sURL.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then sURL = sRemotePath & "/" & sURL
                        urlUpdate = New Uri(sURL)
                        Beep()
                        ' An existing zip in the startup folder means it was already downloaded,
                        ' so the user is offered installation instead.
                        If Not Utilities.FileExists(sZipSave, False) Then
                            Dim sMsg As String = "AI Flight Planner Version " & data(0) & " is available. "
                            ' Fields from index 2 on are joined with no separator, so any "|"
                            ' inside the message text is dropped.
                            For i = 2 To data.GetUpperBound(0)
                                sMsg = sMsg & data(i)
                            Next

                            Result = MsgBox(sMsg & _
                                    vbCrLf & vbCrLf & "Do you wish to download it?", MsgBoxStyle.YesNo)
                            If Result = MsgBoxResult.Yes Then
                                MessageBox_NonModal.MsgBox_NonModal("Downloading " & sZipName, 0, -1, False)
                                ' The same shared WebClient is reused, and DownloadComplete takes
                                ' over from here, including retries.
                                AddHandler wc.DownloadFileCompleted, AddressOf DownloadComplete
                                wc.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
                                wc.DownloadFileAsync(urlUpdate, sZipSave)
                            End If
                        Else
                            Result = MsgBox("You have previously downloaded the latest version of AI Flight Planner, but have not yet installed it.  Would you like to install it now?", MsgBoxStyle.YesNo)
                            If Result = MsgBoxResult.Yes Then
                                MsgBox(sInstructions & "AI Flight Planner will now close.")
                                End
                            End If
                        End If
                    Else
                        sError = sCorrupt
                    End If
                    ' This runs only when no error occurred and the user declined either the
                    ' download or the install.
                    If sError = "" And Result = MsgBoxResult.No Then
                        If MsgBox("Do you wish to continue checking for updates at start-up?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then bNoUpdateOnStartup = True
                    End If
                Else
                    ' When the version is not newer, a start-up check stays silent, and only a
                    ' user-requested check reports it.
                    If bConfirmNoUpdate Then MsgBox("The most recent release of AI Flight Planner is installed")
                End If
            ElseIf e.Error IsNot Nothing Then
                NoConnection(sender, e)
            End If
        Catch ex As System.Net.WebException
            sError = "Unable to access update control file on the AI Flight Planner server." & vbCrLf & vbCrLf & ex.Message
        Finally
            ' Finally closes the form on every path, and on error it also deletes any partial zip
            ' at sZipSave.
            If sError <> "" Then
                MsgBox(sError, MsgBoxStyle.Critical)
                Utilities.DeleteFile(sZipSave)
            End If
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' A cancel ends retries. Otherwise one attempt is used up, and an error or a non-zip file is
    ''' deleted. From nReTrys = 2, failures leave 1 and then 0, and each of those retries; the third
    ''' failure reaches -1, shows the "3 unsuccessful attempts" message and closes. A valid zip sets
    ''' -1 to stop retrying.
    ''' </summary>
    Private Sub DownloadComplete(ByVal sender As System.Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        'The update should have been downloaded now; check for it

        MessageBox_NonModal.CloseMsgBox()
        If e.Cancelled Then
            MsgBox("Download cancelled")
            nReTrys = -1
        Else
            nReTrys -= 1
            If e.Error IsNot Nothing Then
                MsgBox(sProblem & vbCrLf & vbCrLf & e.Error.ToString, MsgBoxStyle.Critical)
                Utilities.DeleteFile(sZipSave)
            Else
                ' An error does not set nReTrys to -1, so error attempts are retried just like
                ' invalid archives.
                If Not Utilities.IsZip(sZipSave, True, False) Then
                    If nReTrys < 0 Then
                        MsgBox("AI Flight Planner is having difficulty downloading the update.  It has made " & (MAX_RETRYS + 1).ToString & " unsuccessful attempts.  Please try again later or download manually from """ & urlUpdate.ToString & """.")
                    End If
                    Utilities.DeleteFile(sZipSave)
                Else
                    nReTrys = -1
                    If MsgBox("The archive file """ & sZipName & """ has been placed in your AI Flight Planner folder.  " & sInstructions & _
                        "Do you wish to close AI Flight Planner and install the new version now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        MsgBox(sInstructions & "AI Flight Planner will now close.")
                        End
                    End If
                End If
            End If
        End If
        ' Each retry uses a fresh WebClient, and the handler is removed from the old one first so
        ' DownloadComplete is not attached twice.
        If nReTrys >= 0 Then
            If wc IsNot Nothing Then
                RemoveHandler wc.DownloadFileCompleted, AddressOf DownloadComplete
                wc.Dispose()
            End If
            wc = New System.Net.WebClient()
            AddHandler wc.DownloadFileCompleted, AddressOf DownloadComplete
            wc.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
            wc.DownloadFileAsync(urlUpdate, sZipSave)
        Else : Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Dot-separated parts are compared as integers from left to right, with a missing part
    ''' counting as 0. For example, "2.1" against "2.0.5" compares 2 = 2, then 1 &gt; 0, giving
    ''' True, while "2.1" against "2.1.0" gives False. A non-numeric part in the new version falls
    ''' back to a case-insensitive ordinal comparison of the whole strings.
    ''' </summary>
    Private Shared Function IsNewerVersion(ByVal sVersion As String) As Boolean
        Dim sNew() As String = sVersion.Trim.Split("."c)
        Dim sCur() As String = AIFP_THIS_VERSION.Split("."c)
        For i As Integer = 0 To Math.Max(sNew.Length, sCur.Length) - 1
            Dim n As Integer = 0, c As Integer = 0
            If i < sNew.Length AndAlso Not Integer.TryParse(sNew(i).Trim, n) Then Return String.Compare(sVersion, AIFP_THIS_VERSION, StringComparison.OrdinalIgnoreCase) > 0
            ' Each part of the current version is converted with CInt, which requires it to be
            ' numeric.
            If i < sCur.Length Then c = CInt(sCur(i))
            If n <> c Then Return n > c
        Next
        Return False
    End Function

   ''' <summary>
   ''' Cleanup happens only on an instance whose frmAutoUpdate is set. It disposes the shared
   ''' WebClient and the stored form, and clears the reference.
   ''' </summary>
   Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If frmAutoUpdate IsNot Nothing Then
            If wc IsNot Nothing Then wc.Dispose()
            frmAutoUpdate.Dispose()
            frmAutoUpdate = Nothing
        End If
    End Sub


End Class

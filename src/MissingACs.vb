Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Public Class MissingACs

    ''' <summary>
    ''' This holds one name=value pair taken from the cfg file. The fields are assigned in place
    ''' inside the array.
    ''' </summary>
    Private Structure param
        Friend Field As String
        Friend Value As String
    End Structure

    Private Shared frmMissingACs As MissingACs = Nothing
    ''' <summary>
    ''' This is Shared so the last selected RefNo survives closing and reopening the form.
    ''' lbMissing_SelectedIndexChanged keeps it current.
    ''' </summary>
    Private Shared nRefNo_Selected As Integer = 0
    Private WithEvents lbMissing As listboxMissingACs
    Private bNoConnect As Boolean = False
    Private bDownload_All As Boolean = False
    Private iIndex_Substitute As Integer
    Private bSubstituteStayOpen As Boolean
    Private sMsg_NoConnection As String = "Unable to establish a connection to the repaint server."
    Private iNowDownloading As Integer
    Private iDownload_End As Integer
    Private sPath_File_Download As String
    Private selectedIndices As List(Of Integer)

    Friend Shared Sub Open(ByVal nRefNo As Integer, ByVal bConfirm As Boolean)
        nRefNo_Selected = nRefNo

        ' The field is assigned before ShowDialog because Load runs Reconfigure, which reads
        ' frmMissingACs for its Graphics, Font and rbRefNo.
        frmMissingACs = New MissingACs()
        ' An empty list never shows the form. The instance is disposed and the field cleared, so
        ' MissingACsOpen reports False.
        If listMissingACs.Count > 0 Then
            frmMissingACs.ShowDialog()
        Else
            frmMissingACs.Dispose()
            frmMissingACs = Nothing
            If bConfirm Then MsgBox("All required AI Aircraft are installed on your system")
        End If
    End Sub

    Friend Shared Function MissingACsOpen() As Boolean
        Return (frmMissingACs IsNot Nothing)
    End Function

    Private Sub MissingACs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set the FS version RadioButtons to be the same as the hidden ones on Main_Panel
        SetFSVerRBs(rbFS9, rbFSX, Common.fTargetFSVer, True)

        rbRefNo.Checked = Main_Panel.rbRefNo.Checked
        rbTitle.Checked = Main_Panel.rbTitle.Checked

        'Create the listboxMissingACs; it is placed over the lbDummy control in Reconfigure
        lbMissing = New listboxMissingACs
        ' At least five rows are shown, plus 5 pixels, capped at half the working-area height. For
        ' example, with ItemHeight 13 and 3 items the height is 13 × 5 + 5 = 70.
        lbMissing.Size = New Size(lbDummy.Width, _
                                  Math.Min( _
                                    (Screen.GetWorkingArea(Me).Height \ 2), _
                                    (lbMissing.ItemHeight * System.Math.Max(5, listMissingACs.Count) + 5)))

        chkSaveAllTextures.Checked = bSaveAllTextures
        chkUse32bitTextures.Checked = bUse32bitTextures

        Reconfigure()
    End Sub

    Private Sub Reconfigure()
        'To reconfigure for change in target FS Version or change in "Sequence By"
        Dim iIndex As Integer
        Dim iWidth_Line As Integer
        Dim iWidth_Max As Integer = 0
        Dim iWidth_MaxWReg As Integer = 0

        If lbMissing IsNot Nothing Then
            'Add those AC titles that have not been installed to the listboxMissingACs
            'and determine the longest title
            lbMissing.BeginUpdate()
            lbMissing.Items.Clear()
            lbMissing.Location = lbDummy.Location
            lbMissing.SelectionMode = SelectionMode.MultiExtended
            lbMissing.DrawMode = DrawMode.OwnerDrawFixed
            lbMissing.IntegralHeight = False
            Me.Controls.Add(lbMissing)
            lbDummy.Visible = False

            Dim item As MissingAC
            Dim acitem As listAC.ACListItem
            ' Measuring goes through the shared frmMissingACs, not Me, so Open must assign that
            ' field before ShowDialog raises Load.
            Using G As Graphics = frmMissingACs.CreateGraphics
                For Each item In listMissingACs
                    ' Rows are single-space placeholders. DrawItem paints the text from
                    ' listMissingACs by row index, so row N must always correspond to
                    ' listMissingACs(N).
                    lbMissing.Items.Add(" ")
                    acitem = listAC_Main(item.Index)
                    iWidth_Line = CType(G.MeasureString(listAC.ACListItem_ToString(acitem, frmMissingACs.rbRefNo.Checked), frmMissingACs.Font).Width, Integer)
                    iWidth_Max = Math.Max(iWidth_Max, iWidth_Line)
                    iWidth_MaxWReg = Math.Max(iWidth_MaxWReg, iWidth_Line + CType(G.MeasureString(item.RegNos, frmMissingACs.Font).Width, Integer))
                Next
            End Using

            'If the user has chosen to show registrations, resize the listboxMissingACs so it falls
            'just short of the lastest registration data
            If chkShowRegNos.Checked Then
                iWidth_Line = iWidth_MaxWReg
            Else
                iWidth_Line = iWidth_Max
            End If

            'Determine the height of the listbox
            lbMissing.Height = Math.Min( _
                                        (Screen.GetWorkingArea(Me).Height \ 2), _
                                        (lbMissing.ItemHeight * System.Math.Max(5, listMissingACs.Count) + 5))

            'Determine whether a horizontal scrollbar is necessary for the listboxMissingACs
            lbMissing.HorizontalScrollbar = iWidth_Line > lbMissing.Width
            'If a horizontal scrollbar is necessary size the listbox to accommodate it
            'by increasing the height
            If lbMissing.HorizontalScrollbar Then
                ' The scroll extent is the widest measured line, with or without registrations
                ' depending on chkShowRegNos.
                lbMissing.HorizontalExtent = iWidth_Line
                ' The horizontal scrollbar takes space inside the list, so 20 pixels are added to
                ' keep the same rows visible.
                lbMissing.Height = lbMissing.Height + 20
            End If

            'Determine the Y-coordinate all controls will be placed at
            iIndex = lbMissing.Location.Y + lbMissing.Height + 15

            'Move the direct action controls to an appropriate distance below the listboxMissingACs
            With chkSaveAllTextures
                ' The checkboxes sit 15 pixels below the list, the buttons 30 pixels lower, and
                ' the client area ends 45 pixels below the top of the button row.
                .Location = New Point(.Location.X, iIndex)
            End With
            With chkUse32bitTextures
                .Location = New Point(.Location.X, iIndex)
            End With
            iIndex = iIndex + 30
            With btnDownload
                .Location = New Point(.Location.X, iIndex)
            End With
            With btnAssign
                .Location = New Point(.Location.X, iIndex)
            End With
            With btnInstall
                .Location = New Point(.Location.X, iIndex)
            End With
            With btnInstallAll
                .Location = New Point(.Location.X, iIndex)
            End With
            With btnSubstitute
                .Location = New Point(.Location.X, iIndex)
            End With
            With Me
                .ClientSize = New System.Drawing.Size(.ClientSize.Width, iIndex + 45)

                'If we have reloaded with a pre-selected refno, select that item
                If nRefNo_Selected > 0 Then
                    ' This reselects the first row whose RefNo equals the remembered one. A value
                    ' of 0 means nothing was remembered.
                    Dim iIndex_AC As Integer
                    For iIndex_AC = 0 To listMissingACs.Count - 1
                        If listMissingACs(iIndex_AC).RefNo = nRefNo_Selected Then
                            lbMissing.SelectedIndex = iIndex_AC
                            Exit For
                        End If
                    Next
                End If
                lbMissing.EndUpdate()
            End With
        End If
    End Sub

    Private Sub Form_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Application.DoEvents()
        ' Rescanning is skipped while UnpackArchive holds bUnpackMsgBox, so closing its dialogs
        ' does not rescan repaints mid-unpack.
        If Not bUnpackMsgBox Then
            bDownload_All = ScanRepaints(NewRepaints)
        End If
        EnableControls()
    End Sub

    Private Sub Form_Closing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.FormClosing
        ' Clearing the shared field makes MissingACsOpen return False and stops
        ' RemoveFromMissingACsList touching this form.
        SelectFromList.CloseDialog()
        frmMissingACs = Nothing
    End Sub

    Friend Shared Function InstallSingleRepaint() As ACFileItem
        Return Nothing
    End Function

    Private Sub EnableControls()
        'The radioButtons for selection of target FS version
        'are dealt with by events attached to each of them
        Dim bSelectedMissingAC_ZipNotError As Boolean
        Dim bSelectedMissingAC_FileNotoned As Boolean
        Dim bRepaint_Available As Boolean
        Dim bSelectedACs As Boolean
        Dim iIndex As Integer

        If lbMissing IsNot Nothing Then
            iIndex = lbMissing.SelectedIndex
        Else
            iIndex = Main_Panel.lbAC.SelectedIndex
        End If

        bSelectedACs = False
        If (iIndex >= 0) And (iIndex < listMissingACs.Count) Then
            Dim sFolder As String
            sFolder = sFolder_Repaints & "\" & listMissingACs(iIndex).Title
            If FolderExists(sFolder, False) Then
                ' See if the folder contains more than one texture folder
                bSelectedACs = My.Computer.FileSystem.GetDirectories(sFolder, FileIO.SearchOption.SearchTopLevelOnly, "texture*").Count > 1
            End If
        End If

        bSelectedMissingAC_ZipNotError = False
        bSelectedMissingAC_FileNotoned = False
        bRepaint_Available = False
        Dim item As MissingAC
        Dim ListboxSic As ListBox.SelectedIndexCollection
        If lbMissing IsNot Nothing Then
            ListboxSic = lbMissing.SelectedIndices
        Else
            ListboxSic = Main_Panel.lbAC.SelectedIndices
        End If
        ' Selected indices are taken as listMissingACs indices, which relies on rows matching the
        ' list.
        For iIndex = 0 To listMissingACs.Count - 1
            item = listMissingACs(iIndex)
            bRepaint_Available = bRepaint_Available Or item.RepaintAvailable
            With (ListboxSic)
                If .Contains(iIndex) Then
                    bSelectedMissingAC_ZipNotError = bSelectedMissingAC_ZipNotError Or (item.URL <> "")
                    bSelectedMissingAC_FileNotoned = bSelectedMissingAC_FileNotoned Or item.RepaintAvailable
                End If
            End With
        Next

        'Download is enabled if any selected item has URL data
        btnDownload.Enabled = bSelectedMissingAC_ZipNotError

        'Install is enabled if any selected item has a repaint available
        btnInstall.Enabled = bSelectedMissingAC_FileNotoned
        ' Install All depends on any row, selected or not.
        btnInstallAll.Enabled = bRepaint_Available

        'Substitute
        bSelectedACs = ListboxSic.Count > 0
        btnSubstitute.Enabled = bSelectedACs
        btnAssign.Enabled = bSelectedACs
        'Refresh the listboxMissingACs so all items are properly color-coded
        If lbMissing IsNot Nothing Then lbMissing.Refresh()
    End Sub

    Private Sub rbFSVer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFS9.CheckedChanged, rbFSX.CheckedChanged
        ' CheckedChanged also fires for the button losing its check. Only the newly checked one is
        ' mirrored, so Reconfigure runs once per change.
        Dim bChanged As Boolean = False

        'Ensure what both the radioButtons on Main_Panel corresponding to target FS Version
        'have the same status (checked or unchecked) as those on this panel
        If sender Is rbFS9 And rbFS9.Checked Then
            Main_Panel.rbFS9.Checked = True
            bChanged = True
        ElseIf sender Is rbFSX And rbFSX.Checked Then
            Main_Panel.rbFSX.Checked = True
            bChanged = True
        End If
        If bChanged Then
            If lbMissing IsNot Nothing Then lbMissing.Items.Clear()
            Reconfigure()
        End If
    End Sub

    Private Sub rbRefNo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbRefNo.CheckedChanged, rbTitle.CheckedChanged
        'The radiobuttons are under the control of the Main_Panel radiobuttons.
        'This triggers the Click event which sets the "Sequence By" radiobuttons
        'correctly. Therefore no "bChanging" flag is required

        If lbMissing IsNot Nothing Then
            'Reconfiguring for the sequence change and the color-coding must be done here because the event is
            'triggered in Main_Panel - the redraw event of the listboxMissingACs is not called and no SelectedValueChanged
            'event is triggered in either of the listboxes in this routine, so there is no other event for intercept and handle this
            Me.Reconfigure()
            lbMissing.Refresh()
        End If
    End Sub

    Private Sub chkShowReg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowRegNos.CheckedChanged
        'Resize the listboxMissingACs so it falls
        'just short of the latest registration data or display the horizontal scrollbar
        Me.Reconfigure()
        'Redraw
        lbMissing.Refresh()
    End Sub

    Private Sub lbMissing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbMissing.SelectedIndexChanged
        Dim iIndex As Integer

        iIndex = lbMissing.SelectedIndex
        If (iIndex >= 0) And (iIndex < listMissingACs.Count) Then
            nRefNo_Selected = listMissingACs(iIndex).RefNo
        End If

        'Update control visibility
        EnableControls()
    End Sub

    Private Sub lbMissing_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbMissing.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim iIndex As Integer = lbMissing.IndexFromPoint(e.X, e.Y)
            If iIndex <> ListBox.NoMatches Then
                lbMissing.SelectedIndex = iIndex
            End If

            'Pop up a message displaying the object's data
            If (iIndex >= 0) And (iIndex < listMissingACs.Count) Then
                With listMissingACs(iIndex)
                    MsgBox("Aircraft Title: " & .Title & vbCrLf & _
                                 "Archive File Name: " & GetLastPathElement(.ArchiveName) & vbCrLf & _
                                 "Available From: " & .GetFrom & vbCrLf & _
                                 "AI Title in Archive: " & .TitleInArchive & vbCrLf & _
                                 "FltSim File Name: " & .FltSimFile & vbCrLf & _
                                 "URL: " & .URL)
                End With
            End If
        End If
    End Sub

    Private Sub lbMissing_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbMissing.DoubleClick
        'Installs directly if RepaintAvailable: otherwise downloads
        Dim iIndex As Integer = lbMissing.SelectedIndex

        If (iIndex >= 0) And (iIndex < listMissingACs.Count) Then
            With listMissingACs(iIndex)
                'If there's a repaint ready to be installed do that
                If .RepaintAvailable Then
                    ' btnInstall is passed as the sender so btnInstall_Click installs only the
                    ' selected rows, not every entry with RepaintAvailable.
                    btnInstall_Click(btnInstall, Nothing)
                ElseIf SelectFromList.IsDialogOpen Then
                    btnSubstitute_Click(Nothing, Nothing)
                ElseIf (.URL <> "") Then
                    btnDownload_Click(Nothing, Nothing)
                Else
                    btnSubstitute_Click(Nothing, Nothing)
                End If
            End With
        End If
    End Sub

    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        'Invokes the browser window with the URL for the highighted item in the listboxMissingACs.
        'If the file to be downloaded already exists in the folder Repaints,
        'asks the user if they wish to download a new copy of the file
        Dim listDownloads As List(Of Integer) = New List(Of Integer)
        Dim iIndex As Integer

        For Each iIndex In lbMissing.SelectedIndices
            listDownloads.Add(iIndex)
        Next
        Download(listDownloads)
        EnableControls()
    End Sub

    Private Sub btnAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssign.Click
        Dim iIndex As Integer = lbMissing.SelectedIndex
        If iIndex >= 0 Then
            AssignRepaint(lbMissing.SelectedIndex)
            EnableControls()
        End If
    End Sub

    Friend Sub AssignRepaint(ByVal iIndex As Integer)
        Dim sFile As String
        If (iIndex >= 0) And (iIndex < listMissingACs.Count) Then
            Dim item As MissingAC = listMissingACs(iIndex)
            sFile = GetFileToOpen(sFolder_Repaints, False, "", "zip", "Select archive file")
            If sFile <> "" Then
                'If the file is in some different folder, ask if the user wishes to
                'make the folder they have selected the new default folder
                Dim sFolderSelected As String = GetFileFolder(sFile)
                ' The prompt appears only when the folder differs ignoring case.
                If Not sFolderSelected.Equals(sFolder_Repaints, StringComparison.OrdinalIgnoreCase) Then
                    If MsgBox("Do you want this to be your default repaints folder?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        sFolder_Repaints = sFolderSelected
                    End If
                End If
                ' The full path is stored. UnpackArchive uses paths containing a drive or
                ' backslash as they are.
                item.ArchiveName = sFile
                Me.UpdateMissingACs(item, iIndex)
                'Attempt an unzip
                UnpackArchive(iIndex, True)
            End If
            EnableControls()
        End If
    End Sub

    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click, btnInstallAll.Click
        Dim iIndex As Integer
        Dim listInstalls As List(Of Integer) = New List(Of Integer)
        Dim item As MissingAC
        Dim sFile As String

        If sender Is btnInstall Then
            For iIndex = 0 To lbMissing.SelectedIndices.Count - 1
                listInstalls.Add(lbMissing.SelectedIndices(iIndex))
            Next
        Else
            For iIndex = 0 To listMissingACs.Count - 1
                If listMissingACs(iIndex).RepaintAvailable Then listInstalls.Add(iIndex)
            Next
        End If
        'Go backwards so we're not screwing with the indices
        For iIndex = listInstalls.Count - 1 To 0 Step -1
            item = listMissingACs(listInstalls(iIndex))
            If Not item.RepaintAvailable Then
                sFile = sFolder_Repaints & "\" & item.ArchiveName
                If Not FileExists(sFile, False) Then
                    MsgBox("The archive file for """ & item.Title & """ is not in the ""Repaints"" folder.  Please locate it")
                    sFile = GetFileToOpen("", False, "", "zip", "Select archive file")
                    If sFile <> "" Then
                        item.ArchiveName = sFile
                        UpdateMissingACs(item, listInstalls(iIndex))
                    End If
                End If
                'Attempt an unzip
                If sFile <> "" Then
                    UnpackArchive(listInstalls(iIndex), True)
                    ' UnpackArchive stores its results in listMissingACs, so the entry is read
                    ' again to see the RepaintAvailable flag it set.
                    item = listMissingACs(listInstalls(iIndex))
                End If
            End If
            'Attempt the install
            If item.RepaintAvailable AndAlso InstallRepaint(item, chkSaveAllTextures.Enabled And chkSaveAllTextures.Checked) Then
                lbMissing.SelectedIndex = -1
            End If
            EnableControls()
        Next
    End Sub

    Private Sub btnSubstitute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubstitute.Click
        Dim iIndex As Integer = lbMissing.SelectedIndex
        If iIndex >= 0 And iIndex < listMissingACs.Count Then
            Dim p As Point = Me.Location
            ' The substitute dialog opens near the form's right edge, 50 pixels below its top.
            p.X = p.X + (Me.Width - 30)
            p.Y = p.Y + 50
            SubstituteAC(listMissingACs(iIndex).Index, p, True)
            EnableControls()
        End If
    End Sub

    Private Sub chkCopyTextures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSaveAllTextures.Click
        bSaveAllTextures = chkSaveAllTextures.Checked
    End Sub

    Private Sub chkUse32bittextures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUse32bitTextures.Click
        bUse32bitTextures = chkUse32bitTextures.Checked
    End Sub

    Private Sub lbMissing_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbMissing.DrawItem
        'Redraws each item in the listboxMissingACs. By reference to the Common.structs sTitle,
        'sURL and ArchiveAvailable, the item may be highlighted with color: the font
        'also may be colored
        Dim B As Brush = Brushes.Black
        Dim acitem As New listAC.ACListItem
        If (e.Index >= 0) And (e.Index < listMissingACs.Count) Then
            With listMissingACs(e.Index)
                ' The background and text colour chains use the same priority: installable, then
                ' archive present, then URL, then non-zip archive, then nothing. Keep both in the
                ' same order.
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    If .RepaintAvailable Then
                        'There is a fully-defined repaint, install is available
                        e.Graphics.FillRectangle(Brushes.DarkGreen, e.Bounds)
                    ElseIf .ArchiveAvailable Then
                        'There is a matching archive file in the Repaints folder
                        e.Graphics.FillRectangle(Brushes.CornflowerBlue, e.Bounds)
                    ElseIf (.URL <> "") Then
                        'The AC is not present, download is available
                        e.Graphics.FillRectangle(Brushes.DarkBlue, e.Bounds)
                    ElseIf .ArchiveName <> "" Then
                        'Not an error in this instance, just that a zip file was
                        'expected but it seems, rather, that it isn't a zip file
                        e.Graphics.FillRectangle(Brushes.DarkOrange, e.Bounds)
                    Else
                        e.Graphics.FillRectangle(Brushes.Red, e.Bounds)
                    End If
                Else
                    e.DrawBackground()
                End If
                'Font color
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    B = Brushes.White
                ElseIf .RepaintAvailable Then
                    B = Brushes.ForestGreen
                ElseIf .ArchiveAvailable Then
                    B = Brushes.CornflowerBlue
                ElseIf (.URL <> "") Then
                    B = Brushes.Blue
                ElseIf .ArchiveName <> "" Then
                    B = Brushes.DarkOrange
                Else
                    B = Brushes.Red
                End If
                acitem.RefNo = .RefNo
                acitem.Title = .Title
                acitem.Cruise = .Cruise
                Dim sAC As String = listAC.ACListItem_ToString(acitem, rbRefNo.Checked)
                If chkShowRegNos.Checked Then sAC = sAC & .RegNos
                e.Graphics.DrawString(sAC, e.Font, B, e.Bounds, StringFormat.GenericDefault)
            End With
            e.DrawFocusRectangle()
        End If
    End Sub

    Friend Sub RemoveFromMissingACsList(ByVal iIndex As Integer)
        'Removes the installed AC from listMissingACs
        Dim iNext As Integer

        ' iIndex is an index into listAC_Main, matched against MissingAC.Index, not a listbox row.
        ' Only the first match found from the end is removed.
        For iNext = listMissingACs.Count - 1 To 0 Step -1
            If listMissingACs(iNext).Index = iIndex Then
                listMissingACs.RemoveAt(iNext)
                Exit For
            End If
        Next
        If frmMissingACs IsNot Nothing Then
            ' The row removed from lbMissing is the entry matched above, so rows stay aligned
            ' with listMissingACs whichever row is selected.
            If (iNext >= 0) And (iNext < lbMissing.Items.Count) Then
                lbMissing.Items.RemoveAt(iNext)
                If lbMissing.Items.Count > 0 Then
                    lbMissing.Refresh()
                    ' If the last row was removed, selection moves to the new last row. Otherwise
                    ' the row that slid into the removed position is selected.
                    If iNext >= lbMissing.Items.Count Then
                        iNext = iNext - 1
                    End If
                    lbMissing.SelectedIndex = iNext
                    Application.DoEvents()
                    EnableControls()
                Else
                    ' An empty list closes the form, and Form_Closing then clears frmMissingACs.
                    frmMissingACs.Close()
                End If
            End If
        End If
    End Sub

    Friend Function SubstituteAC(ByVal iIndex As Integer, ByVal pLocation As Point, ByVal bSubstituteStayOpen_ As Boolean) As Boolean
        Dim listCandidates As New List(Of Object)
        Dim iIndex_Array As Integer
        Dim sSubstitute As String

        SubstituteAC = False

        'Get the new item we will substitute from the Aircraft.cfg
        'first check if there's a designated substitute title in the Aircraft.cfg [seek]
        'section
        iIndex_Substitute = iIndex
        bSubstituteStayOpen = bSubstituteStayOpen_
        sSubstitute = ""
        If (iIndex >= 0 And iIndex < listAC_Main.Count) Then
            If listCfg.Count > 0 Then
                ' The [seek] entry keyed by the aircraft title is tried first, then the seek item
                ' in [main].
                iIndex_Array = FindCfgSection(listCfg, 0, "[seek]")
                If iIndex_Array >= 0 Then
                    iIndex_Array = FindCfgItem(listCfg, iIndex_Array, listAC_Main(iIndex).Title)
                End If
                If iIndex_Array < 0 Then
                    iIndex_Array = FindCfgSection(listCfg, 0, "[main]")
                    If iIndex_Array >= 0 Then
                        iIndex_Array = FindCfgItem(listCfg, iIndex_Array, "seek")
                    End If
                End If
                If iIndex_Array >= 0 Then
                    sSubstitute = GetStringValue(listCfg(iIndex_Array), True)
                End If
            End If
        End If
        ' A designated substitute closes an open dialog so it reopens with that title preselected.
        If sSubstitute <> "" Then
            If SelectFromList.IsDialogOpen Then
                'Close the "Substitute" dialog
                SelectFromList.Close()
            End If
        End If
        ' If the dialog is still open, this returns False and the existing dialog keeps handling
        ' selections.
        If Not SelectFromList.IsDialogOpen Then
            SubstituteAC = ListOfSelectedACs("Select Substitute AI Title", "Substitute", pLocation, bSubstituteStayOpen, listCandidates, sSubstitute, AddressOf DoSubstitution)
        End If
    End Function

    Private Function DoSubstitution(ByRef listAC_Candidates As List(Of Object), ByRef indices As List(Of Integer)) As Boolean
        Dim iCruise As Integer
        Dim sError As String = ""
        Dim miItem_Selected As Integer
        Dim item_Selected As ACFileItem
        Dim bSubstituteDone As Boolean

        If frmMissingACs IsNot Nothing AndAlso listMissingACs IsNot Nothing Then
            ' The current row wins over the stored index, so a dialog left open applies to
            ' whichever row is selected now.
            miItem_Selected = lbMissing.SelectedIndex
            If miItem_Selected >= 0 AndAlso miItem_Selected < listMissingACs.Count Then
                iIndex_Substitute = listMissingACs(miItem_Selected).Index
            End If
        End If
        ' Exactly one candidate must be chosen.
        If indices IsNot Nothing AndAlso (indices.Count = 1) And iIndex_Substitute >= 0 Then
            item_Selected = listAC_Candidates(indices(0))
            ' Cruise comes from the candidate's cfg only when bUseACCfgCruiseSpeed is set.
            ' Otherwise the aircraft keeps its own.
            If bUseACCfgCruiseSpeed Then
                iCruise = item_Selected.Cruise
            Else
                iCruise = listAC_Main(iIndex_Substitute).Cruise
            End If
            bSubstituteDone = listAC.MakeACListItem(listAC_Main, _
                                                    listAC_Main(iIndex_Substitute).RefNo, _
                                                    iCruise, _
                                                    item_Selected.Title, _
                                                    item_Selected.Folder, _
                                                    iIndex_Substitute, _
                                                    sError, _
                                                    False, True) >= 0
            If bSubstituteDone Then
                RemoveFromMissingACsList(iIndex_Substitute)
            End If
        Else
            bSubstituteDone = False
        End If
        Return bSubstituteDone
    End Function

    Friend Sub UnpackArchive(ByVal iIndex As Integer, ByVal bMsg As Boolean)
        Dim sFolderUnzip As String
        Dim sPath As String
        Dim sTemp As String
        Dim i As Integer
        Dim iFltSim As Integer
        Dim iFltSimItem As Integer
        Dim sTitle_FromFltSim As String
        Dim sModel As String
        Dim sTexture As String
        Dim listAC_Candidates As New List(Of ACFileItem)
        Dim Item As MissingAC = New MissingAC
        Dim listFltSim As New List(Of String)

        If (iIndex >= 0 And iIndex < listMissingACs.Count) Then
            Item = listMissingACs(iIndex)
            Item.ArchiveAvailable = False
            'Unpack the archive to the Repaints folder: as a sub-folder
            'named for the archive less the ".zip"
            sPath = Item.ArchiveName
            ' A bare file name is taken as relative to the Repaints folder. Paths stored by
            ' AssignRepaint contain a drive or backslash, or are rooted, and are used as they are.
            If sPath.IndexOf(":") < 0 And sPath.IndexOf("\") < 0 And Not IO.Path.IsPathRooted(sPath) Then
                sPath = sFolder_Repaints & "\" & sPath
            End If
            If FileExists(sPath, bMsg) Then
                ' The last four characters, the ".zip" extension, are dropped.
                ' "C:\Repaints\abc.zip" becomes "C:\Repaints\abc_Unzip".
                sFolderUnzip = sPath.Substring(0, sPath.Length - 4) & "_Unzip"
                If FolderExists(sFolderUnzip, False) Then
                    ' A folder left from an earlier attempt is removed so files from two
                    ' extractions never mix.
                    DeleteFolder(sFolderUnzip, False)
                End If
                ' While this is True, Form_Activated skips its rescan. Activated fires again each
                ' time a message box or input box shown here closes.
                bUnpackMsgBox = True
                If IsZip(sPath, True, False) AndAlso UnzipFile(sPath, sFolderUnzip, True) > 0 AndAlso FolderExists(sFolderUnzip, False) Then
                    Application.DoEvents()
                    'Copy any text-format files in the unzipped archive to the root of the Unzip folder
                    Dim sFileSource, sFile As String
                    ' Text files from any depth are copied to the root so the fltsim file can be
                    ' found by name there. When names collide, the first file copied wins.
                    For Each sFileSource In My.Computer.FileSystem.GetFiles(sFolderUnzip, FileIO.SearchOption.SearchAllSubDirectories, "*.txt")
                        sTemp = sFolderUnzip & "\" & GetLastPathElement(sFileSource)
                        If Not FileExists(sTemp, False) Then
                            CopyFile(sFileSource, sTemp, False)
                        End If
                    Next
                    'Copy all texture folders to the root of the Unzip folder
                    Dim sFolderSource As String
                    ' Texture folders found at any depth, whatever the case of their names, are
                    ' copied to the root, where SaveRepaintData copies them from. Folders already at
                    ' the root are skipped.
                    For Each sFolderSource In My.Computer.FileSystem.GetDirectories(sFolderUnzip, FileIO.SearchOption.SearchAllSubDirectories)
                        sTemp = sFolderUnzip & "\" & GetLastPathElement(sFolderSource)
                        If GetLastPathElement(sFolderSource).StartsWith("texture", StringComparison.OrdinalIgnoreCase) AndAlso
                            Not sFolderSource.Equals(sTemp, StringComparison.OrdinalIgnoreCase) Then CopyFolder(sFolderSource, sTemp, False)
                    Next
                    'Now locate [fltsim.x] data
                    sFile = ""
                    ' The fltsim file is looked up in this order: the name stored for the entry,
                    ' then fltsimx.cfg when no name is stored, then the user's choice.
                    sTemp = sFolderUnzip & "\" & Item.FltSimFile
                    If FileExists(sTemp, False) Then
                        sFile = sTemp
                    ElseIf Item.FltSimFile = "" Then
                        sTemp = sFolderUnzip & "\fltsimx.cfg"
                        If FileExists(sTemp, False) Then
                            sFile = sFolderUnzip & "\fltsimx.cfg"
                            Item.FltSimFile = "fltsimx.cfg"
                            UpdateMissingACs(Item, iIndex)
                        End If
                    End If
                    ' Only an interactive call (bMsg) asks. Cancelling leaves sFile empty, and the
                    ' no-data branch below runs.
                    If sFile = "" And bMsg Then
                        MsgBox("If a text-format file containing the [fltsim] information exists in the archive file for this repaint, please select it when the next screen appears.")
                        sFile = GetFileToOpen(sFolderUnzip, False, "", "txt", "Select file with the [fltsim] information if one exists")
                        Item.FltSimFile = GetLastPathElement(sFile)
                        UpdateMissingACs(Item, iIndex)
                    End If
                    If sFile <> "" Then
                        If ReadTextFile_List(sFile, listFltSim) <= 0 Then
                            bUnpackMsgBox = False
                            DeleteFolder(sFolderUnzip, False)
                            Exit Sub
                        End If
                        For iFltSim = listFltSim.Count - 1 To 0 Step -1
                            ' Only [fltsim.*] headers and lines with an "=" after the first
                            ' character are kept, so comments and prose in the text file are
                            ' discarded.
                            If Not (listFltSim(iFltSim).Trim.StartsWith("[fltsim.", StringComparison.OrdinalIgnoreCase) Or listFltSim(iFltSim).IndexOf("=") > 0) Then
                                listFltSim.RemoveAt(iFltSim)
                            End If
                        Next
                        'Extract the title, texture and sim data
                        If Item.TitleInArchive = "" Then
                            Dim iNextTitleItem As Integer = -1
                            Dim iSection As Integer = 0
                            Dim sTitles As String = vbCrLf
                            Do
                                iNextTitleItem = FindCfgSection(listFltSim, iNextTitleItem + 1, "[fltsim.")
                                If iNextTitleItem >= 0 Then
                                    iSection = iSection + 1
                                    sTitles = sTitles & (iSection).ToString & ". " & GetCfgItem(listFltSim, iNextTitleItem, "title") & vbCrLf
                                End If
                            Loop While iNextTitleItem >= 0
                            bUnpackMsgBox = True
                            ' A single section is accepted silently if its title matches the
                            ' aircraft title ignoring case. If not, it is used only when the user
                            ' agrees.
                            If iSection = 1 Then
                                ' With exactly one section, sTitles is CRLF, "1. ", the title,
                                ' CRLF. Substring(4, Length - 5) drops the leading CRLF, the "1."
                                ' and the final LF, and Trim removes the space and CR. For "B737"
                                ' the string is 11 characters, so Substring(4, 6) gives " B737"
                                ' plus CR, which trims to "B737".
                                sTemp = sTitles.Substring(4, sTitles.Length - 5).Trim
                                If Not sTemp.Equals(Item.Title, StringComparison.OrdinalIgnoreCase) Then
                                    If bMsg Then
                                        If MsgBox("Repaint title (""" & sTemp & """) does not match Aircraft title (""" & Item.Title & """). Use repaint anyway?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                            Item.TitleInArchive = sTemp
                                            UpdateMissingACs(Item, iIndex)
                                        End If
                                    End If
                                Else
                                    Item.TitleInArchive = sTemp
                                    UpdateMissingACs(Item, iIndex)
                                End If
                            ElseIf bMsg Then
                                ' Several sections need the user to pick one by number. Cancelling
                                ' leaves TitleInArchive empty, so nothing is saved.
                                If iSection > 1 Then
                                    Do
                                        sTemp = InputBox("The repaint archive """ & GetLastPathElement(Item.ArchiveName) & """ contains more than one repaint. Please enter the number of the one you wish to use." & vbCrLf & sTitles & vbCrLf)
                                        If sTemp = "" Then
                                            Exit Do
                                        End If
                                        ' Searching for CRLF, the number and ". " ties the match
                                        ' to the start of a numbered line, so entering "1" cannot
                                        ' hit "11. " or "21. ". That only holds because sTitles
                                        ' starts with CRLF.
                                        iFltSim = sTitles.IndexOf(vbCrLf & sTemp & ". ")
                                        If iFltSim >= 0 Then
                                            ' The match is CRLF, the number and ". ", so adding
                                            ' the number's length plus 3 lands on the space before
                                            ' the title. For CRLF "1. A" CRLF "2. B" CRLF,
                                            ' entering "2" matches at 6, and Substring(10) gives "
                                            ' B" CRLF, which the next lines cut and trim to "B".
                                            sTitles = sTitles.Substring(iFltSim + sTemp.Length + 3)
                                            iFltSim = sTitles.IndexOf(vbCrLf)
                                            Item.TitleInArchive = sTitles.Substring(0, iFltSim).Trim
                                            UpdateMissingACs(Item, iIndex)
                                            Exit Do
                                        End If
                                        MsgBox("That number is not in the list.  Please re-enter")
                                    Loop
                                Else
                                    MsgBox("The file """ & Item.FltSimFile & """ in the repaint archive """ & Item.ArchiveName & """ appears to be in a non-standard format.")
                                    bUnpackMsgBox = False
                                    DeleteFolder(sFolderUnzip, False)
                                    Exit Sub
                                End If
                            End If
                            bUnpackMsgBox = False
                        End If
                        'Save the unzipped file and [fltsim.x] data for each missing aircraft
                        'whose title in the archive matches a [fltsim.x] section
                        If Item.TitleInArchive <> "" AndAlso (FolderExists(sFolderUnzip, False) OrElse (CreateFolder(sFolderUnzip) AndAlso (UnzipFile(sPath, sFolderUnzip, True) > 0))) Then
                            ' Each [fltsim.*] section is matched against every missing entry, so
                            ' one archive can supply repaints for several missing aircraft at
                            ' once.
                            iFltSim = -1
                            Do
                                iFltSim = FindCfgSection(listFltSim, iFltSim + 1, "[fltsim.")
                                If iFltSim >= 0 Then
                                    iFltSimItem = FindCfgItem(listFltSim, iFltSim, "title")
                                    sTitle_FromFltSim = GetCfgItem(listFltSim, iFltSim, "title")
                                    For i = 0 To listMissingACs.Count - 1
                                        Item = listMissingACs(i)
                                        ' The match is on the title chosen from the archive, not
                                        ' the aircraft title.
                                        If Item.TitleInArchive = sTitle_FromFltSim Then
                                            sModel = GetCfgItem(listFltSim, iFltSim, "sim")
                                            sTexture = ""
                                            If sTitle_FromFltSim <> "" Then
                                                sTexture = GetCfgItem(listFltSim, iFltSim, "texture")
                                                If sTexture <> "" Then
                                                    If sTexture.StartsWith("texture.", StringComparison.OrdinalIgnoreCase) Then
                                                        ' "texture.Red" becomes "Red", the name that
                                                        ' texture= expects.
                                                        sTexture = sTexture.Substring(8)
                                                        SaveCfgItem(listFltSim, 0, "texture", sTexture)
                                                    End If
                                                    sTemp = sFolderUnzip & "\texture." & sTexture
                                                    ' A texture folder missing from the extraction
                                                    ' clears the name only in interactive calls. That
                                                    ' clearing triggers the incomplete-data message
                                                    ' below.
                                                    If Not FolderExists(sTemp, False) And bMsg Then
                                                        sTexture = ""
                                                    End If
                                                End If
                                            End If
                                            ' Each matching entry gets its own Repaints\title
                                            ' folder. A failed save leaves RepaintAvailable False.
                                            Item.RepaintAvailable = SaveRepaintData(Item.Title, listFltSim, iFltSim, sFolderUnzip, sTexture)
                                            UpdateMissingACs(Item, i)
                                            If sTitle_FromFltSim = "" Or sTexture = "" Or sModel = "" Then
                                                If bMsg Then MsgBox("The [FltSim.x].txt data for """ & Item.TitleInArchive & """ is invalid/incomplete or the designated texture file is missing from the repaint archive.  This repaint may require some ""touch-up"" during or after installation.")
                                            End If
                                        End If
                                    Next i
                                End If
                            Loop While iFltSim >= 0
                        End If
                    Else
                        ' With no fltsim file, only interactive calls stage the repaint, with
                        ' textures but no [fltsim.x].txt. InstallRepaint then starts from
                        ' placeholder lines.
                        If bMsg Then
                            Item.RepaintAvailable = SaveRepaintData(Item.Title, Nothing, 0, sFolderUnzip, "")
                            UpdateMissingACs(Item, iIndex)
                            MsgBox("The [FltSim.x].txt data for this repaint is is missing from the repaint archive. Default parameters will be used. The target aircraft.cfg file for this repaint likely will require some ""touch-up"" after installation.")
                        End If
                    End If
                ElseIf Not Item.NotValidZip Then
                    'Mark the archive as not a valid zip file in listMissingACs
                    Item.NotValidZip = True
                    ' NotValidZip is recorded first, so this question is asked once per entry.
                    UpdateMissingACs(Item, iIndex)
                    If MsgBox("The file """ & sPath & """ is not a valid .zip file or did not unzip properly. Do you want to delete it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        DeleteFile(sPath)
                    End If
                End If
                ' The extraction folder is removed in every completed path. Staged data already
                ' lives in Repaints\title.
                bUnpackMsgBox = False
                'Delete the unzip folder
                DeleteFolder(sFolderUnzip, False)
            End If
        End If
    End Sub

    Private Sub UpdateMissingACs(ByRef item As MissingAC, ByVal iIndex As Integer)
        If (iIndex >= 0 And iIndex < listMissingACs.Count) Then listMissingACs(iIndex) = item
    End Sub

    Private Function SaveRepaintData(ByVal sTitle As String, _
                                     ByVal listFltSim As List(Of String), _
                                     ByVal iFltsim As Integer, _
                                     ByVal sFolder_Texture As String, _
                                     ByVal sTexture As String) As Boolean
        'Creates the Repaints folder for the repaint: copies the files
        'designated in the [fltsim] data for the repaint
        'If either is not possible, returns False ans signals failure to save
        Dim sFolder_Repaint As String
        Dim i As Integer
        Dim iEnd As Integer

        'Create the repaint folder
        sFolder_Repaint = sFolder_Repaints & "\" & sTitle
        ' An existing folder for this title is emptied so a previous repaint's files are not mixed
        ' with the new one.
        If Not FolderExists(sFolder_Repaint, False) Then
            CreateFolder(sFolder_Repaint)
        Else
            'Delete all the files and folders in the repaint folder
            DeleteFilesInFolder(sFolder_Repaint, FileIO.SearchOption.SearchAllSubDirectories)
        End If
        'Create the [fltsim.x].txt file
        If listFltSim IsNot Nothing Then
            'Add the fltsim.x data to the [fltsim.x].txt file
            'make sure the section title is "[fltsim.x]": this is important when re-installing
            Dim sText As String = "[fltsim.x]" & vbCrLf
            ' The header is normalised to "[fltsim.x]", and the lines after the source header up
            ' to the section end are copied. InstallRepaint replaces the header with the next free
            ' number.
            iEnd = FindCfgSectionEnd(listFltSim, iFltsim)
            For i = iFltsim + 1 To iEnd
                sText = sText & listFltSim(i) & vbCrLf
            Next i
            SaveRepaintData = WriteTextFile(sFolder_Repaint & "\[fltsim.x].txt", sText, True)
        Else
            SaveRepaintData = True
        End If
        ' Textures are copied only after the fltsim file is written. On failure the whole folder
        ' is removed, so no half-saved repaint is left.
        If SaveRepaintData Then
            'Copy the texture folders to the repaint folder
            CopyFolders(sFolder_Texture, sFolder_Repaint, "texture*", False, True)
        Else
            'Delete the repaint folder created above
            DeleteFolder(sFolder_Repaint, False)
        End If
    End Function

    Friend Function InstallRepaint(ByVal item As MissingAC, ByVal bCopyAllTextures As Boolean) As Boolean
        Dim iFltsim As Integer
        Dim listAC_Folders As New List(Of String)
        Dim listFltsim As New List(Of String)
        Dim listAC_Selection As New List(Of String)
        Dim listAC_Candidates As New List(Of ACFileItem)
        Dim listAC_CfgFile As New List(Of String)
        Dim item_Selected As New ACFileItem
        Dim listParams As param() = Nothing
        Dim iParam As Integer
        Dim iItem As Integer
        Dim bHasAttachment_ACCommand As Boolean
        Dim sTemp As String
        Dim iReading As Integer
        Dim lines() As String
        Dim bAttachment_ATC_Parking_Codes, bAttachment_Ui_Variation As Boolean
        Dim sFolder As String
        Dim sTexture_Attachment As String
        Dim iTexture As Integer
        Dim iEnd As Integer
        Dim i As Integer
        Dim sSimName As String
        Dim sModel_Attachment As String
        Dim sModel_Cfg As String
        Dim sVar As String
        Dim sName_32bit As String
        Dim sFolder_Texture32 As String
        Dim sFolder_Repaint As String
        Dim sFolder_Texture As String
        Dim bInstalled As Boolean = False
        Dim bContinue As Boolean = True

        'Make the entries in the aircraft folder Aircraft.cfg from the saved
        '[fltsim.x] data of the repaint and copy the textures to the aircraft folder
        If item.RepaintAvailable Then
            sFolder_Repaint = sFolder_Repaints & "\" & item.Title
            'Read the saved [fltsim.x] data; if there is none, start with empty entries
            If ReadTextFile_List(sFolder_Repaint & "\[fltsim.x].txt", listFltsim) <= 0 Then
                listFltsim.Add("fltsim.")
                listFltsim.Add("title=")
                listFltsim.Add("sim=")
                listFltsim.Add("model=")
                listFltsim.Add("texture=")
            End If
            If listCfg.Count > 0 Then
                'Get the default parameters for all conversions in general
                iReading = FindCfgSection(listCfg, 0, "[all]")
                ' Every non-blank line of the [all] section that does not start with "//" becomes
                ' a default parameter for every install.
                If iReading >= 0 Then
                    For i = iReading + 1 To FindCfgSectionEnd(listCfg, iReading)
                        sTemp = listCfg(i).Trim
                        If sTemp <> "" And Not sTemp.StartsWith("//") Then
                            If listParams Is Nothing Then
                                ReDim listParams(0)
                            Else
                                ' Growing by one: the old array's Count is the new upper bound.
                                ReDim Preserve listParams(listParams.Count)
                            End If
                            iParam = listParams.GetUpperBound(0)
                            listParams(iParam).Field = GetCfgVarName(sTemp)
                            listParams(iParam).Value = GetStringValue(sTemp, True)
                        End If
                    Next
                End If
                'Get the default parameters for type-specific conversions
                iReading = FindCfgSection(listCfg, 0, "[FltSim]")
                If iReading >= 0 Then
                    ' The [FltSim] entry keyed by the aircraft title holds "|"-separated
                    ' name=value pairs. A pair with the same field name as an [all] entry (exact
                    ' case) replaces it, and the others are appended.
                    lines = Split(GetCfgItem(listCfg, iReading, item.Title), "|")
                    For iItem = 0 To lines.Count - 1
                        sTemp = GetCfgVarName(lines(iItem))
                        If sTemp <> "" And Not sTemp.StartsWith("//") Then
                            If listParams IsNot Nothing Then
                                'See if a parameter with this name exists. If so
                                'overwrite it
                                iParam = listParams.GetUpperBound(0)
                                While iParam >= 0
                                    ' This searches from the end for a parameter with the same
                                    ' field name. iParam ends at -1 when there is none.
                                    If listParams(iParam).Field = sTemp Then Exit While
                                    iParam = iParam - 1
                                End While
                                If iParam < 0 Then
                                    ReDim Preserve listParams(listParams.Count)
                                    iParam = listParams.GetUpperBound(0)
                                End If
                            Else
                                ReDim listParams(0)
                                iParam = 0
                            End If
                            listParams(iParam).Field = sTemp
                            listParams(iParam).Value = GetStringValue(lines(iItem), True)
                        End If
                    Next
                End If
            End If

            'Get the model folder, model file and .air file names from the [fltsim] data
            sModel_Cfg = GetCfgItem(listFltsim, 1, "model")
            sModel_Attachment = ""
            sSimName = GetCfgItem(listFltsim, 1, "sim")
            'Check for changes
            If listParams IsNot Nothing Then
                For iItem = 0 To listParams.Count - 1
                    If listParams(iItem).Field.Equals("model", StringComparison.OrdinalIgnoreCase) Then
                        sModel_Cfg = listParams(iItem).Value
                        i = sModel_Cfg.IndexOf("<")
                        If (i >= 0) And (sModel_Cfg.Length >= i + 3) Then
                            ' The model value may carry an attachment in angle brackets after the
                            ' folder suffix. For "Heavy<main>", i is 5, the attachment is "main",
                            ' which becomes "main.mdl", and the folder suffix is "Heavy". The
                            ' closing bracket is assumed to be the last character, and Length >= i
                            ' + 3 requires at least one character inside.
                            sModel_Attachment = sModel_Cfg.Substring(i + 1, sModel_Cfg.Length - i - 2)
                            If Not sModel_Attachment = "" And Not sModel_Attachment.EndsWith(".mdl", StringComparison.OrdinalIgnoreCase) Then
                                sModel_Attachment = sModel_Attachment & ".mdl"
                            End If
                            sModel_Cfg = sModel_Cfg.Substring(0, i).Trim
                            ' The stored parameter loses its bracketed part, so the model= line
                            ' written into the fltsim section holds only the folder suffix.
                            listParams(iItem).Value = sModel_Cfg
                        End If
                    ElseIf listParams(iItem).Field.Equals("sim", StringComparison.OrdinalIgnoreCase) Then
                        sSimName = listParams(iItem).Value
                    End If
                Next
            End If
            ' This turns the suffix into the folder name: "Heavy" becomes "Model.Heavy" and an
            ' empty value becomes "Model".
            sModel_Cfg = "Model" & IIf(sModel_Cfg <> "", ".", "").ToString & sModel_Cfg

            If (sSimName <> "") Or (sModel_Cfg <> "") Then
                If GetAllAircraftFolders(listAC_Folders, True, False, Common.fTargetFSVer) Then
                    For Each sTemp In listAC_Folders
                        If sSimName <> "" Then
                            ' A folder is kept only if it has the named .air file (when a sim is
                            ' given), the model folder, the attachment .mdl (when one was given),
                            ' and it passes IsAircraftFolder.
                            sFolder = sTemp & "\" & sSimName & ".air"
                            If Not FileExists(sFolder, False) Then
                                Continue For
                            End If
                        End If
                        sFolder = sTemp & "\" & sModel_Cfg
                        If FolderExists(sFolder, False) Then
                            'If the sim file is specified and exists and the
                            'model folder exists, see if the model file
                            'exists in the model folder. if so, add the
                            'aircraft folder to the list
                            If (sModel_Attachment <> "") Then
                                Dim sFile As String = sTemp & "\" & sModel_Cfg & "\" & sModel_Attachment
                                If Not FileExists(sFile, False) Then
                                    Continue For
                                End If
                            End If
                            If IsAircraftFolder(sTemp) > 0 Then
                                'Add to list of aicraft folders
                                listAC_Selection.Add(sTemp)
                            End If
                        End If
                    Next
                    'No aircraft folder appears to match all of the file
                    'data in FltSim.x for this repaint
                    If listAC_Selection.Count = 0 Then
                        bContinue = MsgBox("No installed aircraft appears to meet the " & _
                                    "specified match criteria for """ & item.Title & _
                                    """. Do you wish to select the aircraft folder?", _
                                    MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                    ElseIf listAC_Selection.Count > 1 Then
                        MsgBox("Several installed aircraft appear to meet the critera of the """ & item.Title & """ [Fltsim.x] file. Please select the aircraft folder?")
                    End If
                End If
            Else
                'Insufficient data in fltsim file...go through the aircraft folder
                'and select files manually
                bContinue = MsgBox("""[Fltsim.x].txt"" file missing or insufficient information in it to determine intended aircraft folder. Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
            End If

            ' With zero or several candidates the user picks. If exactly one folder is not left
            ' afterwards, nothing is written and False is returned.
            If bContinue And listAC_Selection.Count <> 1 Then
                'Bring up the next dialog and have that one handle changes
                SelectSingleAircraftFolder(listAC_Selection)
            End If

            If listAC_Selection.Count = 1 Then
                If listFltsim.Count = 0 Then listFltsim.Add("")

                'Get the Aircraft.cfg of the aircraft folder selected
                GetAircraftCfgByPath(listAC_Selection(0), listAC_CfgFile)
                'Save the repaint fltsim section heading with the next free fltsim number
                listFltsim(0) = "[fltsim." & NextFltSimItem(listAC_CfgFile, iFltsim).ToString & "]"
                SaveCfgItem(listFltsim, 0, "title", item.Title)

                'Ensure the .air file exists in the target aircraft folder
                CheckAirFile(sSimName, listAC_Selection(0), listFltsim)

                'Ensure the model folder exists in the target aircraft folder
                CheckModelFolder(sModel_Cfg, listAC_Selection(0), listFltsim, item.Title)

                'Add the default parameters to the fltsim data
                bHasAttachment_ACCommand = False
                bAttachment_ATC_Parking_Codes = False
                bAttachment_Ui_Variation = False
                If listParams IsNot Nothing Then
                    For iParam = 0 To listParams.Count - 1
                        SaveCfgItem(listFltsim, 0, listParams(iParam).Field, listParams(iParam).Value)
                        ' The flags record whether the defaults already supply atc_airline,
                        ' atc_parking_codes or ui_variation. Only the missing ones are filled from
                        ' Callsign, Airline and Airline_ICAO in [main].
                        bHasAttachment_ACCommand = bHasAttachment_ACCommand Or _
                            listParams(iParam).Field.Equals("atc_airline", StringComparison.OrdinalIgnoreCase)
                        bAttachment_ATC_Parking_Codes = bAttachment_ATC_Parking_Codes Or _
                            listParams(iParam).Field.Equals("atc_parking_codes", StringComparison.OrdinalIgnoreCase)
                        bAttachment_Ui_Variation = bAttachment_Ui_Variation Or _
                            listParams(iParam).Field.Equals("ui_variation", StringComparison.OrdinalIgnoreCase)
                    Next
                End If

                'Take missing lines from the [main] section if necessary
                If Not bHasAttachment_ACCommand Then
                    sVar = GetCfgItem(listCfg, FindCfgSection(listCfg, 0, "[main]"), "Callsign")
                    If sVar <> "" Then SaveCfgItem(listFltsim, 0, "atc_airline", sVar)
                End If
                If Not bAttachment_Ui_Variation Then
                    sVar = GetCfgItem(listCfg, FindCfgSection(listCfg, 0, "[main]"), "Airline")
                    If sVar <> "" Then SaveCfgItem(listFltsim, 0, "ui_variation", sVar)
                End If
                If Not bAttachment_ATC_Parking_Codes Then
                    sVar = GetCfgItem(listCfg, FindCfgSection(listCfg, 0, "[main]"), "Airline_ICAO")
                    If sVar <> "" Then
                        SaveCfgItem(listFltsim, 0, "atc_parking_codes", sVar)
                        SelectFromList.CloseDialog()
                    End If
                End If

                'Convert the texture name if the name item is "texture.*"
                sVar = GetCfgItem(listFltsim, 0, "texture")
                ' "texture.Red" becomes "Red". The source folder is then "\texture.Red", or
                ' "\texture" when the name is empty.
                If sVar.StartsWith("texture.", StringComparison.OrdinalIgnoreCase) Then
                    sVar = sVar.Substring(8)
                    SaveCfgItem(listFltsim, 0, "texture", sVar)
                End If
                'Get the folder name string
                sTemp = "\texture"
                If sVar <> "" Then
                    sTemp = sTemp & "." & sVar
                End If
                sFolder_Texture = sFolder_Repaint & sTemp
                'We will insist that if there is a "texture.x" name in the repaint title,
                'the texture.x folder must exist
                If Not FolderExists(sFolder_Texture, False) Then
                    ' When the folder is absent, CheckTexture lets the user choose among the
                    ' repaint's texture.* folders. It sets sFolder_Texture to "" when there are
                    ' none.
                    sFolder_Texture = sFolder_Repaint & "\" & sVar
                    CheckTexture(sFolder_Texture, listFltsim, sVar, item.Title)
                Else
                    iTexture = sVar.IndexOf("\")
                    iEnd = sVar.IndexOf("/")
                    'Fix the texture name if there's a relative path in the texture attachment name
                    If iTexture >= 0 Or iEnd >= 0 Then
                        ' A texture value holding a relative path uses the part before the
                        ' separator: "Red\hi" gives "texture.Red". When both separators are
                        ' present, the later one is used.
                        sFolder_Texture = sFolder_Repaint & "\texture." & sVar.Substring(0, Math.Max(iTexture, iEnd))
                    End If
                End If
                ' The user is asked only when no repaint texture folder was found and the aircraft
                ' has no plain "texture" folder.
                If sFolder_Texture = "" AndAlso Not FolderExists(listAC_Selection(0) & "\texture", False) Then
                    'The texture folder specified in the repaint doesn't exist
                    'and the texture folder "texture" is also absent from the aircraft folder
                    bInstalled = MsgBox("No textures available for this repaint. Save anyway?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                Else
                    sTexture_Attachment = ""
                    sFolder_Texture32 = ""
                    sTemp = ""
                    If bUse32bitTextures Then
                        sFolder_Texture32 = Check32BitTexture(sFolder_Texture, listFltsim, item.Title)
                        If sFolder_Texture32 <> "" Then
                            'Determine the name of the 32bit texture folder in the target aircraft
                            sName_32bit = GetLastPathElement(sFolder_Texture32)
                            ' A 32-bit folder whose name starts with "32" carries no texture name,
                            ' so the target takes the texture name instead: "Red" becomes
                            ' "Red-32bit".
                            If sName_32bit.StartsWith("32") Then sName_32bit = sVar & "-32bit"
                            sTemp = GetTextureSaveFolderName(listAC_Selection(0), sName_32bit, bCopyAllTextures)
                            ' A Cancel in GetTextureSaveFolderName aborts before anything is
                            ' copied or written.
                            If sTemp = "" Then Return False
                            sFolder_Texture32 = sFolder_Repaint & "\" & sFolder_Texture32
                            If sFolder_Texture32 = sFolder_Texture Or chkUse32bitTextures.Checked Then
                                SaveCfgItem(listFltsim, 0, "texture", sTemp)
                            End If
                        End If
                    End If

                    ' Standard textures are copied when no 32-bit folder is used or Save All
                    ' Textures is checked. texture= points at them only when no 32-bit folder was
                    ' chosen.
                    If sTemp = "" Or chkSaveAllTextures.Checked Then
                        sTexture_Attachment = GetTextureSaveFolderName(listAC_Selection(0), GetLastPathElement(sFolder_Texture), bCopyAllTextures)
                        If sTexture_Attachment = "" Then
                            Return False
                        ElseIf sTemp = "" Then
                            SaveCfgItem(listFltsim, 0, "texture", sTexture_Attachment)
                        End If
                    End If
                    'Copy the texture folders to the aircraft folder
                    bInstalled = (sTexture_Attachment = "" OrElse _
                                  (CreateFolder(listAC_Selection(0) & "\texture." & sTexture_Attachment) AndAlso _
                                   CopyFiles_Wildcard(sFolder_Texture, listAC_Selection(0) & "\texture." & sTexture_Attachment, "*.*"))) AndAlso _
                                 (sTemp = "" OrElse _
                                  (CreateFolder(listAC_Selection(0) & "\texture." & sTemp) AndAlso _
                                   CopyFiles_Wildcard(sFolder_Texture32, listAC_Selection(0) & "\texture." & sTemp, "*.*"))) AndAlso _
                                 (Not bCopyAllTextures OrElse CopyFolders(sFolder_Repaint, listAC_Selection(0), "texture*", False, True))
                End If

                If bInstalled Then
                    'Add the fltsim list after the current highest fltsim item of the Aircraft.cfg
                    listFltsim.Add("")
                    ' The section and a blank separator line are inserted after iFltsim, and only
                    ' when every copy succeeded.
                    listAC_CfgFile.InsertRange(iFltsim + 1, listFltsim)
                End If

                ' Aircraft.cfg is rewritten only on success, so a failed copy leaves it unchanged.
                bInstalled = bInstalled AndAlso WriteTextFile_List(listAC_Selection(0) & "\Aircraft.cfg", listAC_CfgFile)

                If bInstalled Then
                    listAC_Main(item.Index).Path = listAC_Selection(0)
                    'Update the listMissingACs and listboxMissingACs
                    RemoveFromMissingACsList(item.Index)
                    ' The staged repaint is deleted only after Aircraft.cfg has been written.
                    DeleteFolder(sFolder_Repaint, False)
                    If bUseACCfgCruiseSpeed Then listAC_Main(item.Index).Cruise = GetCruiseSpeed(listAC_CfgFile)
                    Main_Panel.lbAC.Refresh()
                End If
            End If
        End If
        Return bInstalled
    End Function

    Private Sub CheckAirFile(ByVal sAirFile As String, ByVal sFolder_Aircraft As String, ByRef listFltSim As List(Of String))
        'sAirFile is the file name less the extension as it is entered in the fltsim.x file
        'Checks whether "sAirFile.air" is entered in the .air folder; if not the user is
        'given the option of entering an alternative .air file name or of leaving the .cfg
        'untouched; user is also told what .air files exist in the folder if that is the case
        'If there is more than one .air file present the user has the choice to select which
        '.air file the repaint .fltsim.x file will be linked to: or to leave it unchanged
        Dim listAirFiles As New List(Of String)
        Dim sFile, stAir, stMsg As String
        Dim iItem As Integer

        For Each sFile In My.Computer.FileSystem.GetFiles(sFolder_Aircraft, FileIO.SearchOption.SearchTopLevelOnly, "*.air")
            stAir = GetLastPathElement(sFile)
            stAir = stAir.Substring(0, stAir.Length - 4)
            ' A case-insensitive name match leaves the sim entry unchanged.
            If stAir.Equals(sAirFile, StringComparison.OrdinalIgnoreCase) Then Exit Sub
            listAirFiles.Add(stAir)
        Next
        stMsg = " .air file specified in the [FltSim.x] data (""sim"" entry) for this repaint"
        If listAirFiles.Count > 0 Then
            If listAirFiles.Count = 1 Then
                'Select the only .air file present unless the user rejects it
                If sAirFile = "" OrElse MsgBox("The" & stMsg & " does not exist for the target aircraft. Do you wish to use """ & listAirFiles(0) & """?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' With a single .air file and no sim named, that file is used without asking.
                    sAirFile = listAirFiles(0)
                End If
            Else
                'Let the user select which of several .air files to select
                Dim sAirs As String = ""
                For iFile As Integer = 0 To listAirFiles.Count - 1
                    sAirs = sAirs & (iFile + 1).ToString & ". " & listAirFiles(iFile) & vbCrLf
                Next
                If sAirs <> "" Then
                    If sAirFile <> "" Then
                        stMsg = "The" & stMsg & " does not exist for the target aircraft."
                    Else
                        stMsg = "No" & stMsg & "."
                    End If
                    sAirs = InputBox(stMsg & " Please enter the number of the file you wish to use or Cancel to leave it unchanged." & vbCrLf & vbCrLf & sAirs & vbCrLf)
                    If sAirs <> "" Then
                        ' The number entered is 1-based. A value outside the list leaves sim
                        ' unchanged.
                        iItem = MakeInt(sAirs, "*") - 1
                        If (iItem >= 0) And (iItem < listAirFiles.Count) Then
                            sAirFile = listAirFiles(iItem)
                        End If
                    End If
                End If
            End If
            If sAirFile <> "" Then
                SaveCfgItem(listFltSim, 0, "sim", sAirFile)
            End If
        Else
            'Advise that the selected aircraft folder contains no .air files
            MsgBox("The target aircraft folder does not contain any .air files.")
        End If
    End Sub

    Private Sub CheckModelFolder(ByVal sModelFolder As String, ByVal sFolder_Aircraft As String, ByRef listFltSim As List(Of String), ByVal sTitle As String)
        'Checks whether the designated model folder exists in the target aircraft folder; if not the user is
        'given the option of entering an alternative model folder name or of leaving the .cfg
        'untouched; user is also told what model folders exist in the folder if that is the case
        'If there are more than one model folder present the user has the choice to select which
        'model folder the repaint .fltsim.x file will be linked to: or to leave it unchanged
        Dim listModelFolders As New List(Of String)
        Dim sFolder_GetModel, stMsg As String
        Dim stModels As String
        Dim sInput As String
        Dim iItem As Integer

        sFolder_GetModel = sFolder_Aircraft & "\" & sModelFolder
        If Not FolderExists(sFolder_GetModel, False) Then
            'Build a list of all models in the aircraft root
            For Each sFolder_GetModel In My.Computer.FileSystem.GetDirectories(sFolder_Aircraft, FileIO.SearchOption.SearchTopLevelOnly, "Model*")
                listModelFolders.Add(GetLastPathElement(sFolder_GetModel))
            Next
            'Construct the list for the MsgBox
            stModels = ""
            For iItem = 0 To listModelFolders.Count - 1
                stModels = stModels & (iItem + 1).ToString & ". " & listModelFolders(iItem)
                If listModelFolders(iItem).Equals("Model", StringComparison.OrdinalIgnoreCase) Then
                    stModels = stModels & "Default model"
                    listModelFolders(iItem) = ""
                Else
                    ' "Model.Heavy" becomes "Heavy". Plain "Model" is stored as "", meaning the
                    ' default model folder. The menu text already holds the full name.
                    listModelFolders(iItem) = listModelFolders(iItem).Substring(6).Trim
                End If
                stModels = stModels & vbCrLf
            Next
            If stModels <> "" Then
                stMsg = "The model folder (" & sModelFolder & ") specified for repaint """ & sTitle & """ does not appear to exist in the target aircraft folder.  "
                If listModelFolders.Count > 1 Then
                    Do
                        sInput = InputBox(stMsg & "Please enter the number of the model folder you wish to use or Cancel to leave it unchanged." & vbCrLf & vbCrLf & stModels & vbCrLf)
                        If sInput = "" Then
                            Exit Do
                        End If
                        iItem = MakeInt(sInput, "*") - 1
                        If (iItem >= 0) And (iItem < listModelFolders.Count) Then
                            'Save the model name
                            SaveCfgItem(listFltSim, 0, "model", listModelFolders(iItem))
                            Exit Do
                        Else
                            MsgBox("Please enter a valid number or Cancel")
                        End If
                    Loop
                Else
                    stMsg = stMsg & "Do you wish to use "
                    If listModelFolders(0) = "" Then
                        stMsg = stMsg & "the default model"
                    Else
                        stMsg = stMsg & "model """ & listModelFolders(0) & """"
                    End If
                    If listModelFolders.Count = 1 And MsgBox(stMsg & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        SaveCfgItem(listFltSim, 0, "model", listModelFolders(0))
                    End If
                End If
            Else
                MsgBox("The target aircraft folder does not contain any model folders.")
            End If
        End If
    End Sub

    Private Sub CheckTexture(ByRef sFolder_Texture As String, ByRef listFltSim As List(Of String), ByVal sTexture_Name As String, ByVal sTitle As String)
        'Texture name has sub-folder path and "texture." removed
        Dim listTextures As New List(Of String)
        Dim sTexture As String
        Dim sInput As String
        Dim stFNameElement As String
        Dim iItem As Integer

        If Not FolderExists(sFolder_Texture, False) Then
            For Each sFolder As String In My.Computer.FileSystem.GetDirectories(sFolder_Repaints & "\" & sTitle, FileIO.SearchOption.SearchTopLevelOnly)
                stFNameElement = GetLastPathElement(sFolder)
                If stFNameElement.StartsWith("texture.", StringComparison.OrdinalIgnoreCase) Then
                    listTextures.Add(GetLastPathElement(sFolder))
                End If
            Next
            'Construct the list for the MsgBox
            sTexture = ""
            For iTexture As Integer = 0 To listTextures.Count - 1
                sTexture = sTexture & (iTexture + 1).ToString & ". " & listTextures(iTexture) & vbCrLf
            Next
            If sTexture <> "" Then
                Do
                    sInput = InputBox("The texture folder (""" & sTexture_Name & """) specified for the repaint """ & sTitle & """ does not appear to exist in the repaint archive.  Please enter the number of the folder you wish to use or Cancel to leave it unchanged." & vbCrLf & vbCrLf & sTexture & vbCrLf)
                    If sInput = "" Then
                        Exit Do
                    End If
                    iItem = MakeInt(sInput, "*") - 1
                    If (iItem >= 0) And (iItem < listTextures.Count) Then
                        'Save the texture name item
                        sTexture = listTextures(iItem)
                        sFolder_Texture = sFolder_Repaints & "\" & sTitle & "\" & sTexture
                        If sTexture.Equals("texture", StringComparison.OrdinalIgnoreCase) Then
                            sTexture = ""
                        ElseIf sTexture.StartsWith("texture.", StringComparison.OrdinalIgnoreCase) Then
                            sTexture = (sTexture & " ").Substring(8).Trim
                        End If
                        SaveCfgItem(listFltSim, 0, "texture", sTexture)
                        Exit Do
                    Else
                        MsgBox("Please enter a valid number or Cancel")
                    End If
                Loop
            Else
                sFolder_Texture = ""
            End If
        End If
    End Sub

    Private Function Check32BitTexture(ByRef sFolder_GetTexture As String, ByRef listFltSim As List(Of String), ByVal sTitle As String) As String
        'Looks in the repaint folder for a 32bit texture folder that corresponds
        'to the texture folder sFolder_GetTexture and returns its name
        Dim listTexture32bit As New List(Of String)
        Dim iItem As Integer

        Check32BitTexture = ""
        Dim sFolder As String
        Dim sName As String
        If sFolder_GetTexture <> "" Then
            'Build a list of all the 32bit folders in the repaint and select the one which has
            'a part after 32bit that corresponds to the name of the texture folder
            listTexture32bit.Clear()
            For Each sFolder In My.Computer.FileSystem.GetDirectories(sFolder_Repaints & "\" & sTitle, FileIO.SearchOption.SearchTopLevelOnly, "*32bit*")
                ' The first pass collects names ending in "32bit" or "32bit)". The second takes
                ' "32", one separator character and "bit", such as "32-bit".
                If sFolder.EndsWith("32bit") Or sFolder.EndsWith("32bit)") Then listTexture32bit.Add(GetLastPathElement(sFolder))
            Next
            For Each sFolder In My.Computer.FileSystem.GetDirectories(sFolder_Repaints & "\" & sTitle, FileIO.SearchOption.SearchTopLevelOnly, "*32?bit*")
                If sFolder.EndsWith("bit") Or sFolder.EndsWith("bit)") Then listTexture32bit.Add(GetLastPathElement(sFolder))
            Next
            If listTexture32bit.Count > 0 Then
                'Search for a folder ending with the texture folder name if it exists
                'if so try to get the "texture.*" folder that matches the name of the
                'texture folder
                Dim sFolder32 As String = Utilities.GetLastPathElement(sFolder_GetTexture)
                ' The scan runs from the end. iItem ends at -1 when no 32-bit name ends with the
                ' texture folder's name.
                For iItem = listTexture32bit.Count - 1 To 0 Step -1
                    If listTexture32bit(iItem).EndsWith(sFolder32) Then Exit For
                Next
                Dim bSuitableTextureFolder As Boolean = iItem >= 0
                If bSuitableTextureFolder Then
                    For Each sFolder In My.Computer.FileSystem.GetDirectories(sFolder_Repaints & "\" & sTitle, FileIO.SearchOption.SearchTopLevelOnly, "*texture.*")
                        sName = GetLastPathElement(sFolder)
                        'Don't do a complete match: if the name part after "texture.*" and
                        'before "Nbit" contains any spaces, these will always have been joined by
                        'an underscore or similar character
                        If sFolder32.StartsWith(sName, StringComparison.OrdinalIgnoreCase) Then
                            Check32BitTexture = sName
                            Exit For
                        End If
                    Next
                    Exit Function
                End If
                ' The next choices are a 32-bit name starting with the texture folder's name, then
                ' a plain "32bit" or "32 bit".
                For Each sFolder_32bit As String In listTexture32bit
                    If sFolder_32bit.StartsWith(sFolder32, StringComparison.OrdinalIgnoreCase) Then
                        Check32BitTexture = sFolder_32bit
                        Exit For
                    End If
                Next
                'If there is only a folder named "32bit" that satisfies a match in name OR is equal
                'to "32bit", pick that one
                If Check32BitTexture = "" Then
                    For Each sFolder_32bit As String In listTexture32bit
                        If sFolder_32bit.Equals("32bit", StringComparison.OrdinalIgnoreCase) OrElse _
                           sFolder_32bit.Equals("32 bit", StringComparison.OrdinalIgnoreCase) Then
                            Check32BitTexture = sFolder_32bit
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function

    Private Function GetTextureSaveFolderName(ByVal sACFolder As String, ByVal sTextureFolderName As String, ByVal bCopyAllTextures As Boolean) As String
        Dim sName As String
        Dim iResult As MsgBoxResult

        ' "texture.Red" becomes "Red". An empty result stands for the default "texture" folder.
        If sTextureFolderName.StartsWith("texture.", StringComparison.OrdinalIgnoreCase) Then
            sTextureFolderName = (sTextureFolderName & " ").Substring(8).Trim
        End If
        Do
            If sTextureFolderName <> "" Then
                sName = sACFolder & "\texture." & sTextureFolderName
                ' An existing folder counts as a conflict only when not all textures are being
                ' copied.
                If FolderExists(sName, False) AndAlso Not bCopyAllTextures Then
                    sName = "Texture folder """ & sTextureFolderName & """"
                Else
                    sName = ""
                End If
            End If
            If sTextureFolderName = "" Then
                sName = sACFolder & "\texture"
                If FolderExists(sName, False) Then
                    sName = "Default texture folder"
                Else
                    sName = ""
                End If
            End If
            If sName = "" Then Exit Do
            'See if there is already a folder in the aircraft folder saving the
            'texture that we want to add
            iResult = MsgBox(sName & " already exists.  Do you wish to overwrite it?", MsgBoxStyle.YesNoCancel)
            ' Cancel returns "", which callers treat as abort. No asks for a new name and checks
            ' that name again.
            If iResult = MsgBoxResult.Cancel Then
                sTextureFolderName = ""
                Exit Do
            ElseIf iResult = MsgBoxResult.Yes Then
                Exit Do
            Else
                sTextureFolderName = InputBox("Enter a new name for the texture folder, or Cancel")
                If sTextureFolderName = "" Then Exit Do
            End If
        Loop
        Return sTextureFolderName
    End Function

    Friend Sub Download(ByVal indices As List(Of Integer))
        'Sets the browser download process going using the URL
        'for the indicated items in listboxMissingACs
        Dim iItem As Integer
        Dim item As MissingAC = Nothing
        Dim dlp As New Process
        selectedIndices = indices
        If selectedIndices.Count > 0 Then
            Try
                iNowDownloading = -1
                iDownload_End = selectedIndices.Count - 1
                For iItem = 0 To selectedIndices.Count - 1
                    item = listMissingACs(selectedIndices(iItem))
                    ' Already downloaded means staged in Repaints\title or with the archive
                    ' present in Repaints. The user is asked for each such item.
                    If item.RepaintAvailable OrElse (item.ArchiveName <> "" AndAlso FileExists(sFolder_Repaints & "\" & item.ArchiveName, False)) Then
                        If MsgBox("It appears the repaint for """ & item.Title & """ has already been downloaded. Download again?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                            Continue For
                        End If
                    End If
                    ' Only http, https and ftp URLs are passed to the shell. Any other URL throws,
                    ' and the Catch below stops the remaining items.
                    If Not IsWebUrl(item.URL) Then
                        Throw New ArgumentException(item.URL)
                    End If
                    dlp.StartInfo.FileName = item.URL
                    dlp.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    ' Starting a process with a URL opens it in the default handler for that
                    ' scheme, normally the browser, which then performs the download.
                    dlp.Start()
                Next iItem
            Catch ex As Exception
                ' item is the entry being processed when the exception was thrown.
                MsgBox("The URL """ & item.URL & """ specifed for the file """ & item.ArchiveName & """ is invalid.")
            End Try
        End If
    End Sub

    Private Sub NextDownload(ByVal iIndex As Integer)
        Dim item As MissingAC = Nothing
        Dim dlp As New Process
        'Find the first download which the user wants to make
        While iIndex < selectedIndices.Count
            item = listMissingACs(selectedIndices(iIndex))
            If (Not item.RepaintAvailable) OrElse (MsgBox("It appears the repaint for """ & item.Title & """ has already been downloaded. Download again?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                Exit While
            End If
        End While
        If iIndex < selectedIndices.Count AndAlso IsWebUrl(item.URL) Then
            dlp.StartInfo.FileName = item.URL
            dlp.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            dlp.Start()
        End If
    End Sub

    Private Shared Function IsWebUrl(ByVal sUrl As String) As Boolean
        Dim oUri As Uri = Nothing
        ' A null, empty or relative URL is rejected. The trimmed text must parse as an absolute
        ' URI.
        If String.IsNullOrEmpty(sUrl) OrElse Not Uri.TryCreate(sUrl.Trim, UriKind.Absolute, oUri) Then Return False
        Return oUri.Scheme = Uri.UriSchemeHttp OrElse oUri.Scheme = Uri.UriSchemeHttps OrElse oUri.Scheme = Uri.UriSchemeFtp
    End Function

End Class

Public Class SpecialLivery

#Region "Module level declarations"

    Private Shared sPath_SpecialLivery As String

    Private listSpecialLivery As List(Of SpecialLiveryItem) = New List(Of SpecialLiveryItem)
    Private iSpecialLivery As Integer
    ''' <summary>
    ''' Kept as a field because DoSpecialLivery, called back from other dialogs, reads the
    ''' registrations after btnInstall_Click has split them.
    ''' </summary>
    Private sReg() As String
    'This stucture holds one special livery record.
    Private Class SpecialLiveryItem
        Friend Airline As String = ""
        Friend Aircraft As String = ""
        Friend Callsign As String = ""
        Friend ICAO_Code As String = ""
        Friend Cruise_Speed As String = ""
        Friend Livery_Name As String = ""
        Friend Registration As String = ""
        Friend Title As String = ""
        Friend Path_Texture As String = ""
    End Class
#End Region

#Region "Public So=ubs and functions"

    Private Shared frmSpecialLivery As SpecialLivery = Nothing

    Friend Shared Sub open(ByVal sPath As String)
        sPath_SpecialLivery = sPath

        If frmSpecialLivery Is Nothing Then
            'Create a new dialog box
            frmSpecialLivery = New SpecialLivery
            frmSpecialLivery.Show()
        Else
            'Only one of these allowed, so activate it
            frmSpecialLivery.Activate()
        End If
    End Sub

    Friend Shared Sub CloseDialog()
        'Closes dialog - called during shutdown request
        If frmSpecialLivery IsNot Nothing Then
            frmSpecialLivery.Close()
        End If
    End Sub
#End Region


#Region "Form event handlers"
    Private Sub SpecialLivery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Read the special liveries from the special livery file and list them  in the special livery
        'listbox.

        Dim iSL As Integer
        Dim iAC As Integer
        Dim listSL As List(Of String) = New List(Of String)
        Dim listACItems As List(Of ACFileItem) = New List(Of ACFileItem)
        Dim special As SpecialLiveryItem 'current special livery item

        'First we need to get a list of aircraft. We use this to reject special liveries
        'that are already installed in the AC database. This is necessary because if a
        'special livery is already installed, then there will be an AC record with the
        'special livery callsign, and our update flight plans function would find many
        'for the installed special livery.

        If Utilities.ReadTextFile_List(sPath_SpecialLivery, listSL) > 0 Then
            iSL = listSL.Count - 1
            Do While iSL >= 0
                ' Only checks that some "[SpecialLivery." header exists. Records are read by the
                ' forward search below.
                If listSL(iSL).StartsWith("[SpecialLivery.", StringComparison.OrdinalIgnoreCase) Then Exit Do
                iSL -= 1
            Loop

            If (iSL >= 0) Then
                'OK, we found the last special livery record in the file
                Call CollectAircraft.MakeAircraftList(Nothing, Common.MakeFSVerFlag(Main_Panel.rbFS9, Main_Panel.rbFSX), listACItems)

                iSL = 0
                Do
                    iSL = Utilities.FindCfgSection(listSL, iSL, "[SpecialLivery")
                    If iSL < 0 Then Exit Do

                    special = New SpecialLiveryItem
                    special.Airline = Utilities.GetCfgItem(listSL, iSL, "AIRLINE")
                    special.Aircraft = Utilities.GetCfgItem(listSL, iSL, "AIRCRAFT")
                    special.Callsign = Utilities.GetCfgItem(listSL, iSL, "CALLSIGN")
                    special.ICAO_Code = Utilities.GetCfgItem(listSL, iSL, "ICAO_CODE")
                    special.Cruise_Speed = Utilities.GetCfgItem(listSL, iSL, "CRUISE_SPEED")
                    special.Livery_Name = Utilities.GetCfgItem(listSL, iSL, "LIVERY_NAME")
                    special.Registration = Utilities.GetCfgItem(listSL, iSL, "REGISTRATION")
                    ' Example: Airline "Acme", Aircraft "B737", Livery_Name "Retro" gives "Acme
                    ' B737 (Retro)". This same string is matched against installed titles and
                    ' written as title= in aircraft.cfg.
                    special.Title = special.Airline & " " & special.Aircraft & " (" & special.Livery_Name & ")"
                    iAC = listACItems.Count - 1

                    'Go through the AC records to see if this special livery exists
                    Do While iAC >= 0
                        ' A case-insensitive title match means the livery is already installed.
                        ' iAC stays at -1 when nothing matches.
                        If (special.Title.Equals(listACItems(iAC).Title, StringComparison.OrdinalIgnoreCase)) Then Exit Do
                        iAC -= 1
                    Loop
                    'If special livery not installed, add it the listbox
                    If iAC < 0 Then lbSL.Items.Add(special) 'equires adding Class ListItem to the listbox
                    ' Steps past the header just found so the next search moves on. A result below
                    ' zero ends the loop.
                    iSL += 1
                Loop
                ConfigureDialog()
                EnableControls()

            Else
                MsgBox("The file """ & Utilities.GetLastPathElement(sPath_SpecialLivery) & """ does not contain any special livery records.", MsgBoxStyle.OkOnly)
                Me.Close()
            End If
        End If

    End Sub

    Private Sub ConfigureDialog()
        'Don't know how to size this dialog to the contents.
        Dim g As Graphics = Me.CreateGraphics()
        Dim special As SpecialLiveryItem
        Dim centerPoint As System.Drawing.Point
        Dim iWidth As Single = 0

        'Set caption and title
        Me.Text = "AI Flight Planner"
        lblTitle.Text = "Special Liveries in """ & Utilities.GetLastPathElement(sPath_SpecialLivery) & """"

        'Figure out the width to fit the longest string in the listbox
        For Each special In lbSL.Items
            iWidth = Math.Max(iWidth, g.MeasureString(special.Title, lbSL.Font).Width)
        Next special
        'Set width of listbox from longest title, minimal constraints that it is within half the
        'screen width and greater than the title width. I allocate 25 pixels each side for the border

        lbSL.Width = CType(Math.Max( _
            Math.Min(iWidth, Screen.GetWorkingArea(Me).Width \ 2), lblTitle.Width + 25), Integer)


        '5 rows at ItemHeight per row and 5 pixels each end for a border
        lbSL.Height = CInt(Math.Min(Screen.GetWorkingArea(Me).Height \ 2, (lbSL.ItemHeight * Math.Max(5, lbSL.Items.Count) + 5)))

        'Set form client size so it will just contain the listbox and the width
        'of the buttons, with gaps either side of the listbox and the buttons and a
        'gap at the bottom of the form equal to the gap between the title and the top of the
        'listbox
        Me.ClientSize = New System.Drawing.Size(lbSL.Width + lbSL.Location.X * 3 + btnInstall.Width, _
                                      lbSL.Location.Y + lbSL.Height + 15)

        'Center the title label
        lblTitle.Location = New Point((ClientSize.Width - lblTitle.Width) \ 2, _
            lblTitle.Location.Y)

        'Center the texture and install buttons in the remaining space
        btnTexture.Location = New Point(lbSL.Location.X + lbSL.Location.X + lbSL.Width, _
            lbSL.Location.Y + (lbSL.Height - btnTexture.Height - btnTexture.Height - 15) \ 2)
        ' btnTexture sits one list-X margin right of the list. The pair, with its 15-pixel gap, is
        ' centred on the list height. Example: list height 238 and button height 31 give a top
        ' offset of (238-31-31-15)\2 = 80.
        btnInstall.Location = New Point(btnTexture.Location.X, btnTexture.Location.Y + btnTexture.Height + 15)

        g.Dispose()
    End Sub

    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosed
        'Clean up
        frmSpecialLivery.Dispose()
        ' Clearing the shared reference lets the next open call create a fresh dialog instead of
        ' activating a disposed one.
        frmSpecialLivery = Nothing
    End Sub

    Private Sub lbSL_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbSL.SelectedIndexChanged
        EnableControls()
    End Sub

    Private Sub lbSL_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbSL.DoubleClick
        'Mouse double click. Equivalent to select special livery folder and install

        If btnInstall.Enabled Then btnInstall_Click(Nothing, Nothing)
    End Sub
#End Region

#Region "Form button handlers"
    Private Sub btnTexture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTexture.Click
        'This button allows the user to select the textture folder for the special livery
        'that was selected in the listbox

        Dim iSL As Integer
        Dim special As SpecialLiveryItem
        Dim sPath As String
        Dim sMsg As String = "Select Texture folder for """
        'Which item has been selected for installation?
        iSL = lbSL.SelectedIndex
        If iSL >= 0 And iSL < lbSL.Items.Count Then
            'Get the record or that item
            special = lbSL.Items(iSL)
            'As3k the user in which folder the textures are
            sPath = Utilities.BrowseFolders("", sMsg & special.Title & """")
            If sPath <> "" Then
                'OK - we have the texture folder
                special.Path_Texture = sPath
                ' Reassigning the same object makes the listbox repaint the entry, so its colour
                ' turns green.
                lbSL.Items(iSL) = special
            End If
        End If
        EnableControls()
    End Sub

    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        'Use the currently selected item from the listbox special liveries to
        'create the special livery of that name in the base aircraft selected
        'by the user.

        Dim listACs As New List(Of String)
        Dim listACRef As New List(Of Object)
        Dim special As SpecialLiveryItem
        Dim index As List(Of Integer)
        Dim i As Integer
        Dim pt As System.Drawing.Point
        Dim sMsg As String = ""

        'Which item has been selected for installation?
        i = lbSL.SelectedIndex
        If i >= 0 And i < lbSL.Items.Count Then
            'Get the record or that item
            special = lbSL.Items(i)
            'Get a list of registration numbers to which this livery is to be installed.
            sReg = Microsoft.VisualBasic.Split(special.Registration, ",")
            If sReg.Count >= 1 Then
                For Each sTemp As String In sReg
                    'For each registration number, list all the aircraft folders containing that
                    'registration number and output then to listACs and listACRefs
                    Call Common.ListACsWithRegNo(sTemp, listACs, listACRef)
                Next
                'Set up point to center dialog boxes offset to the point (50, 50) from the top left of this form
                pt = Location
                ' Places child dialogs 10 pixels inside this form's right edge and 50 pixels below
                ' its top.
                pt.X += (Me.Width - 10)
                pt.Y += 50
                'listACs shouldn't be empty at this point, but just in case..
                If listACs.Count >= 1 Then
                    'Have user select which listACs items correspond to base aircraft.
                    index = SelectFromList.Open("Select Base Aircraft for Special Livery", listACs, Nothing, "Make Special Livery", "More Options", "", 1, pt, False, "", Nothing, AddressOf Me.DoSpecialLivery)
                    ' A single selected base aircraft goes straight to DoSpecialLivery. Otherwise
                    ' Common.ListOfSelectedACs lets the user choose.
                    If index.Count = 1 Then
                        'If only one base aircraft selected, we don't need to ask if subsequent
                        'aircraft should use the same base aircraft
                        Call DoSpecialLivery(listACRef, index)
                    Else
                        'More than one base aircraft selected, so ensure that the user is OK with this
                        'and if not, let them pick
                        Call Common.ListOfSelectedACs("Select Base Aircraft for Special Livery", _
                        "Make Special Livery", pt, False, listACRef, "Callsign=" & special.Callsign, AddressOf Me.DoSpecialLivery)
                    End If
                End If
            End If
            ' Re-layout is needed because a successful install removes the item from the list.
            ConfigureDialog()
            EnableControls()

        End If


    End Sub
#End Region

#Region "Form service routines"
    Private Sub lbSL_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbSL.DrawItem
        'We use this to colour the special livery records. Those with a texture are green. Those
        'without a texture are red.
        Dim b As Brush = Brushes.Black
        Dim listItem As listAC.ACListItem = New listAC.ACListItem

        If e.Index >= 0 And e.Index < lbSL.Items.Count Then
            If e.State = DrawItemState.Selected Then
                e.Graphics.FillRectangle(Brushes.Blue, e.Bounds)
            Else
                e.DrawBackground()
            End If

            'If it has a texture path then we have all we need to make the s]special liverry
            'so we can show it as ready for installation.
            Dim special As SpecialLiveryItem = lbSL.Items(e.Index)
            ' Green items have a texture path and can be installed. Red ones still need one,
            ' matching the btnInstall rule in EnableControls.
            If special.Path_Texture <> "" Then
                b = Brushes.DarkGreen
            Else
                b = Brushes.Red
            End If
            e.Graphics.DrawString(special.Title, e.Font, b, e.Bounds, StringFormat.GenericDefault)

            e.DrawFocusRectangle()
        End If
    End Sub

    Private Sub EnableControls()
        'Separate sub, so we can call it from multiple places if we want.
        Dim iSelected As Integer = lbSL.SelectedIndex
        btnTexture.Enabled = (iSelected >= 0)
        ' AndAlso keeps index -1 from being used to read Items.
        btnInstall.Enabled = (iSelected >= 0 AndAlso CType(lbSL.Items(iSelected), SpecialLiveryItem).Path_Texture <> "")
    End Sub

#End Region

#Region "Private subs and functions"

    ''' <summary>
    ''' Runs only when lbSL has a selection and indices holds exactly one entry, a position in
    ''' listAC_Candidates. Returns True only after aircraft.cfg is written and the new AC list item
    ''' is made; every other path leaves the default False.
    ''' </summary>
    Private Function DoSpecialLivery(ByRef listAC_Candidates As List(Of Object), ByRef indices As List(Of Integer)) As Boolean
        'Diffetrent from usual listAC pattern. Here we have already selected the two aircraft we want.
        'listAC_Candidates is a list of ACFileItem ListAC items. One of these is the new template
        'listAC item. listSpecialLiveries has the data for the new special livery.

        Dim fileItem As ACFileItem
        Dim listFPChanged As Boolean = False
        Dim special As SpecialLiveryItem
        Dim listArg As List(Of String) = New List(Of String)
        Dim fpItem As ListFP.FPListItem
        Dim iAC As Integer

        'We want to combine the list of course selected template aircraft and the list of all aircraft
        'into one list that can be passed as an argument to ListOfSelectedFPs(). So we cannot just
        'pass the  index of the selected template aircraft. We need get all the command line arguments
        'for the external program from the indices and then add the new reference numbers to the template
        'aircraft to the template aircraft reference number.
        Dim iSpecialLivery As Integer
        Dim sErr As String = ""
        Dim i As Integer
        Dim iNew As Integer
        Dim nFltsim As Integer
        Dim listRegNoMissing As List(Of String) = New List(Of String)
        Dim listCfg As List(Of String) = New List(Of String)
        Dim listNewCfg As List(Of String) = New List(Of String)
        Dim j As Integer
        Dim nCruise As Integer
        Dim bFound As Boolean
        'Lets find the correct special livery record from the special livery listbox

        iSpecialLivery = lbSL.SelectedIndex
        If iSpecialLivery >= 0 And iSpecialLivery < lbSL.Items.Count _
            And Not indices Is Nothing AndAlso indices.Count = 1 Then
            special = CType(lbSL.Items(iSpecialLivery), SpecialLiveryItem)
            'Now get the aircraft from the listosf course selected template aircraft
            fileItem = CType(listAC_Candidates(indices(0)), ACFileItem)

            ' We'll get a part of the aircraft.cfg file relating to the required [fltsim.xx] 
            'in which te special livery is to be created.
            'Look for the section in the base aircraft aircraft.cfg file
            If AircraftCfg.GetAircraftCfgByPath(fileItem.Folder, listCfg) Then
                'Get the correct [fltsim.nn] section
                iAC = AircraftCfg.FindAIData(listCfg, fileItem.Title)
                If iAC >= 0 Then
                    'First we create the texture folde from the special livery data. 
                    '- The texture
                    'folder will be the path to the AC data base folder with name prefixed
                    'with "Texture." 
                    If Utilities.CopyFolder(special.Path_Texture, fileItem.Folder & "\Texture." & special.Livery_Name, True) Then
                        'OK - we have the texture folder. Use listCfg to find the new [fltsim.xx] number

                        'We now hnave ALL the data we need to make a new livery to the AC database.

                        'listNewCfg is for the new [Fltsim.xx] section we are adding.
                        'Copy the template aircraft.cfg entries to listNewCfg as basis for the
                        'new [fltsim.xx] record.
                        For i = iAC + 1 To Utilities.FindCfgSectionEnd(listCfg, iAC)
                            ' Copies only the template's entries, not its header. A new header is
                            ' inserted at index 0 once the next free number is known.
                            listNewCfg.Add(listCfg(i))
                        Next

                        'Now we need to get the next available [fltsim.nn] number.
                        iNew = 0
                        For i = 0 To listCfg.Count - 1
                            If listCfg(i).StartsWith("[fltsim.", StringComparison.OrdinalIgnoreCase) Then
                                ' iAC is reused here, so after the loop it marks the end of the
                                ' last [fltsim.] section, where the new section goes. The template
                                ' lines must already be copied from the old iAC before this.
                                iAC = Utilities.FindCfgSectionEnd(listCfg, i)
                                ' Substring(8) drops the eight characters of "[fltsim.", leaving
                                ' the number and the closing bracket. With sections 0, 1 and 2,
                                ' iNew ends at 2 and the new header is [Fltsim.3].
                                nFltsim = Utilities.MakeInt(listCfg(i).Substring(8), "Aircraft.cfg file [fltsim.x]")
                                If nFltsim > iNew Then iNew = nFltsim
                            End If
                        Next i

                        listNewCfg.Insert(0, "[Fltsim." & (iNew + 1).ToString() & "]")

                        'Now we modify the incoming List so that it contains the new [fltsim.nn]
                        'data.

                        AircraftCfg.SaveCfgItem(listNewCfg, 0, "title", special.Title)
                        AircraftCfg.SaveCfgItem(listNewCfg, 0, "atc_airline", special.Callsign)
                        AircraftCfg.SaveCfgItem(listNewCfg, 0, "ui_variation", special.Airline)
                        AircraftCfg.SaveCfgItem(listNewCfg, 0, "atc_parking_codes", special.ICAO_Code)
                        AircraftCfg.SaveCfgItem(listNewCfg, 0, "texture", special.Livery_Name)

                        ' A separate element that acts as a blank line after the new section.
                        listNewCfg.Add(vbCrLf)

                        'Now insert the new [fltsim.nn] (and the following blank line) after the
                        'last [fltsim.nn] section of the base aircraft.cfg data.
                        listCfg.InsertRange(iAC + 1, listNewCfg)

                        'Now we write the new aircraft.cfg file. If we are not using the AC file's cruise
                        'speed data, then no other fancy processing is needed for the aircraft.cfg file, but
                        'do that now. Also, we now have all the data we need now to update the AC and FP
                        'databases. Lets do the AC db update here too.
                        sErr = ""

                        ' With bUseACCfgCruiseSpeed set, the livery's own CRUISE_SPEED text is
                        ' converted to the cruise value.
                        If Common.bUseACCfgCruiseSpeed Then nCruise = Utilities.MakeInt(special.Cruise_Speed, "Repaint cruise speed") _
                            Else nCruise = fileItem.Cruise

                        ' AndAlso means the AC list item is added only if aircraft.cfg was
                        ' written. The flight-plan loop then uses Common.nHighestACRefNo as the
                        ' new livery's reference number, so it must run after this call.
                        If Utilities.WriteTextFile_List(fileItem.Folder & "\" & "Aircraft.cfg", listCfg) _
                            AndAlso listAC.MakeACListItem(Common.listAC_Main, Common.nHighestACRefNo + 1, nCruise, special.Title, _
                            fileItem.Folder, TriState.UseDefault, sErr, False, False) >= 0 Then

                            'Both db updates OK - now do the Fp updates
                            bFound = False
                            'This code assumes the reg nos are correct or blank, but not duplicates.
                            For i = 0 To Common.listFP_Main.Count - 1
                                fpItem = Common.listFP_Main(i)
                                For j = sReg.Count - 1 To 0 Step -1
                                    ' Case-insensitive, trimmed compare. Empty entries in sReg
                                    ' are skipped.
                                    If sReg(j).Trim() <> "" AndAlso fpItem.ACReg.Equals(sReg(j).Trim(), StringComparison.OrdinalIgnoreCase) Then Exit For
                                Next
                                ' After Exit For, j holds the matching index. When the loop runs
                                ' out without a match, it ends at -1.
                                If j >= 0 Then
                                    'We have a regno match
                                    fpItem.ACRefNo = Common.nHighestACRefNo
                                    Common.listFP_Main(i) = fpItem
                                    bFound = True
                                End If
                            Next
                            ' The livery is still installed and the plans still refreshed. This
                            ' only adds a warning to the final message.
                            If Not bFound Then sErr = "One or more registration numbers not found in the flight plans."
                            ' Called once, after every matching plan has been repointed.
                            Call FPEditor.FPListChanged(0, True, TriState.UseDefault)
                            DoSpecialLivery = True
                            'Finally, remove the special livery item
                            lbSL.Items.RemoveAt(iSpecialLivery)
                        End If
                    End If
                End If
            ElseIf fileItem.Folder = "" Then
                ' Reported only when aircraft.cfg could not be read and the folder is empty.
                sErr = "Aircraft folder for """ & fileItem.Title & """ not found."
            End If
        End If
        ' All errors and warnings are collected and shown in one message at the end.
        If sErr <> "" Then MsgBox(sErr, MsgBoxStyle.OkOnly)
    End Function

#End Region


End Class

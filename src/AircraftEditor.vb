' Provides a modal form for adding or updating one aircraft entry in the shared aircraft list, and
' for editing that aircraft's configuration file. Open sets the shared selection and mode, then
' Load fills the reference number and cruise speed and calls GetAircraftData. GetAircraftData
' reads the configuration lines into listAircraftCfg, fills the title combo and calls
' DisplayAircraftData, which copies the values into the text boxes. The Edited handlers record
' user edits in dirty flags, and CheckForChanges offers to save through SaveAircraftData before
' any reload or close. SaveBtn_Click writes only the list entry, through listAC.MakeACListItem.
Option Explicit On
Imports System.IO

Public Class AircraftEditor

	''' <summary>
	''' Set by Open before the form is constructed, so Load can read them. When false, the
	''' save-to-list button stays disabled and DisplayAircraftData takes the reference number and
	''' cruise speed from an existing list entry with the same title.
	''' </summary>
	Friend Shared bModify As Boolean
	''' <summary>
	''' Index into listAC_Main of the entry being edited, or -1 for a new entry. Open stores -1 for
	''' any index outside the list.
	''' </summary>
	Friend Shared iSelect As Integer
	Const SELECT_MESSAGE As String = "Select Aircraft"
	''' <summary>
	''' Lines of the loaded configuration file. Every read and write goes through the AircraftCfg
	''' helpers, and a nonzero count is what enables the aircraft-data controls.
	''' </summary>
	Private listAircraftCfg As New List(Of String)
	Private sPath_Image As String = ""
	Private bCruiseSpeedChanged As Boolean = False
	''' <summary>
	''' Reference number of the entry when the form opened. SaveBtn_Click compares it with the new
	''' number to decide whether to offer renumbering the flight plans.
	''' </summary>
	Private nRefNo_Old As Integer = 0
	Private bAircraftDataChanged As Boolean = False
	Private bAircraftTitleChanged As Boolean = False
	Private bAircraftSizeChanged As Boolean = False
	''' <summary>
	''' Title being displayed. The rename code and SaveAircraftData use it as the key into
	''' listAircraftCfg, rather than the combo text the user may be typing.
	''' </summary>
	Private sLastSelectedTitle As String = ""
	''' <summary>
	''' Each of these four flags records whether its item had a value when the data was displayed.
	''' It is passed to SaveAIDataItem as the final argument, and a successful save raises it.
	''' </summary>
	Private bHeavy As Boolean = False
	Private bAirline As Boolean = False
	Private bParkingCodes As Boolean = False
	Private bParkingTypes As Boolean = False
	Private bAllAdded As Boolean = False
	Private sVer As String
	Private bClosing As Boolean

	''' <summary>
	''' ShowDialog blocks until the form closes, so the shared fields stay valid for the form's
	''' whole lifetime. The form is disposed here, not by its own close.
	''' </summary>
	Friend Shared Sub Open(ByVal iSelect_ As Integer, ByVal bModify_ As Boolean)
		Dim EditACListForm As AircraftEditor = Nothing

		If iSelect_ >= 0 And iSelect_ < listAC_Main.Count Then
			iSelect = iSelect_
		Else
			iSelect = -1
		End If
		bModify = bModify_

		EditACListForm = New AircraftEditor
		EditACListForm.ShowDialog()
		EditACListForm.Dispose()
		EditACListForm = Nothing

	End Sub

	Private Sub EditAircraftList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim listAircraftCfg As New List(Of String)
		Dim sTitle As String

		bClosing = False

		' For an existing entry with a positive RefNo, the combo is seeded with its single title
		' and selected. tbFolder is still empty, so GetAircraftData searches for that title rather
		' than reading a folder. Without such an entry, the next free reference number is proposed
		' instead.
		Common.SetFSVerRBs(rbFS9, rbFSX, Common.fTargetFSVer, True)
		rbM.Checked = True

		If iSelect >= 0 Then
			nRefNo_Old = listAC_Main(iSelect).RefNo
			If nRefNo_Old > 0 Then
				sTitle = listAC_Main(iSelect).Title
				tbRefNo.Text = nRefNo_Old.ToString
				tbCruiseSpeed_List.Text = listAC_Main(iSelect).Cruise.ToString
				cbAircraft.Items.Add(sTitle)
				cbAircraft.SelectedIndex = 0
				GetAircraftData()
			End If
		Else
			nRefNo_Old = 0
			tbRefNo.Text = listAC.GetNextACRefNo.ToString
		End If

		EnableButtons()

	End Sub

	Private Sub EnableButtons()
		Dim bValid, bListDataValid, bAircraftDataValid As Boolean
		Dim sTitle As String

		' Recomputes every control's enabled state from the current text and fields. Handlers call
		' it after any change that could alter what is valid.
		sTitle = SelectedTitle()

		' Enable/disable the "Add to/Update Aircraft List" button
		btnSaveToList.Enabled = sTitle <> "" And tbRefNo.Text <> "" And tbCruiseSpeed_List.Text <> "" And bModify

		' Enable/disable the "Image" button
		btnImage.Enabled = sPath_Image <> ""

		' Enable/disable "Aircraft Data" text boxes
		bAircraftDataValid = listAircraftCfg.Count > 0
		lblVersion.Enabled = bAircraftDataValid
		lblTailNo.Enabled = bAircraftDataValid
		tbTailNo.Enabled = bAircraftDataValid
		chkHeavy.Enabled = bAircraftDataValid
		lblCruiseSpeed.Enabled = bAircraftDataValid
		tbCruiseSpeed.Enabled = bAircraftDataValid
		lblAirline.Enabled = bAircraftDataValid
		tbAirline.Enabled = bAircraftDataValid
		lblParkingTypes.Enabled = bAircraftDataValid
		tbParkingTypes.Enabled = bAircraftDataValid
		lblParkingCodes.Enabled = bAircraftDataValid
		tbParkingCodes.Enabled = bAircraftDataValid
		lblATCModel.Enabled = bAircraftDataValid
		tbATCModel.Enabled = bAircraftDataValid
		lblATCType.Enabled = bAircraftDataValid
		tbATCType.Enabled = bAircraftDataValid
		lblSize.Enabled = bAircraftDataValid
		tbSize.Enabled = bAircraftDataValid
		rbM.Enabled = bAircraftDataValid
		rbFt.Enabled = bAircraftDataValid
		lblParkRadius.Enabled = bAircraftDataValid
		tbParkRadius.Enabled = bAircraftDataValid
		lblFieldInform.Enabled = bAircraftDataValid


		' Enable/disable remaining Aircraft Data
		btnSaveToFile.Enabled = bAircraftDataValid
		btnUseAC.Enabled = bAircraftDataValid

		' Enable/disable Aircraft Selector
		bValid = cbAircraft.Text <> "" And cbAircraft.Text <> SELECT_MESSAGE
		lblRefNo.Enabled = bValid
		tbRefNo.Enabled = bValid

		' Enable/disable Aircraft List Data
		bListDataValid = tbCruiseSpeed_List.Text <> ""
		lblCruiseSpeed_List.Enabled = bListDataValid
		tbCruiseSpeed_List.Enabled = bListDataValid

		' Enable/disable Use Cruise Speed button
		btnUseAC.Enabled = bListDataValid And MakeInt(tbCruiseSpeed_List.Text, "") <> MakeInt(tbCruiseSpeed.Text, "")

	End Sub

	''' <summary>
	''' Prefers the selected item. If nothing is selected but the combo holds exactly one item, that
	''' item counts as selected. Otherwise it returns the typed text, which may be SELECT_MESSAGE or
	''' an empty string.
	''' </summary>
	Private Function SelectedTitle() As String

		If cbAircraft.SelectedIndex <> -1 Then
			Return cbAircraft.SelectedItem.ToString
		ElseIf cbAircraft.Items.Count = 1 Then
			Return cbAircraft.Items(0).ToString
		Else
			Return cbAircraft.Text
		End If

	End Function

	Private Function GetAircraftData() As Boolean
		Dim sTitleList As New List(Of String)
		Dim i As Integer
		Dim sTitle As String

		' Does nothing and returns False when the user declines to settle pending edits. The value
		' is True only when titles were found and displayed.
		If CheckForChanges() Then

			bAircraftDataChanged = False
			sTitle = SelectedTitle()

			' An empty folder box means a search by title under the chosen FS version, and the
			' search writes the folder it found back into the box. A filled box means the file is
			' reread from that path.
			If tbFolder.Text = "" Then
				tbFolder.Text = AircraftCfg.GetAircraftCfgByTitle(listAircraftCfg, sTitle, Common.MakeFSVerFlag(rbFS9, rbFSX))
			Else
				AircraftCfg.GetAircraftCfgByPath(tbFolder.Text, listAircraftCfg)
			End If

			sTitleList.Clear()

			If listAircraftCfg.Count > 0 Then
				AircraftCfg.GetAITitles(listAircraftCfg, sTitleList)

				If sTitleList.Count > 0 Then
					cbAircraft.Items.Clear()
					bAllAdded = False
					' With several titles, the list is ordered with AsciiCompare and the title
					' being looked for is matched case-insensitively. Setting SelectedIndex raises
					' SelectedIndexChanged, which may already display the data.
					If sTitleList.Count > 1 Then

						For i = 0 To sTitleList.Count - 1
							sTitleList.Sort(New Utilities.AsciiCompare)
							cbAircraft.Items.Add(sTitleList(i))
							If sTitleList(i).Equals(sTitle, StringComparison.OrdinalIgnoreCase) Then
								cbAircraft.SelectedIndex = i
							End If
						Next

					Else
						cbAircraft.Items.Add(sTitleList(i))
						cbAircraft.SelectedIndex = 0
					End If

					' No listed title matched what was being looked for, so the combo shows a red
					' prompt. cbAC_Dropdown turns it black again.
					If cbAircraft.SelectedIndex = -1 Then
						cbAircraft.ForeColor = Color.Red
						cbAircraft.Text = SELECT_MESSAGE
					End If

					DisplayAircraftData()
					EnableButtons()
					' A new entry takes the file's cruise speed as its list speed by default.
					If iSelect < 0 Then tbCruiseSpeed_List.Text = tbCruiseSpeed.Text

					' Remembered as the starting point for the folder picker in btnSelect_Click.
					Common.sLastAIFolder = tbFolder.Text

					Return True
				End If
			End If

			If sTitleList.Count = 0 And tbFolder.Text <> "" Then
				MsgBox("The selected folder does not contain any AI aircraft.")
			End If

			EnableButtons()
		End If

		Return False

	End Function

	Private Sub DisplayAircraftData()
		Dim sTitle As String
		Dim iFS9, iFSX As Integer
		Dim nRadius As Integer
		Dim iRefNo As Integer
		Dim aBuff(1) As Byte

		' Once Form_Closing has set bClosing, no field is repopulated.
		If Not bClosing Then

			sTitle = SelectedTitle()

			If sTitle <> "" Then

				If cbAircraft.SelectedIndex <> -1 Then
					If bModify Then
						If iSelect < 0 Then tbCruiseSpeed_List.Text = tbCruiseSpeed.Text
					Else
						' Outside modify mode, an existing list entry with this title supplies the
						' reference number and cruise speed. A RefNo of 0 (the blank item) means there is
						' no such entry.
						iRefNo = listAC.GetACListItem_Title(listAC_Main, sTitle).RefNo
						If iRefNo <> 0 Then
							tbRefNo.Text = iRefNo.ToString
							tbCruiseSpeed_List.Text = listAC.GetACListItem_RefNo(listAC_Main, iRefNo).Cruise.ToString
						Else
							tbCruiseSpeed_List.Text = tbCruiseSpeed.Text
						End If
					End If
				End If

				' Each FS version button is checked only when the folder lies under that version's
				' configured path. If the folder is under neither path, both are cleared, tbSize
				' stays blank and lblSize keeps its old text.
				If listAircraftCfg.Count > 0 Then
					rbFS9.Checked = sPath_FS9 <> "" AndAlso tbFolder.Text.StartsWith(sPath_FS9, StringComparison.OrdinalIgnoreCase)
					rbFSX.Checked = sPath_FSX <> "" AndAlso tbFolder.Text.StartsWith(sPath_FSX, StringComparison.OrdinalIgnoreCase)
					tbTailNo.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_id")
					chkHeavy.Checked = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_heavy") = "1"
					tbCruiseSpeed.Text = AircraftCfg.GetAircraftCfgItem(listAircraftCfg, "[reference speeds]", "cruise_speed")
					tbAirline.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_airline")
					tbParkingTypes.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_parking_types")
					tbParkingCodes.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_parking_codes")
					bHeavy = chkHeavy.Checked
					bAirline = tbAirline.Text <> ""
					bParkingCodes = tbParkingCodes.Text <> ""
					bParkingTypes = tbParkingTypes.Text <> ""
					tbATCModel.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_model")
					' A per-title atc_model takes precedence, and the [general] value is the
					' fallback.
					If tbATCModel.Text = "" Then tbATCModel.Text = AircraftCfg.GetAircraftCfgItem(listAircraftCfg, "[general]", "atc_model")
					tbATCType.Text = AircraftCfg.GetAircraftCfgItem(listAircraftCfg, "[general]", "atc_type")
					tbSize.Text = ""

					If rbFS9.Checked Then
						lblSize.Text = "Model Radius (m)"
						tbSize.Text = AircraftCfg.GetModelRadius(tbFolder.Text, listAircraftCfg, sTitle).ToString
					ElseIf rbFSX.Checked Then
						lblSize.Text = "Wing Span (ft.)"
						tbSize.Text = AircraftCfg.GetAircraftCfgItem(listAircraftCfg, "[airplane_geometry]", "wing_span")
					End If

					DisplayParkRadius()

					' Programmatic fills do not set the flag, because each Edited handler tests
					' Focused. This clears any earlier edit now that fresh values are shown.
					bAircraftDataChanged = False

					sPath_Image = AircraftCfg.GetImageFilePath(tbFolder.Text, listAircraftCfg, sTitle)
				Else
					sPath_Image = ""
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Derives the park radius from tbSize. For FSX, the wing span in feet becomes Fix(span / 6.56)
	''' + 1 metres, so 100 ft gives Fix(15.24) + 1 = 16, shown as "16.00". The feet option
	''' multiplies by 3.28, so the same case shows "52.48". Zero or non-numeric sizes leave the box
	''' empty.
	''' </summary>
	Private Sub DisplayParkRadius()
		Dim nRadius As Double

		nRadius = Val(tbSize.Text)
		If nRadius > 0 Then
			If rbFSX.Checked Then
				nRadius = Fix(nRadius / 6.56) + 1
			End If
			If rbFt.Checked Then
				nRadius = nRadius * 3.28
			End If
			tbParkRadius.Text = Format(nRadius, "#.00")
		Else
			tbParkRadius.Text = ""
		End If
	End Sub

	Private Sub rbVer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFS9.Click, rbFSX.Click

		' Click also fires on an already checked button, so only the sender that is now checked
		' counts. Clearing the folder makes GetAircraftData search again by title under the new
		' version.
		If (sender Is rbFS9 And rbFS9.Checked) Or (sender Is rbFSX And rbFSX.Checked) Then
			If rbFS9.Checked Then
				sVer = "FS9"
			ElseIf rbFSX.Checked Then
				sVer = "FSX"
			End If
			tbFolder.Text = ""
			GetAircraftData()
		End If

	End Sub

	Private Sub rbPark_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbM.CheckedChanged, rbFt.CheckedChanged
		DisplayParkRadius()
	End Sub

	Private Sub btnUseAC_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUseAC.Click
		' Copies the configuration file's cruise speed into the list speed, and proposes a
		' reference number first if none is set.
		If tbRefNo.Text = "" Then tbRefNo.Text = listAC.GetNextACRefNo.ToString
		tbCruiseSpeed_List.Text = tbCruiseSpeed.Text
		EnableButtons()
	End Sub

	Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

		' TreeView is configured through shared fields, so Initialize must come first to clear
		' settings left by other callers. IsAircraftFolder limits which folders can be chosen, and
		' only the first selection is used.
		If CheckForChanges() Then
			TreeView.Initialize()
			TreeView.bTree_Path = True
			TreeView.sTitle = "Select Aircraft Folder"
			TreeView.sInstructions = "Double-click on the aircraft folder of interest"
			TreeView.bExitOnDblClick = True
			TreeView.sOpenAtPath = Common.sLastAIFolder
			TreeView.bFolders = True
			TreeView.pQualify_Dir = AddressOf AircraftCfg.IsAircraftFolder
			TreeView.ShowTree()

			If TreeView.listSelected.Count > 0 Then
				tbFolder.Text = TreeView.listSelected(0)
				GetAircraftData()
			End If
		End If

	End Sub

	Private Sub tbFolder_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFolder.LostFocus
		' Reloads on every focus loss. CheckForChanges can refuse the reload when the user cancels
		' the save prompt.
		GetAircraftData()
	End Sub

	Private Sub cbAircraft_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.SelectedIndexChanged
		' Redisplays only when the title really changed. GetAircraftData both sets SelectedIndex
		' and calls DisplayAircraftData, so without this test the same title could be displayed
		' twice.
		If sLastSelectedTitle <> SelectedTitle() Then
			sLastSelectedTitle = SelectedTitle()
			DisplayAircraftData()
			EnableButtons()
		End If
	End Sub

	Private Sub cbAircraft_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.TextChanged
		' Only typing in the focused box over a listed title marks that title as renamed. Selecting
		' from the list does not. SelectedIndex is not asked: Mono sets it to -1 at the first key.
		If cbAircraft.Focused And cbAircraft.FindStringExact(sLastSelectedTitle) <> -1 Then
			If cbAircraft.FindStringExact(cbAircraft.Text) = -1 Then
				bAircraftTitleChanged = True
			End If
		End If
	End Sub

	Private Sub cbAircraft_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.LostFocus
		Dim iSelected As Integer
		Dim sSelected As String

		If bAircraftTitleChanged Then

			sSelected = sLastSelectedTitle

			If sSelected <> "" Then
				iSelected = cbAircraft.FindStringExact(sSelected)
				' Renames the item in place at the old title's position. sLastSelectedTitle
				' follows the new text, so later saves look the title up by its new name.
				cbAircraft.Items(iSelected) = cbAircraft.Text
				sLastSelectedTitle = cbAircraft.Text
				' The rename is only made in listAircraftCfg here. Setting bAircraftDataChanged
				' makes CheckForChanges offer to write the file later.
				If AircraftCfg.SaveAIDataItem(listAircraftCfg, sSelected, "title", cbAircraft.Text, True) Then
					bAircraftDataChanged = True
					bAircraftTitleChanged = False
				End If
			Else
				MsgBox("No aircraft title selected.  Change cannot be saved")
			End If
		End If

	End Sub

	Private Sub tbRef_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbRefNo.LostFocus
		' Only warns. SaveBtn_Click checks the value again and refuses a non-numeric one.
		If tbRefNo.Text <> "" And Not IsNumeric(tbRefNo.Text) Then
			MsgBox("Please enter just the numeric portion of the ""AC#.."" reference number")
		End If
	End Sub

	Private Sub tb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbRefNo.TextChanged
		bCruiseSpeedChanged = True
		EnableButtons()
	End Sub

	Private Sub tbCruise_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbCruiseSpeed_List.LostFocus
		If tbCruiseSpeed_List.Text <> "" And Not IsNumeric(tbCruiseSpeed_List.Text) Then
			MsgBox("Please enter just the numeric portion of the aircraft cruising speed (in knots)")
		End If
	End Sub

	Public Sub cbAC_Dropdown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.DropDown
		' Undoes the red prompt colour set when no title matched.
		cbAircraft.ForeColor = Color.Black

	End Sub

	Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToList.Click
		Dim iResult As Integer
		Dim sTitle, sMsg As String
		Dim sMsgArray(0) As String

		sMsgArray(0) = ""
		sMsg = ""

		If Not IsNumeric(tbRefNo.Text) Then
			MsgBox("The value of ""AC#"" is still invalid.")
			Exit Sub
		End If

		If Not IsNumeric(tbCruiseSpeed_List.Text) Then
			MsgBox("The value of ""Cruise Speed"" is invalid.")
			Exit Sub
		End If

		sTitle = SelectedTitle()

		' MakeACListItem returns -1 when the entry is rejected, and sMsg may carry either a note
		' or the reason. For a new entry, iSelect is -1.
		iResult = listAC.MakeACListItem( _
			listAC_Main, MakeInt(tbRefNo.Text, "*"), _
			MakeInt(tbCruiseSpeed_List.Text, "*"), _
			sTitle, tbFolder.Text, iSelect, sMsg, False, True)

		If iResult <> -1 Then
			If sMsg <> "" Then
				MsgBox("Please note: " & sMsg)
			End If
			' In modify mode the list entry is already saved. When the reference number changed,
			' the user may have flight plans that use the old AC# moved to the new one before the
			' form closes.
			FPEditor.ACListChanged(1, True, -2)
			If bModify Then
				If nRefNo_Old > 0 And CUInt(Val(tbRefNo.Text)) <> nRefNo_Old Then
					If MsgBox("Would you like all flight plan references to AC#" & nRefNo_Old.ToString & " to be changed to AC#" _
					  & tbRefNo.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
						ListFP.SwapFPACRefNo(listFP_Main, nRefNo_Old, CInt(Val(tbRefNo.Text)), True, False)
					End If
				End If
				Me.Close()
			Else
				' Add mode keeps the form open and proposes the next free number for another
				' entry.
				tbRefNo.Text = listAC.GetNextACRefNo.ToString
			End If
		ElseIf sMsg <> "" Then
			MsgBox(sMsg)
		Else
			' A rejection with no message resets the combo to the red prompt so another title must
			' be chosen.
			cbAircraft.SelectedIndex = -1
			cbAircraft.ForeColor = Color.Red
			cbAircraft.Text = SELECT_MESSAGE
		End If

		EnableButtons()

	End Sub

	''' <summary>
	''' Runs on double-click despite its name. The item is appended unless the upper-cased box text
	''' already contains it as a substring, and a comma separator is added only when needed. With
	''' "GATE", choosing "RAMP" gives "GATE, RAMP", while "GATE," gives "GATE,RAMP".
	''' </summary>
	Private Sub lbParkingTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbParkingTypes.DoubleClick
		Dim sParkingType As String

		sParkingType = lbParkingTypes.SelectedItem.ToString
		If Not tbParkingTypes.Text.ToUpper.Contains(sParkingType) Then
			If tbParkingTypes.Text <> "" AndAlso Not tbParkingTypes.Text.TrimEnd.EndsWith(",") Then
				tbParkingTypes.Text &= ", "
			End If
			tbParkingTypes.Text &= lbParkingTypes.SelectedItem.ToString
			tbParkingTypes.Focus()
		End If

	End Sub
	Private Sub tbParkingTypes_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbParkingTypes.Click
		lbParkingTypes.Visible = True
	End Sub

	Private Sub tbParkingTypes_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbParkingTypes.LostFocus
		' The list stays visible when focus moves into it, so a double-click on the list can still
		' reach it.
		If Not lbParkingTypes.Focused Then lbParkingTypes.Visible = False
	End Sub

	Private Sub tbTailNo_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbTailNo.TextChanged
		' The Focused test tells typing apart from the fills in DisplayAircraftData, so only user
		' edits mark the data dirty.
		If tbTailNo.Focused Then bAircraftDataChanged = True
	End Sub
	Private Sub tbCruiseSpeed_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbCruiseSpeed.TextChanged
		If tbCruiseSpeed.Focused Then bAircraftDataChanged = True
	End Sub
	Private Sub tbAirline_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbAirline.TextChanged
		If tbAirline.Focused Then bAircraftDataChanged = True
	End Sub
	Private Sub tbATCModel_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbATCModel.TextChanged
		If tbATCModel.Focused Then bAircraftDataChanged = True
	End Sub
	Private Sub tbATCType_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbATCType.TextChanged
		If tbATCType.Focused Then bAircraftDataChanged = True
	End Sub

	Private Sub tbParkingTypes_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbParkingTypes.TextChanged
		' Text appended by the list double-click arrives while the list has focus, so that counts
		' as an edit too.
		If tbParkingTypes.Focused Or lbParkingTypes.Focused Then bAircraftDataChanged = True
	End Sub

	Private Sub tbParkingCodes_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbParkingCodes.TextChanged
		If tbParkingCodes.Focused Then bAircraftDataChanged = True
	End Sub
	Private Sub tbSize_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize.TextChanged
		If tbSize.Focused Then
			bAircraftDataChanged = True
			' Tracked separately so that CheckForChanges still prompts for a size edit.
			bAircraftSizeChanged = True
		End If
	End Sub
	Private Sub tbParkRadius_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbParkRadius.TextChanged
		If tbParkRadius.Focused Then bAircraftDataChanged = True
	End Sub
	Private Sub chkHeavy_Edited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHeavy.CheckedChanged
		If chkHeavy.Focused Then bAircraftDataChanged = True
	End Sub

	Private Sub tbSize_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize.LostFocus
		DisplayParkRadius()
	End Sub

	Private Sub btnSaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToFile.Click
		SaveAircraftData()
	End Sub

	Private Function CheckForChanges() As Boolean
		Dim iResult As MsgBoxResult

		' Returns True when nothing is loaded or nothing is pending, and when the user says Yes
		' and the save succeeds. No clears the flags and Cancel leaves them. Both return the
		' Boolean default False, so the caller stops, and after No the next call passes.
		If listAircraftCfg.Count > 0 Then
			If bAircraftDataChanged OrElse bAircraftTitleChanged OrElse bAircraftSizeChanged Then
				iResult = MsgBox("You have edited the aircraft data. Do you wish to save the changes?", _
				  vbYesNoCancel)
				Select Case iResult
					Case MsgBoxResult.Yes
						Return SaveAircraftData()
					Case MsgBoxResult.No
						bAircraftDataChanged = False
						bAircraftTitleChanged = False
						bAircraftSizeChanged = False
				End Select
				Exit Function
			End If
		End If

		Return True
	End Function

	Private Function SaveAircraftData() As Boolean
		Dim bFound As Boolean = False
		Dim nSize As Integer = MakeInt(tbSize.Text, "*")
		Dim sMsg As String

		' Validation stops at the first failing test. For FS9 the radius must also be 255 or less,
		' so a size of 300 is rejected with the 255 m message before anything is written.
		If Val(tbCruiseSpeed.Text) <= 0 Then
			sMsg = "Cruise Speed must be a positive number"
		ElseIf nSize <= 0 Then
			sMsg = "Aircraft wingspan/radius must be a positive number"
		ElseIf rbFS9.Checked And nSize > 255 Then
			sMsg = "Aircraft radius is limited to 255 m."
		Else

			sMsg = """aircraft.cfg""/""sim.cfg"" "

			Dim sTitle As String = sLastSelectedTitle
			If sTitle <> "" Then
				' Each write is made to listAircraftCfg in order with AndAlso, so the first
				' failure skips the rest. Nothing reaches the disk until SaveAircraftCfg succeeds.
				If AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_id", tbTailNo.Text, True) AndAlso _
				 AircraftCfg.SaveAircraftCfgItem(listAircraftCfg, "[reference speeds]", "cruise_speed", tbCruiseSpeed.Text) Then
					' The final arguments are the flags captured in DisplayAircraftData when this data
					' was displayed, and raised by each successful Update since.
					If AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_heavy", IIf(chkHeavy.Checked, "1", "0").ToString, bHeavy) AndAlso _
					  AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_airline", tbAirline.Text, bAirline) AndAlso _
					  AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_parking_types", tbParkingTypes.Text, bParkingTypes) AndAlso _
					  AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_parking_codes", tbParkingCodes.Text, bParkingCodes) AndAlso _
					  AircraftCfg.SaveAircraftCfgItem(listAircraftCfg, "[general]", "atc_model", tbATCModel.Text) AndAlso _
					  AircraftCfg.SaveAircraftCfgItem(listAircraftCfg, "[general]", "atc_type", tbATCType.Text) Then
						' The size goes to wing_span for FSX or to the model radius for FS9. The
						' branches are empty because the test itself does the write, and with
						' neither version checked, or on a failed write, control goes to FAILED.
						If rbFSX.Checked AndAlso AircraftCfg.SaveAircraftCfgItem(listAircraftCfg, "[airplane_geometry]", "wing_span", tbSize.Text) Then
						ElseIf rbFS9.Checked AndAlso AircraftCfg.SaveModelRadius(tbFolder.Text, listAircraftCfg, sTitle, nSize) Then
						Else
							GoTo FAILED
						End If
						' Only a successful disk write clears the dirty flags and returns True.
						' Every other path ends with the Boolean default False.
						If AircraftCfg.SaveAircraftCfg(tbFolder.Text, listAircraftCfg) Then
							' An item this Update wrote counts as there before for the next one.
							bHeavy = bHeavy Or chkHeavy.Checked
							bAirline = bAirline Or tbAirline.Text <> ""
							bParkingTypes = bParkingTypes Or tbParkingTypes.Text <> ""
							bParkingCodes = bParkingCodes Or tbParkingCodes.Text <> ""
							bAircraftDataChanged = False
							bAircraftSizeChanged = False
							MessageBox_NonModal.MsgBox_NonModal("The ""aircraft.cfg""/""sim.cfg"" file has been updated.", 0, 2000, False)
							sMsg = ""
							Return True
						End If
					End If
				End If
FAILED:
				sMsg &= "An unexpected error was encountered during the update of " & sMsg
			Else
				sMsg = "No AI title selected"
			End If
		End If

		If sMsg <> "" Then MsgBox(sMsg & ".")

	End Function

	Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' The prompt runs before bClosing is set. After that, DisplayAircraftData ignores any
		' further events.
		CheckForChanges()
		bClosing = True
	End Sub

	Private Sub btnImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImage.Click
		' btnImage is enabled only when DisplayAircraftData found an image path, so sPath_Image is
		' not empty when this runs from the button.
		Dim proc As New Process

		proc.StartInfo.FileName = sPath_Image
		proc.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
		proc.Start()

	End Sub


End Class

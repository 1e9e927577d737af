''' <summary>
''' The FP Editor (open, close and reopen; a plan built leg by leg; text edit; find and
''' replace) and the flight-plan list tools of its and the Main Panel's Flight Plans menu (validate,
''' convert for FSX, subset, arrivals/departures timetable, per-plan timetable, ETA/ETD adjustment,
''' summer time, day encoding, activity levels), on tests/Data/editor (4 plans, 10 legs):
'''   1 AC#1 G-BNLA 24Hr: EGLL 10:00 - KJFK 17:30, KJFK 22:00 - EGLL 05:00
'''   2 AC#2 D-AIPA 24Hr: EDDF 06:00 - EGLL 07:20, EGLL 07:30 - EDDF 08:45
'''   3 AC#2 D-AIPB Week: Mon EDDF-LFPG-EDDF, Wed EDDF-EHAM-EDDF
'''   4 AC#2 D-AIPC 24Hr: EDDF 12:00 - ORBS 17:00, ORBS 19:00 - EDDF 23:50
''' Times are minutes after 00:00 UTC (Sunday 00:00 for weekly plans).
''' </summary>
Public Class FPEditorTests

    Private Shared ReadOnly Click As New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0)

    ''' <summary>Fresh lists and settings, FS9 stand-in as target, the editor set loaded as Main loads it.</summary>
    Private Shared Sub Start()
        TestHome.Prepare()
        TestHome.Stubs()
        If FPEditor.frmFPEditor IsNot Nothing Then FPEditor.frmFPEditor.Dispose()
        FPEditor.frmFPEditor = Nothing
        Common.sBaseFolder_FS9 = Common.sPath_FS9
        Common.bStartup = False
        Common.bAbort = False
        Common.bSuppressWarnings = False
        Common.bCompileRaw = False
        Common.bFSX_Airports = False
        Common.bUseIATA = False
        Common.bUseLocalTime = False
        Common.bUseSummerTime = False
        Common.bShowAP_Name = False
        Common.bShowAP_City = False
        Common.sTimeZone = Common.UTC_STRING
        Common.nTimeZoneOffset = 0
        Common.nSit_Minimum = 5
        Common.nETDPreset = 20
        Common.currentFP = Nothing
        Common.listLG_Main.Clear()
        Common.listLG_DpyCtrl.Clear()
        Common.listFP_Main.Clear()
        Common.listAC_Main.Clear()
        Common.listAP_Main.Clear()
        Common.listCfg.Clear()
        Common.sLastFileLoaded = ""
        Common.listTimeZones.Clear()
        Utilities.ReadTextFile_List(Path.Combine(TestHome.SP, "Timezones.txt"), Common.listTimeZones)
        Common.SelectFSVersion(True, False)
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "aifp-editor-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        For Each sFile As String In Directory.GetFiles(Path.Combine(TestHome.Repo, "tests", "Data", "editor"))
            File.Copy(sFile, Path.Combine(sDir, Path.GetFileName(sFile)))
        Next
        Assert.Empty(Answering(Sub() Assert.True(File_Handling.LoadMainFile(Path.Combine(sDir, "Flightplans_EditorTest.txt")))))
        Common.bFPListChanged = False
        Common.bACListChanged = False
        Common.bLGListChanged = False
    End Sub

    ''' <summary>
    ''' Runs act while two form timers work the dialogs it opens: one answers each message box
    ''' (answer(text), default Yes or OK) and the InputBox (with sInput); the other runs stepForm once
    ''' on each other new form. Returns the message box texts.
    ''' </summary>
    Private Shared Function Answering(ByVal act As Action, Optional ByVal answer As Func(Of String, Windows.Forms.DialogResult) = Nothing,
                                      Optional ByVal stepForm As Action(Of Windows.Forms.Form) = Nothing, Optional ByVal sInput As String = Nothing) As List(Of String)
        Dim listText As New List(Of String)
        Dim listSeen As New List(Of Windows.Forms.Form)
        Dim exStep As Exception = Nothing
        Using tmrBox As New Windows.Forms.Timer With {.Interval = 50}, tmrStep As New Windows.Forms.Timer With {.Interval = 80}
            AddHandler tmrBox.Tick, Sub()
                                        For Each frm As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                            If frm.GetType.Name = "MessageBoxForm" Then
                                                Dim s As String = BoxText(frm)
                                                listText.Add(s)
                                                Dim r As Windows.Forms.DialogResult = If(answer Is Nothing, Windows.Forms.DialogResult.None, answer(s))
                                                If r = Windows.Forms.DialogResult.None Then
                                                    r = If(frm.Controls.OfType(Of Windows.Forms.Button).Any(Function(b) b.Text.Replace("&", "") = "Yes"), Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK)
                                                End If
                                                frm.DialogResult = r
                                            ElseIf frm.GetType Is GetType(Windows.Forms.Form) AndAlso sInput IsNot Nothing Then
                                                frm.Controls.OfType(Of Windows.Forms.TextBox).Single.Text = sInput
                                                frm.DialogResult = Windows.Forms.DialogResult.OK
                                            End If
                                        Next
                                    End Sub
            AddHandler tmrStep.Tick, Sub()
                                         For Each frm As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                             If stepForm IsNot Nothing AndAlso frm.GetType.Name <> "MessageBoxForm" AndAlso frm.GetType IsNot GetType(Windows.Forms.Form) _
                                                     AndAlso Not listSeen.Contains(frm) Then
                                                 listSeen.Add(frm)
                                                 Try
                                                     stepForm(frm)
                                                 Catch ex As Exception
                                                     exStep = ex
                                                     frm.Close()
                                                 End Try
                                             End If
                                         Next
                                     End Sub
            tmrBox.Start()
            tmrStep.Start()
            act()
        End Using
        If exStep IsNot Nothing Then Throw New Exception("Step on a dialog failed", exStep)
        Return listText
    End Function

    ''' <summary>Calls an editor handler that only a mouse event or focus change reaches.</summary>
    Private Shared Sub Raise(ByVal o As Object, ByVal sHandler As String, ByVal sender As Object, ByVal e As EventArgs)
        o.GetType.GetMethod(sHandler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(o, {sender, e})
    End Sub

    Private Shared Function Editor() As FPEditor
        If FPEditor.frmFPEditor Is Nothing Then FPEditor.Open(-1)
        Return FPEditor.frmFPEditor
    End Function

    Private Shared Function Plan(ByVal sReg As String) As ListFP.FPListItem
        Return Common.listFP_Main.Single(Function(f) f.ACReg = sReg)
    End Function

    ''' <summary>Departure, arrival, destination of each leg: "420-497 EGLL".</summary>
    Private Shared Function Legs(ByVal fp As ListFP.FPListItem) As String()
        Return fp.Legs.Select(Function(l) l.DepTime & "-" & l.ArrTime & " " & l.Dest_ICAO).ToArray
    End Function

    Private Shared Sub CloseEditor()
        Common.bFPListChanged = False
        Common.bACListChanged = False
        Common.bLGListChanged = False
        If FPEditor.frmFPEditor IsNot Nothing Then FPEditor.frmFPEditor.Close()
    End Sub

    ''' <summary>
    ''' Open builds the editor from the loaded lists and the settings Main read (IATA,
    ''' summer time, time zone from Timezones.txt), loads the plan asked for, attaches the context
    ''' menus; closing asks about unsaved changes, and a later Open makes a new editor.
    ''' </summary>
    <Fact>
    Public Sub EditorOpensOnListsSettingsAndPlanAndReopensAfterClose()
        Start()
        Dim sIni As String = Path.Combine(TestHome.SP, "AIFP.ini")
        Dim sIniBefore As String = If(File.Exists(sIni), File.ReadAllText(sIni), Nothing)
        Try
            Common.bUseIATA = True
            Common.bUseSummerTime = True
            Common.sTimeZone = "UTC+1 Paris, Frankfurt, Amsterdam, Madrid, Rome"
            FPEditor.Open(1)
            Dim f As FPEditor = FPEditor.frmFPEditor
            Assert.True(f.Visible)
            Assert.Equal(4, f.lbFP.Items.Count)
            Assert.Equal(2, f.cbAC.Items.Count)
            Assert.Equal(6, f.lbAP.Items.Count)
            Assert.True(f.chkUseIATA.Checked)
            Assert.True(f.rbSumTime.Checked)
            Assert.False(f.chkLocalTime.Checked)
            Assert.Equal(7, f.cbTimeZone.Items.Count)
            Assert.Equal(Common.sTimeZone, f.cbTimeZone.Text)
            Assert.Equal(60, Common.nTimeZoneOffset)
            Assert.Same(f.cmnuFP, f.lbFP.ContextMenuStrip)
            Assert.Same(f.cmnuAC, f.cbAC.ContextMenuStrip)
            Assert.Same(f.cmnuAP, f.lbAP.ContextMenuStrip)
            Assert.Equal(Windows.Forms.DrawMode.OwnerDrawFixed, f.lbFP.DrawMode)
            ' Plan 2 is in the leg editor, shown in the UTC+1 zone.
            Assert.Equal(1, f.lbFP.SelectedIndex)
            Assert.Equal("D-AIPA", f.tbTailNumber.Text)
            Assert.Equal(2, Common.listLG_Main.Count)
            Assert.Equal("07:00", f.tbDepTime.Text)
            Assert.Equal("LHR", f.tbDest.Text)

            ' Unsaved changes: "No" keeps the editor open.
            Common.bFPListChanged = True
            Dim listText As List(Of String) = Answering(Sub() f.Close(), Function(s) Windows.Forms.DialogResult.No)
            Assert.Contains("You have changes that have not been saved.  Close anyway?", listText)
            Assert.Same(f, FPEditor.frmFPEditor)
            Assert.False(f.IsDisposed)

            Answering(Sub() f.Close(), Function(s) Windows.Forms.DialogResult.Yes)
            Assert.Null(FPEditor.frmFPEditor)
            Assert.True(f.IsDisposed)
            Assert.False(Common.bFPListChanged)

            FPEditor.Open(-1)
            Assert.NotSame(f, FPEditor.frmFPEditor)
            Assert.Equal(4, FPEditor.frmFPEditor.lbFP.Items.Count)
            Assert.Equal(-1, FPEditor.frmFPEditor.lbFP.SelectedIndex)
            Assert.Empty(Common.listLG_Main)
            CloseEditor()
            Assert.Null(FPEditor.frmFPEditor)
        Finally
            If sIniBefore Is Nothing Then File.Delete(sIni) Else File.WriteAllText(sIni, sIniBefore)
        End Try
    End Sub

    ''' <summary>
    ''' "Start New FP", aircraft, level, 24hr, IFR, two legs typed and saved with "Save Edits"
    ''' and "Add Leg", then "Add FP To List": the plan is added and validates; ETAs are worked out from
    ''' the A320's 447 kts (EGLL-EDDF 353 nm, 1:17).
    ''' </summary>
    <Fact>
    Public Sub PlanBuiltLegByLegIsAddedToListAndValidates()
        Start()
        Dim f As FPEditor = Editor()
        Dim listText As List(Of String) = Answering(
            Sub()
                f.btnFPNew.PerformClick()
                f.cbAC.SelectedIndex = 1
                ' The aircraft's default registration, from its aircraft.cfg atc_id.
                Assert.Equal("D-AIPA", f.tbTailNumber.Text)
                f.rb24Hr.Checked = True
                Raise(f, "rbRepeat_CheckedChanged", f.rb24Hr, Click)
                f.rbIFR.Checked = True
                Raise(f, "rbFPType_MouseClick", f.rbIFR, Click)
                f.tbLevel.Text = "60"
                For Each leg As String() In {New String() {"100", "EGLL", "07:00", "EDDF"}, New String() {"101", "", "09:00", "EGLL"}}
                    If leg(0) = "101" Then
                        f.btnLegAdd.PerformClick()
                        Assert.Equal("EDDF", f.tbOrig.Text)
                    Else
                        f.tbOrig.Text = leg(1)
                    End If
                    f.rbF.Checked = True
                    Raise(f, "rbATC_CheckChanged", f.rbF, Click)
                    f.tbFN.Text = leg(0)
                    f.tbDepTime.Text = leg(2)
                    If leg(0) = "101" Then
                        ' "EG?" lists the airports whose code starts so; a double-click picks one.
                        f.tbDest.Text = "EG?"
                        Assert.True(f.lbCity.Visible)
                        Assert.Equal(2, f.lbCity.Items.Count)
                        f.lbCity.SelectedIndex = 1
                        GetType(Windows.Forms.Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.lbCity, {EventArgs.Empty})
                    Else
                        f.tbDest.Text = leg(3)
                    End If
                    Assert.Equal(leg(3), f.tbDest.Text)
                    f.tbAlt.Text = "330"
                    ' Leaving the destination box works out distance, duration and ETA.
                    f.tbDest.Focus()
                    Windows.Forms.Application.DoEvents()
                    f.tbAlt.Focus()
                    Windows.Forms.Application.DoEvents()
                    Assert.Equal("353", f.tbDist.Text)
                    Assert.Equal("1:17", f.tbDuration.Text)
                    Assert.True(f.btnLegSave.Enabled)
                    f.btnLegSave.PerformClick()
                    ' Any later edit of a leg box enables "Save Edits" again.
                    Assert.False(f.btnLegSave.Enabled)
                    f.tbAlt.Text = "330 "
                    Assert.True(f.btnLegSave.Enabled)
                    f.tbAlt.Text = "330"
                    f.btnLegSave.PerformClick()
                Next
                Assert.True(f.btnFPAdd.Enabled)
                f.btnFPAdd.PerformClick()
            End Sub)
        Assert.Empty(listText)
        Assert.Equal(5, Common.listFP_Main.Count)
        Dim fp As ListFP.FPListItem = Common.listFP_Main(4)
        Assert.Equal(2, fp.ACRefNo)
        Assert.Equal(60, fp.Level)
        Assert.Equal(1440, fp.Repeat)
        Assert.Equal(1, fp.IFR)
        Assert.Equal({"420-497 EDDF", "540-617 EGLL"}, Legs(fp))
        Assert.Equal({100, 101}, fp.Legs.Select(Function(l) l.FN).ToArray)
        Assert.True(Common.ValidateFP(fp, Common.listAC_Main, Common.listAP_Main, Common.FSVER_FS9, 5, New List(Of String), Nothing, Nothing, True, False))
        Assert.True(Common.bFPListChanged)

        ' A double-click on plan 2 in the Flight Plan List loads it into the leg editor.
        Dim rItem As Drawing.Rectangle = f.lbFP.GetItemRectangle(1)
        Dim eMouse As New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 2, rItem.X + 5, rItem.Y + 2, 0)
        For Each sOn As String In {"OnMouseMove", "OnMouseDoubleClick"}
            GetType(Windows.Forms.Control).GetMethod(sOn, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.lbFP, {eMouse})
        Next
        Assert.Same(Common.listFP_Main(1), Common.currentFP)
        Assert.Equal(2, f.lbLegs.Items.Count)
        Assert.Equal("06:00", f.tbDepTime.Text)
        CloseEditor()
    End Sub

    ''' <summary>
    ''' Leaving a plan with edits: asked to save them ("Yes"), the saved legs and the leg still
    ''' in the edit boxes go into the plan in the list.
    ''' </summary>
    <Fact>
    Public Sub SaveCurrentChangesKeepsSavedAndPendingLegEdits()
        Start()
        FPEditor.Open(1)
        Dim f As FPEditor = FPEditor.frmFPEditor
        f.tbFN.Text = "402"
        f.btnLegSave.PerformClick()
        ' A double-click on leg 2 puts it in the edit boxes.
        Dim rItem As Drawing.Rectangle = f.lbLegs.GetItemRectangle(1)
        Dim eMouse As New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 2, rItem.X + 5, rItem.Y + 2, 0)
        For Each sOn As String In {"OnMouseDown", "OnMouseDoubleClick"}
            GetType(Windows.Forms.Control).GetMethod(sOn, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.lbLegs, {eMouse})
        Next
        Assert.Equal("401", f.tbFN.Text)
        f.tbFN.Text = "403"
        Assert.True(f.btnLegSave.Enabled)
        Dim listText As List(Of String) = Answering(Sub() Assert.True(f.SaveCurrentChanges(True, False)), Function(s) Windows.Forms.DialogResult.Yes)
        Assert.Equal({"In order to perform this function, AI Flight Planner must re-load the currently-selected flight plan into the editor.  However, changes have been made to the version currently in the editor.  Do you wish to save those changes?"}, listText)
        Assert.Equal({402, 403}, Common.listFP_Main(1).Legs.Select(Function(l) l.FN).ToArray)
        ' Leg 1 keeps its ETA (80 min, not the 77 of the cruise speed: typed by the user); leg 2's
        ' 75 min was within 2 min of it, so the saved leg takes the cruise-speed ETA.
        Assert.Equal({"360-440 EGLL", "450-527 EDDF"}, Legs(Common.listFP_Main(1)))
        CloseEditor()
    End Sub

    ''' <summary>
    ''' Deleting a leg: a consolidated Leg List row stands for the leg on each of its days,
    ''' and Delete removes it from every one of them.
    ''' </summary>
    <Fact>
    Public Sub DeletingAConsolidatedRowRemovesTheLegOnEachDay()
        Start()
        Dim fp As New ListFP.FPListItem
        File_Handling.FPListItemFromFileLine("AC#2,D-AIPX,50%,Week,IFR,1/07:00,1/08:10,330,F,0410,LFPG,1/09:00,1/10:10,330,F,0411,EDDF," &
                                             "3/07:01,3/08:10,330,F,0410,LFPG,3/09:00,3/10:10,330,F,0411,EDDF", New List(Of String), fp, Common.listAC_Main, Common.listAP_Main)
        Common.listFP_Main.Add(fp)
        FPEditor.Open(4)
        Dim f As FPEditor = FPEditor.frmFPEditor
        f.chkConsolidate.Checked = True
        Raise(f, "chkConsolidate_Checked", f.chkConsolidate, Click)
        Assert.Equal(2, f.lbLegs.Items.Count)
        f.lbLegs.SelectedIndex = 0
        Assert.Single(Answering(Sub() f.btnLegDelete.PerformClick()))
        Assert.Equal({"EDDF", "EDDF"}, Common.listLG_Main.Select(Function(l) l.Dest_ICAO).ToArray)
        CloseEditor()
    End Sub

    ''' <summary>
    ''' "Selected FP to Text Editor" and "Replace" put the edited plan in place of plan 4,
    ''' typed on one line or several; a plan with a warning is stored only when the user says to save
    ''' anyway.
    ''' </summary>
    <Fact>
    Public Sub TextEditorReplacesThePlan()
        Start()
        Dim f As FPEditor = Editor()
        f.lbFP.ClearSelected()
        f.lbFP.SelectedIndex = 3
        Dim sNew As String = "AC#2,D-AIPC,20%,24Hr,IFR,12:00,17:00,330,F,0420,ORBS,13:00,18:00,330,F,0421,EDDF"
        Dim listText As List(Of String) = Answering(Sub() f.OpenFPTextEditor(), Function(s) Windows.Forms.DialogResult.No,
            Sub(frm)
                Dim te As FPTextEditor = TryCast(frm, FPTextEditor)
                If te Is Nothing Then Return
                Assert.StartsWith("AC#2,D-AIPC,20%,24Hr,IFR" & vbCrLf & "(1)" & vbTab & "12:00,17:00,330,F,0420,ORBS", te.tbEdit.Text)
                te.tbEdit.Text = sNew
                te.btnReplace.PerformClick()
                te.Close()
            End Sub)
        Assert.Single(listText)
        Assert.Contains("Leg 02: Departure scheduled before or very close to arrival time of previous leg", listText(0))
        Assert.Equal({"720-1020 ORBS", "1140-1430 EDDF"}, Legs(Common.listFP_Main(3)))

        ' Typed as three lines: Enter gives LF in Mono's TextBox, CRLF on Windows.
        listText = Answering(Sub() f.OpenFPTextEditor(), Function(s) Windows.Forms.DialogResult.Yes,
            Sub(frm)
                Dim te As FPTextEditor = TryCast(frm, FPTextEditor)
                If te Is Nothing Then Return
                te.tbEdit.Text = sNew.Replace(",12:00", vbLf & "12:00").Replace(",13:00", vbLf & "13:00")
                te.btnReplace.PerformClick()
                te.Close()
            End Sub)
        Assert.Contains("Leg 02: Departure scheduled before", Assert.Single(listText))
        Assert.Equal(4, Common.listFP_Main.Count)
        Assert.Equal({"720-1020 ORBS", "780-1080 EDDF"}, Legs(Common.listFP_Main(3)))

        ' "Add" with a comment line after the plan stores the comment as an item of its own.
        Answering(Sub() f.OpenFPTextEditor(), Function(s) Windows.Forms.DialogResult.Yes,
            Sub(frm)
                Dim te As FPTextEditor = TryCast(frm, FPTextEditor)
                If te Is Nothing Then Return
                te.tbEdit.Text = sNew & vbLf & "// D-AIPC from May"
                te.btnAdd.PerformClick()
                te.Close()
            End Sub)
        Assert.Equal({"D-AIPC", "// D-AIPC from May"}, Common.listFP_Main.Skip(4).Select(Function(p) p.ACReg).ToArray)
        CloseEditor()
    End Sub

    ''' <summary>
    ''' Find/Replace "Altitude = 330" by 310 in the selected plans changes every matching leg
    ''' and only those; "All" selects the plans that match; a replacement that fails is not stored.
    ''' </summary>
    <Fact>
    Public Sub FindReplaceChangesMatchedFieldInSelectedPlans()
        Start()
        Dim f As FPEditor = Editor()
        f.mnuFP_FindReplace.PerformClick()
        Dim fr As FPFindReplace = Windows.Forms.Application.OpenForms.OfType(Of FPFindReplace).Single
        Try
            fr.cbField.SelectedIndex = 7
            Assert.Equal("Altitude", fr.cbField.Text)
            fr.tbFind.Text = "370"
            fr.btnFindAll.PerformClick()
            Assert.Equal({0}, f.lbFP.SelectedIndices.Cast(Of Integer).ToArray)

            f.lbFP.ClearSelected()
            f.lbFP.SetSelected(0, True)
            f.lbFP.SetSelected(1, True)
            f.lbFP.SetSelected(3, True)
            fr.tbFind.Text = "330"
            fr.tbReplace.Text = "310"
            Dim listText As List(Of String) = Answering(Sub() fr.btnReplace.PerformClick())
            Assert.Equal({"Please confirm all flight plan Altitude fields containing ""330"" are to be replaced with ""310"". (The changes cannot be undone.)"}, listText)
            ' A replacement that fails validation is reported and not made.
            f.lbFP.ClearSelected()
            f.lbFP.SetSelected(0, True)
            fr.cbField.SelectedIndex = 0
            fr.tbFind.Text = "AC#1"
            fr.tbReplace.Text = "AC#9"
            Assert.Contains("No replacement made", Assert.Single(Answering(Sub() fr.btnReplace.PerformClick())))
        Finally
            fr.Close()
        End Try
        Assert.Equal({350, 370}, Plan("G-BNLA").Legs.Select(Function(l) l.Alt).ToArray)
        Assert.Equal(1, Plan("G-BNLA").ACRefNo)
        Assert.Equal({310, 310}, Plan("D-AIPA").Legs.Select(Function(l) l.Alt).ToArray)
        Assert.True(Plan("D-AIPB").Legs.All(Function(l) l.Alt = 330))
        Assert.Equal({310, 310}, Plan("D-AIPC").Legs.Select(Function(l) l.Alt).ToArray)
        Assert.Equal({"360-440 EGLL", "450-525 EDDF"}, Legs(Plan("D-AIPA")))
        CloseEditor()
    End Sub

    ''' <summary>
    ''' The editor's "Validate" reports the plan whose departure comes before the previous
    ''' arrival, by its number in the list; a clean list validates without error.
    ''' </summary>
    <Fact>
    Public Sub ValidateReportsTheWrongPlan()
        Start()
        Dim f As FPEditor = Editor()
        Assert.Equal({"Flight Plan List validates without error."}, Answering(Sub() f.mnuFP_Validate.PerformClick()))
        Dim fp As New ListFP.FPListItem
        Assert.True(File_Handling.FPListItemFromFileLine("AC#2,D-AIPC,20%,24Hr,IFR,12:00,17:00,330,F,0420,ORBS,13:00,18:00,330,F,0421,EDDF",
                                                         New List(Of String), fp, Common.listAC_Main, Common.listAP_Main))
        Common.listFP_Main(3) = fp
        Dim listText As List(Of String) = Answering(Sub() f.mnuFP_Validate.PerformClick())
        Assert.Single(listText)
        Assert.Contains("Flight Plan 4:" & vbCrLf & "Leg 02: Departure scheduled before or very close to arrival time of previous leg", listText(0))
        Assert.DoesNotContain("Flight Plan 1", listText(0))
        CloseEditor()
    End Sub

    ''' <summary>"Convert Airports for FSX" replaces the FS9 airport ORBS by its FSX code ORBI, once.</summary>
    <Fact>
    Public Sub ConvertForFSXReplacesRenamedAirport()
        Start()
        Dim f As FPEditor = Editor()
        Dim listText As List(Of String) = Answering(Sub() f.mnuFP_Convert.PerformClick())
        Assert.Single(listText)
        Assert.Contains("LINE 4: " & vbCrLf & "Leg 01: FS9 airport ""ORBS"" replaced with ""ORBI""", listText(0))
        Assert.Equal({"720-1020 ORBI", "1140-1430 EDDF"}, Legs(Plan("D-AIPC")))
        Assert.Equal({"600-1050 KJFK", "1320-300 EGLL"}, Legs(Plan("G-BNLA")))
        Assert.True(Common.bFSX_Airports)
        Assert.Equal({"Flight Plan List converted for use with FSX without error."}, Answering(Sub() File_Handling.ConvertFPList9ToX(Common.listFP_Main, Common.listAC_Main, Common.listAP_Main)))
        CloseEditor()
    End Sub

    ''' <summary>
    ''' Subset on aircraft, inclusive, AC#1 only: the other plans go, and with "delete unused"
    ''' the A320 and the airports no plan uses go too.
    ''' </summary>
    <Fact>
    Public Sub SubsetKeepsOnlyPlansOfSelectedAircraft()
        Start()
        Dim f As FPEditor = Editor()
        Dim listText As List(Of String) = Answering(Sub() f.mnuFP_Subset.PerformClick(),
            Function(s) If(s.StartsWith("Delete comments"), Windows.Forms.DialogResult.No, Windows.Forms.DialogResult.None),
            Sub(frm)
                Dim ss As Subset = TryCast(frm, Subset)
                If ss Is Nothing Then Return
                ss.rbAC.Checked = True
                Assert.Equal(2, ss.lbSubset.Items.Count)
                ss.lbSubset.SelectedIndex = 0
                ss.rbInc.Checked = True
                ss.btnContinue.PerformClick()
            End Sub)
        Assert.Equal(3, listText.Count)
        Assert.Equal("Please confirm that only flight plans using aircraft reference numbers: 1 are to remain in the Flight Plan List.", listText(0))
        Assert.Equal(1, Common.listFP_Main.Count)
        Assert.Equal("G-BNLA", Common.listFP_Main(0).ACReg)
        Assert.Equal({1}, Common.listAC_Main.Select(Function(a) a.RefNo).ToArray)
        Assert.Equal({"EGLL", "KJFK"}, Common.listAP_Main.Select(Function(a) a.ICAO).OrderBy(Function(s) s).ToArray)
        Assert.Equal(1, f.lbFP.Items.Count)
        CloseEditor()
    End Sub

    ''' <summary>
    ''' The editor's "Time Table" lists each leg arriving at and departing from the chosen
    ''' airport, with its flight number and registration; the dump layout pads the airport name with
    ''' tabs (three at most). A day button filters the lists by day.
    ''' </summary>
    <Fact>
    Public Sub TimetableListsArrivalsAndDeparturesOfAirport()
        Start()
        Dim f As FPEditor = Editor()
        f.mnuFP_TimeTable.PerformClick()
        Dim ad As Arr_Dep = Windows.Forms.Application.OpenForms.OfType(Of Arr_Dep).Single
        Try
            ad.lbAirports.SelectedIndex = ad.lbAirports.Items.IndexOf("EGLL")
            Dim arr As String() = ad.lbArrivals.Items.Cast(Of Object).Select(Function(o) String.Join(" ", o.ToString.Split(vbTab).Take(4))).ToArray
            Dim dep As String() = ad.lbDepartures.Items.Cast(Of Object).Select(Function(o) String.Join(" ", o.ToString.Split(vbTab).Take(4))).ToArray
            Assert.Equal({"05:00 2 G-BNLA KJFK", "07:20 400 D-AIPA EDDF"}, arr)
            Assert.Equal({"07:30 401 D-AIPA EDDF", "10:00 1 G-BNLA KJFK"}, dep)
            ' The line "Dump to Notepad" writes for the KJFK arrival.
            Dim sItem As String = ad.lbArrivals.Items(0).ToString
            Dim sLine As String = Nothing
            ' A padding loop that never ends is cut off after 20 s.
            Dim thTest As Threading.Thread = Threading.Thread.CurrentThread
            Using evDone As New Threading.ManualResetEvent(False)
                Dim thWatch As New Threading.Thread(Sub() If Not evDone.WaitOne(20000) Then thTest.Abort())
                thWatch.Start()
                Try
                    sLine = CStr(GetType(Arr_Dep).GetMethod("FormatItem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ad, {sItem}))
                Catch ex As Exception When (thTest.ThreadState And Threading.ThreadState.AbortRequested) <> 0
                    Threading.Thread.ResetAbort()
                End Try
                evDone.Set()
                thWatch.Join()
            End Using
            Assert.NotNull(sLine)
            Assert.StartsWith("05:00" & vbTab & "2" & vbTab, sLine)
            Assert.DoesNotContain(vbTab & vbTab & vbTab & vbTab, sLine)
            ad.lbAirports.SelectedIndex = ad.lbAirports.Items.IndexOf("EHAM")
            Assert.Equal(1, ad.lbArrivals.Items.Count)
            Assert.StartsWith("08:15" & vbTab & "412" & vbTab & "D-AIPB", ad.lbArrivals.Items(0).ToString)
            ' A day button lists that day's legs only (EHAM: Wednesday); a plan repeating within a
            ' day flies every day.
            ad.rbArr_Mon.PerformClick()
            Assert.Empty(ad.lbArrivals.Items)
            ad.rbArr_Wed.PerformClick()
            Assert.Equal(1, ad.lbArrivals.Items.Count)
            Plan("D-AIPA").Repeat = 720
            ad.lbAirports.SelectedIndex = ad.lbAirports.Items.IndexOf("EGLL")
            Assert.Equal(3, ad.lbArrivals.Items.Count)
        Finally
            ad.Close()
        End Try
        CloseEditor()
    End Sub

    ''' <summary>
    ''' The Flight Plan List's context menu "Timetable" shows the selected plan airport by
    ''' airport: arrival (from the previous leg), departure, flight number, altitude.
    ''' </summary>
    <Fact>
    Public Sub PlanTimetableFromContextMenu()
        Start()
        Dim f As FPEditor = Editor()
        Assert.Contains(f.cmnuFP_Timetable, f.lbFP.ContextMenuStrip.Items.Cast(Of Windows.Forms.ToolStripItem))
        f.lbFP.ClearSelected()
        f.lbFP.SelectedIndex = 1
        f.cmnuFP_Timetable.PerformClick()
        Dim tt As FPTimetable = Windows.Forms.Application.OpenForms.OfType(Of FPTimetable).Single
        Try
            Dim rows As String()() = tt.tbTimetable.Lines.Where(Function(s) s <> "").Select(Function(s) s.Split(vbTab)).ToArray
            Assert.Equal(2, rows.Length)
            Assert.Equal({"08:45", "06:00", "400", "330"}, {rows(0)(0), rows(0)(2), rows(0)(3).Trim, rows(0)(4)})
            Assert.Equal({"07:20", "07:30", "401", "330"}, {rows(1)(0), rows(1)(2), rows(1)(3).Trim, rows(1)(4)})
            Assert.StartsWith("FP: 2 (IFR)", tt.lblFP.Text)
        Finally
            tt.Close()
        End Try
        CloseEditor()
    End Sub

    ''' <summary>
    ''' ETAs of the selected plans are set to departure + flying time at the aircraft's cruise
    ''' speed (A320 447 kts: EDDF-EGLL 1:17); other plans keep theirs.
    ''' </summary>
    <Fact>
    Public Sub AdjustETAsUsesCruiseSpeed()
        Start()
        Dim dde As Common.DDE = Common.CalcDDE("EDDF", "EGLL", 447, 360)
        Assert.Equal(353, dde.Dist)
        Assert.Equal(77, dde.Duration)
        Dim listText As List(Of String) = Answering(Sub() ListFP.AdjustETAforCruiseSpeed(New List(Of Integer) From {1}), Function(s) Windows.Forms.DialogResult.No)
        Assert.Single(listText)
        Assert.Equal({"360-437 EGLL", "450-527 EDDF"}, Legs(Plan("D-AIPA")))
        Assert.True(Common.bFPListChanged)
        Assert.Equal({77, 77}, Plan("D-AIPA").Legs.Select(Function(l) l.Duration).ToArray)
        Assert.Equal({"600-1050 KJFK", "1320-300 EGLL"}, Legs(Plan("G-BNLA")))

        ' "Preserve existing ETAs": a computed ETA earlier than the stored one keeps the stored one.
        Plan("D-AIPA").Legs(0).ArrTime = 450
        Answering(Sub() ListFP.AdjustETAforCruiseSpeed(New List(Of Integer) From {1}), Function(s) Windows.Forms.DialogResult.Yes)
        Assert.Equal({"360-450 EGLL", "450-527 EDDF"}, Legs(Plan("D-AIPA")))
        Assert.Equal(90, Plan("D-AIPA").Legs(0).Duration)
    End Sub

    ''' <summary>
    ''' A departure closer than the ETD preset (20 min) to the previous arrival is moved to
    ''' arrival + 20, and its ETA follows the leg's own flying time (EGLL-EDDF 1:17); a plan that cannot
    ''' fit is reported.
    ''' </summary>
    <Fact>
    Public Sub AdjustETDsMovesShortSitToPreset()
        Start()
        Dim listFail As List(Of Integer) = Nothing
        Answering(Sub() listFail = ListFP.AdjustETDsForSitTime(Nothing), Function(s) Windows.Forms.DialogResult.No)
        Assert.Empty(listFail)
        Assert.True(Common.bFPListChanged)
        Assert.Equal({"360-440 EGLL", "460-537 EDDF"}, Legs(Plan("D-AIPA")))
        Assert.Equal({"600-1050 KJFK", "1320-300 EGLL"}, Legs(Plan("G-BNLA")))

        ' A sit of 10 min before the first departure of the next day cannot be fixed.
        Common.nETDPreset = 30
        Plan("D-AIPC").Legs(1).ArrTime = 710
        Answering(Sub() listFail = ListFP.AdjustETDsForSitTime(New List(Of Integer) From {3}), Function(s) Windows.Forms.DialogResult.Yes)
        Assert.Equal({3}, listFail)
    End Sub

    ''' <summary>
    ''' "Advance to Summer Time" keeps local times, so UTC times move back by the difference
    ''' of each airport's offsets (London, New York: 60 min; Baghdad none); "Retard" moves them forward
    ''' again; an airport without offsets moves by the 60 min given. The ETA, ETD, time and day
    ''' adjustments leave the list changed (unsaved).
    ''' </summary>
    <Fact>
    Public Sub SummerTimeShiftFollowsEachAirportsOffsets()
        Start()
        ListFP.AdjustFPTimes(-60)
        Assert.Equal({"540-990 KJFK", "1260-240 EGLL"}, Legs(Plan("G-BNLA")))
        Assert.Equal({"300-380 EGLL", "390-465 EDDF"}, Legs(Plan("D-AIPA")))
        ' EDDF-ORBS: departures from Frankfurt move, the arrival in Baghdad does not.
        Assert.Equal({"660-1020 ORBS", "1140-1370 EDDF"}, Legs(Plan("D-AIPC")))
        ' The file line gives each arrival as departure + duration.
        Assert.Contains("11:00,17:00,330,F,0420,ORBS,19:00,22:50", File_Handling.FPListItemToFileLine(Plan("D-AIPC"), True, True))
        Assert.True(Common.bFPListChanged)
        ListFP.AdjustFPTimes(60)
        Assert.Equal({"600-1050 KJFK", "1320-300 EGLL"}, Legs(Plan("G-BNLA")))
        Assert.Equal({"720-1020 ORBS", "1140-1430 EDDF"}, Legs(Plan("D-AIPC")))

        For Each leg As ListFP.FPListItem.Leg In Plan("D-AIPA").Legs
            leg.Dest_HasUTCOffset = False
        Next
        ListFP.AdjustFPTimes(-60)
        Assert.Equal({"300-380 EGLL", "390-465 EDDF"}, Legs(Plan("D-AIPA")))
        ListFP.AdjustFPTimes(60)
        Assert.Equal({"360-440 EGLL", "450-525 EDDF"}, Legs(Plan("D-AIPA")))
    End Sub

    ''' <summary>
    ''' "Adjust Day-Encoding" shifts the days of weekly plans by the number entered (-1: FS9 to
    ''' FSX numbering), wrapping Sunday to Saturday; daily plans are not touched.
    ''' </summary>
    <Fact>
    Public Sub DayEncodingShiftMovesWeeklyPlansOnly()
        Start()
        Dim f As FPEditor = Editor()
        Assert.Equal({"1860-1930 LFPG", "1980-2050 EDDF", "4740-4815 EHAM", "4890-4950 EDDF"}, Legs(Plan("D-AIPB")))
        Answering(Sub() f.mnuFP_AdjustDays.PerformClick(), sInput:="-1")
        Assert.Equal({"420-490 LFPG", "540-610 EDDF", "3300-3375 EHAM", "3450-3510 EDDF"}, Legs(Plan("D-AIPB")))
        Assert.True(Common.bFPListChanged)
        Assert.Equal({"600-1050 KJFK", "1320-300 EGLL"}, Legs(Plan("G-BNLA")))
        Answering(Sub() f.mnuFP_AdjustDays.PerformClick(), sInput:="-1")
        Assert.Equal({"9060-9130 LFPG", "9180-9250 EDDF", "1860-1935 EHAM", "2010-2070 EDDF"}, Legs(Plan("D-AIPB")))
        CloseEditor()
    End Sub

    ''' <summary>
    ''' Activity levels. Proportional: plans flying more legs a week get the low end of the
    ''' range (the three daily plans 1%, the weekly plan 100%); uniform: every plan the "All traffic"
    ''' level. Both mark the list changed.
    ''' </summary>
    <Fact>
    Public Sub ActivityLevelsFollowTheChosenMode()
        Start()
        Dim f As FPEditor = Editor()
        Answering(Sub() f.mnuFP_Normalize.PerformClick(), stepForm:=
            Sub(frm)
                Dim al As ActivityLevel = TryCast(frm, ActivityLevel)
                If al Is Nothing Then Return
                al.rbProportional.Checked = True
                al.btnGo.PerformClick()
            End Sub)
        Assert.Equal({1, 1, 100, 1}, Common.listFP_Main.Select(Function(p) p.Level).ToArray)
        Assert.Equal(1, ActivityLevel.nMode)
        Assert.True(Common.bFPListChanged)

        Common.bFPListChanged = False
        Answering(Sub() ActivityLevel.Open(), stepForm:=
            Sub(frm)
                Dim al As ActivityLevel = TryCast(frm, ActivityLevel)
                If al Is Nothing Then Return
                al.tbAllTraffic.Text = "80"
                al.rbUniform.Checked = True
                al.btnGo.PerformClick()
            End Sub)
        Assert.Equal({80, 80, 80, 80}, Common.listFP_Main.Select(Function(p) p.Level).ToArray)
        Assert.True(Common.bFPListChanged)
        CloseEditor()
    End Sub

    ''' <summary>
    ''' Rules of the leg list: legs of a plan in the list the editor shows (weekly: one row per day
    ''' unless consolidated; consolidated rows merge the same flight on several days); a leg whose
    ''' departure falls before the previous arrival is warned about but saved.
    ''' </summary>
    <Fact>
    Public Sub LegListBuildsDayRowsAndConsolidates()
        Start()
        Dim fp As New ListFP.FPListItem
        File_Handling.FPListItemFromFileLine("AC#2,D-AIPX,50%,Week,IFR,1/07:00,1/08:10,330,F,0410,LFPG,1/09:00,1/10:10,330,F,0411,EDDF," &
                                             "3/07:01,3/08:10,330,F,0410,LFPG,3/09:00,3/10:10,330,F,0411,EDDF", New List(Of String), fp, Common.listAC_Main, Common.listAP_Main)
        Dim lstLegs As New List(Of ListLG.LGListItem), listDpy As New List(Of ListLG.LGListItem)
        ListLG.MakeLegList(lstLegs, fp, 447)
        Assert.Equal(4, lstLegs.Count)
        Assert.Equal("EDDF", lstLegs(0).Orig_ICAO)
        Assert.Equal({False, True, False, False, False, False, False}, lstLegs(0).DOW)
        Assert.Equal(1, lstLegs(0).FileRef)
        ' 70 min stored against 63 computed: a user ETA.
        Assert.True(lstLegs(0).IsUserETA)
        ListLG.MakeLGDisplayCtrlList(lstLegs, listDpy, False)
        Assert.Equal(4, listDpy.Count)
        ListLG.MakeLGDisplayCtrlList(lstLegs, listDpy, True)
        Assert.Equal(2, listDpy.Count)
        Assert.Equal({-1, 0, -1, 2, -1, -1, -1}, listDpy(0).Index_DOW)
        Assert.Equal(420, listDpy(0).DepTime)
        Assert.Equal("LFPG", listDpy(0).Dest_ICAO)
        Assert.Equal({-1, 1, -1, 3, -1, -1, -1}, listDpy(1).Index_DOW)

        ' A day row merged into an earlier row takes no later legs: Wednesday's 07:04 is 2 min from
        ' Tuesday's merged 07:02 but 3 min from the row's 07:01, so it keeps a row of its own.
        fp = New ListFP.FPListItem
        File_Handling.FPListItemFromFileLine("AC#2,D-AIPY,50%,Week,IFR,1/07:00,1/08:10,330,F,0410,LFPG,1/09:00,1/10:10,330,F,0411,EDDF," &
                                             "2/07:02,2/08:10,330,F,0410,LFPG,2/09:00,2/10:10,330,F,0411,EDDF," &
                                             "3/07:04,3/08:10,330,F,0410,LFPG,3/09:00,3/10:10,330,F,0411,EDDF", New List(Of String), fp, Common.listAC_Main, Common.listAP_Main)
        ListLG.MakeLegList(lstLegs, fp, 447)
        ListLG.MakeLGDisplayCtrlList(lstLegs, listDpy, True)
        Assert.Equal({"0 2 -1", "-1 -1 4", "1 3 5"}, listDpy.Select(Function(l) String.Join(" ", l.Index_DOW.Skip(1).Take(3))).ToArray)
    End Sub

End Class

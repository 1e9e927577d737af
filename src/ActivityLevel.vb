''' <summary>
''' Modal dialog that sets an activity level on the flight plans in listFP_Main, between a "no
''' traffic" and an "all traffic" percentage typed by the user. The text-box handler validates both
''' bounds, the radio handler records the chosen mode in shared nMode, and EnableControls reruns
''' after each change to decide which modes and the Go button are usable. On Go, Uniform gives every
''' plan the same level, while the other modes gather the used aircraft and airports and let
''' SetActivityLevel scale each plan's level from a per-plan index. The editor is then told the list
''' changed and the dialog closes.
''' </summary>
Public Class ActivityLevel

    ''' <summary>
    ''' Shared so the last mode (1 Proportional, 2 MaximizeAP, 3 Aircraft, 4 Uniform, 0 none) is
    ''' restored the next time the dialog opens in this process.
    ''' </summary>
    Public Shared nMode As Integer = 0
    ''' <summary>
    ''' Parsed bounds; -1 after an empty or rejected entry, which makes every "&gt; 0" test in
    ''' EnableControls fail.
    ''' </summary>
    Private nNoTraffic As Integer
    Private nAllTraffic As Integer

    Public Shared Sub Open()
        Dim AL As New ActivityLevel
        AL.ShowDialog()
        AL.Dispose()
        AL = Nothing
    End Sub

    Private Sub ActivityLevel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnableControls()
        nNoTraffic = Utilities.MakeInt(tbNoTraffic.Text, "*")
        nAllTraffic = Utilities.MakeInt(tbAllTraffic.Text, "*")
        ' Checking a button here raises CheckedChanged, which sets nMode to the same value and
        ' reruns EnableControls with the bounds just parsed.
        If nMode = 1 Then
            rbProportional.Checked = True
        ElseIf nMode = 2 Then
            rbMaximizeAP.Checked = True
        ElseIf nMode = 3 Then
            rbAircraft.Checked = True
        ElseIf nMode = 4 Then
            rbUniform.Checked = True
        End If

    End Sub

    Private Sub EnableControls()
        rbUniform.Enabled = nAllTraffic > 0
        ' The scaled modes need a real span: no=20, all=80 enables them, while no=50, all=50
        ' leaves only Uniform.
        Dim bMultiAirports As Boolean = nNoTraffic > 0 And nAllTraffic > nNoTraffic
        rbMaximizeAP.Enabled = bMultiAirports
        rbProportional.Enabled = bMultiAirports
        rbAircraft.Enabled = bMultiAirports
        ' Go needs the checked mode to also be enabled, so a remembered mode whose bounds became
        ' invalid keeps Go off.
        btnGo.Enabled = (rbUniform.Checked And rbUniform.Enabled) Or (bMultiAirports And _
            ((rbMaximizeAP.Enabled And rbMaximizeAP.Checked) Or (rbProportional.Enabled And rbProportional.Checked) Or _
            (rbAircraft.Enabled And rbAircraft.Checked)))
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUniform.CheckedChanged, rbAircraft.CheckedChanged, rbMaximizeAP.CheckedChanged, rbProportional.CheckedChanged
        ' Each change event is tested against its own sender, because one change can raise events
        ' on both the newly checked and the unchecked button.
        If (sender Is rbProportional) And rbProportional.Checked Then
            nMode = 1
        ElseIf (sender Is rbMaximizeAP) And rbMaximizeAP.Checked Then
            nMode = 2
        ElseIf (sender Is rbAircraft) And rbAircraft.Checked Then
            nMode = 3
        ElseIf (sender Is rbUniform) And rbUniform.Checked Then
            nMode = 4
        Else
            ' Reached by the event of a button that just became unchecked.
            nMode = 0
        End If
        EnableControls()
    End Sub

    Private Sub tbMinMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbAllTraffic.LostFocus, tbNoTraffic.LostFocus, tbAllTraffic.TextChanged, tbNoTraffic.TextChanged
        Dim sTemp As String
        Dim nTemp As Integer
        If sender Is tbNoTraffic Then
            sTemp = tbNoTraffic.Text
        Else
            sTemp = tbAllTraffic.Text
        End If
        If sTemp <> "" Then
            nTemp = Utilities.MakeInt(sTemp, "*")
            ' Accepts only 1 to 100 without leading zeros: "7" and "45" pass, "0", "05", "101" and
            ' "1000" are rejected.
            If (sTemp.Length = 1 And nTemp = 0) Or (sTemp.Length = 2 And nTemp < 10) Or (sTemp.Length = 3 And nTemp <> 100) Or sTemp.Length > 3 Then
                nTemp = -1
                MsgBox("Invalid activity level entry")
            End If
        Else
            ' Empty text gives -1 with no message.
            nTemp = -1
        End If
        If sender Is tbNoTraffic Then
            nNoTraffic = nTemp
        Else
            nAllTraffic = nTemp
        End If

        EnableControls()
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Dim FPLI As ListFP.FPListItem
        Dim index, n, ii As Integer
        Dim listUsedAPs As New List(Of String)
        Dim listUsedACrefnos As New List(Of Integer)
        If rbUniform.Checked Then
            For n = 0 To listFP_Main.Count - 1
                FPLI = listFP_Main.Item(n)
                If FPLI.ACRefNo > 0 Then
                    FPLI.Level = nAllTraffic
                End If
            Next
        Else
            ' Build lists of a/c and airports used
            For n = 0 To listFP_Main.Count - 1
                FPLI = listFP_Main.Item(n)
                Call File_Handling.ListUsedACandAP(FPLI, listUsedACrefnos, listUsedAPs, True)
            Next
            ' Aircraft mode scales each aircraft's plans against one another; otherwise 0 scales
            ' all plans together.
            If rbAircraft.Checked Then
                For n = 0 To listUsedACrefnos.Count - 1
                    Call SetActivityLevel(listUsedACrefnos(n), listUsedAPs)
                Next
            Else
                Call SetActivityLevel(0, listUsedAPs)
            End If
        End If
        FPEditor.FPListChanged(1, True, -2)
        Me.Close()
    End Sub

    Private Sub SetActivityLevel(ByVal nACRefNo As Integer, ByVal listUsedAPs As List(Of String))
        Dim nProportion, nMaxDistance, nMinDistance, nRange As Double
        Dim nMaxIndex As Double = -1
        Dim nMinIndex As Double = -1
        Dim FPLI As ListFP.FPListItem
        Dim n, i, nAPRef, index, nnUsedAPs As Integer
        Dim nPrevAPRef As String
        Dim listIndex As New List(Of Double)
        Dim listActivityIndex As New List(Of Double)
        Dim listUsedAPsbyAC As New List(Of String)
        
        ' Starts at 10000 so the smallest parsed airport value becomes the minimum.
        Dim nAPdistance As Integer = 10000
        Dim nTotalDistance As Integer = 0
        For nnUsedAPs = 0 To listUsedAPs.Count - 1
            ' Entries have the form "ICAO,value"; the value after the comma is summed and its
            ' minimum kept.
            i = Utilities.MakeInt(listUsedAPs.Item(nnUsedAPs).Substring(listUsedAPs.Item(nnUsedAPs).IndexOf(",") + 1), "")
            nTotalDistance = nTotalDistance + i
            If i < nAPdistance Then
                nAPdistance = i
            End If
        Next
        For n = 0 To listFP_Main.Count - 1
            ' One entry per plan keeps listIndex aligned with listFP_Main; plans not scored stay 0
            ' and are skipped later.
            listIndex.Add(0)
            FPLI = listFP_Main.Item(n)
            If FPLI.ACRefNo > 0 And (nACRefNo = 0 Or FPLI.ACRefNo = nACRefNo) Then
                listUsedAPsbyAC.Clear()
                For i = 0 To FPLI.Legs.Count - 1
                    nPrevAPRef = FPLI.Legs.Item(i).Dest_ICAO.ToUpper
                    ' "ICAO," sorts just before "ICAO,value", so the complement of the miss gives
                    ' the insertion point, which StartsWith then confirms.
                    nAPRef = -(listUsedAPs.BinarySearch(nPrevAPRef & ",", New Utilities.AsciiCompare) + 1)
                    Dim sAP As String = listUsedAPs.Item(nAPRef)
                    If sAP.StartsWith(nPrevAPRef & ",") Then
                        nProportion = Val(sAP.Substring(sAP.IndexOf(",") + 1))
                        If rbMaximizeAP.Checked Then
                            ' The first visit to an airport adds its value; repeat visits add only
                            ' the minimum value.
                            If Not listUsedAPsbyAC.Contains(nPrevAPRef) Then
                                listUsedAPsbyAC.Add(nPrevAPRef)
                            Else : nProportion = nAPdistance
                            End If
                        Else
                            ' Every matched leg adds the same amount, so the index grows with leg
                            ' count and shrinks with a larger Repeat.
                            nProportion = 10080 / FPLI.Repeat / nTotalDistance
                        End If
                        listIndex.Item(n) += nProportion
                    End If
                Next
                If rbMaximizeAP.Checked Then
                    ' Scales the score by the square root of distinct airports, e.g. 4 airports
                    ' doubles it.
                    listIndex.Item(n) *= Math.Sqrt(listUsedAPsbyAC.Count)
                End If
                If listIndex.Item(n) > nMaxIndex Then
                    nMaxIndex = listIndex.Item(n)
                End If
                ' -1 marks "no minimum yet".
                If nMinIndex = -1 Or listIndex.Item(n) < nMinIndex Then
                    nMinIndex = listIndex.Item(n)
                End If
            End If
        Next
        nRange = nMaxIndex - nMinIndex
        For n = 0 To listFP_Main.Count - 1
            If listIndex.Item(n) > 0 Then
                FPLI = listFP_Main.Item(n)
                If FPLI.ACRefNo <> 0 Then
                    If nRange > 0 Then
                        ' Higher index gives lower level: no=20, all=80, min=2, max=6, index 4
                        ' gives 1-0.5=0.5, so 30+20=50; index 6 gives 20, index 2 gives 80. With
                        ' zero range every scored plan gets nNoTraffic.
                        nProportion = 1 - ((listIndex.Item(n) - nMinIndex) / nRange)
                        FPLI.Level = CInt((nAllTraffic - nNoTraffic) * nProportion) + nNoTraffic
                    Else : FPLI.Level = nNoTraffic
                    End If
                End If
            End If
        Next
    End Sub

End Class

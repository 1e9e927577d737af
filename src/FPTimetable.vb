' Modeless window that lists the timetable of one flight plan. Open stores the plan index in a
' shared field. It then either creates and shows the single window or re-initialises the one
' already open. FormClosing clears that reference so the next Open builds a new window. Init fills
' a header label from the plan and builds a leg list through ListLG. It writes one text-box row
' per displayed leg, fitting airport names to a measured tab width. Print writes the plan's legs
' to a text file and starts that file as a process.
Option Strict On
Option Explicit On

Public Class FPTimetable

    ''' <summary>
    ''' Shared because Open sets it before a window exists; Print also reads it.
    ''' </summary>
    Private Shared iIndex As Integer
    Private sUndo As String

    Private Shared frmFPTimetable As FPTimetable = Nothing
    Public Shared Sub Open(iSelectedIndex As Integer)

        iIndex = iSelectedIndex
        If frmFPTimetable Is Nothing Then

            frmFPTimetable = New FPTimetable
            ' Show is modeless and Load then runs Init. For a window that is already open, Init is
            ' called directly because Load does not fire again.
            frmFPTimetable.Show()
        Else

            frmFPTimetable.FPTimetable_Init()
        End If
    End Sub

    Private Sub FPTimetable_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        FPTimetable_Init()
    End Sub

    Private Sub Form_Closing(sender As Object, e As EventArgs) _
        Handles MyBase.FormClosing

        frmFPTimetable = Nothing
    End Sub

    Private Sub FPTimetable_Init()

        Dim li As ListFP.FPListItem
        Dim gr As Graphics
        Dim ft As Font
        Dim iFPIndex As Integer
        Dim fWidth As Single
        Dim liACFP As New listAC.ACListItem
        Dim liNext, liPrevious As ListLG.LGListItem
        Dim arListLG_Main As New List(Of ListLG.LGListItem)
        Dim arListLG_Displayed As New List(Of ListLG.LGListItem)

        ' With -1 nothing is rebuilt and only the button state is refreshed.
        If iIndex <> -1 Then

            li = listFP_Main(iIndex)

            With lblFP
                .Text = "FP: " & (iIndex + 1).ToString & " (" & CStr(IIf(li.IFR > 0, "IFR", "VFR")) & ")          Level: " & li.Level.ToString & "%         Period: "
                ' Repeat is in minutes: 10080 is 7 × 24 × 60, shown as "Week". Other values are
                ' shown in whole hours by integer division, for example 1440 gives "24Hr,".
                If li.Repeat = 10080 Then
                    .Text &= "Week"
                Else
                    .Text &= (li.Repeat \ 60).ToString & "Hr,"
                End If

                .Text &= vbCrLf & "AC: "
                ' Without a positive ACRefNo, liACFP stays the new empty item, and its Cruise is
                ' what MakeLegList receives.
                If li.ACRefNo > 0 Then

                    liACFP = listAC.GetACListItem_RefNo(listAC_Main, li.ACRefNo)
                    .Text &= (liACFP.Title & "      Cruise Speed: " & liACFP.Cruise.ToString)
                End If
                ' Centres the label, but never closer than 10 pixels to the left edge.
                .Location = New Point(Math.Max((ClientSize.Width - lblFP.Width) \ 2, 10), .Location.Y)

                lblHeader.Text = "Arrival   TNG        Airport                        Depart          FN       FL"

                tbTimetable.Text = ""
                gr = Me.CreateGraphics
                ft = tbTimetable.Font
                ' The column width that airport names must fit: three tabs in the text box font,
                ' less a 10-pixel margin.
                fWidth = gr.MeasureString(vbTab & vbTab & vbTab, ft).Width - 10

                ListLG.MakeLegList(arListLG_Main, li, liACFP.Cruise)
                ListLG.MakeLGDisplayCtrlList(arListLG_Main, arListLG_Displayed, False)
                For iFPIndex = 0 To arListLG_Displayed.Count - 1

                    liNext = arListLG_Displayed(iFPIndex)
                    If iFPIndex > 0 Then

                        liPrevious = arListLG_Displayed(iFPIndex - 1)
                    Else
                        ' The first row wraps to the end of the list, so its arrival time is taken
                        ' from the last leg of the repeating cycle.
                        liPrevious = arListLG_Displayed(li.Legs.Count - 1)
                    End If
                    With tbTimetable

                        ' Both times use the origin UTC offsets of liNext, and weekly formatting
                        ' applies when Repeat is a week.
                        .Text &= (Time_and_TimeZones.FormatTime(liPrevious.ArrTime,
                                                                0,
                                                                liNext.Orig_UTCOffset_Std,
                                                                liNext.Orig_UTCOffset_Sum,
                                                                li.Repeat,
                                                                li.Repeat = 10080,
                                                                0,
                                                                0) & _
                                   vbTab & _
                                   IIf(liNext.TNG, "x     ", "       ").ToString)

                        Dim s As String = listAirport.GetAirportDes_ICAO(liNext.Orig_ICAO, True)
                        ' Removes one character at a time until the name fits the column.
                        While gr.MeasureString(s, ft).Width > fWidth
                            s = s.Substring(0, s.Length - 1)
                        End While

                        Dim sSpaces As String = ""
                        ' Pads after the name until one more space would reach the column width,
                        ' so the departure column lines up.
                        While gr.MeasureString(sSpaces & " " & s, ft).Width < fWidth
                            sSpaces &= " "
                        End While

                        .Text &= (s & sSpaces & vbTab &
                                  Time_and_TimeZones.FormatTime(liNext.DepTime,
                                                                0,
                                                                liNext.Orig_UTCOffset_Std,
                                                                liNext.Orig_UTCOffset_Sum,
                                                                li.Repeat,
                                                                li.Repeat = 10080,
                                                                0,
                                                                0) & _
                                  vbTab &
                                  "     " & liNext.FN & vbTab & liNext.Alt.ToString & (vbCrLf))
                    End With
                Next iFPIndex
                ' Releases the Graphics from CreateGraphics; the font belongs to the text box and
                ' is not disposed.
                gr.Dispose()
            End With
        End If

        EnableButtons()
    End Sub

    Private Sub EnableButtons()
        btnPrint.Enabled = (tbTimetable.Text <> "")
    End Sub

    Private Sub btnPrint_Click(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click

        Dim liFP As ListFP.FPListItem
        Dim liNext, liPrevious As ListFP.FPListItem.Leg
        Dim sLine, sTownName, sFile As String
        Dim oProcess As Process
        Dim iFPIndex As Integer
        ' The file cannot be measured in pixels, so names are fitted to a fixed 24 characters.
        Dim fCharWidth As Single = 24

        sFile = Application.StartupPath & "\Work\Timetable.txt"
        ' The header is written with the flag False, and each row is then written with True.
        Utilities.WriteTextFile(sFile, lblFP.Text & vbCrLf & vbCrLf & _
                                "Arrival" & vbTab & "TNG" & "    " & "Airport" & vbTab & vbTab & vbTab & "Departs" & vbTab & "   FN" & vbTab & "Alt" & vbCrLf & _
                                "*******" & vbTab & "***" & "    " & "*******" & vbTab & vbTab & vbTab & "*******" & vbTab & "  ****" & vbTab & "***" & vbCrLf, False)
        liFP = listFP_Main(iIndex)
        ' Rows come straight from liFP.Legs, not the displayed leg list. The airport and time
        ' offsets come from the previous leg's destination, and weekly formatting is always on.
        For iFPIndex = 0 To liFP.Legs.Count - 1

            liNext = liFP.Legs(iFPIndex)
            If iFPIndex > 0 Then

                liPrevious = liFP.Legs(iFPIndex - 1)
            Else
                liPrevious = liFP.Legs(liFP.Legs.Count - 1)
            End If
            sLine = (Time_and_TimeZones.FormatTime(liPrevious.ArrTime,
                                                   0,
                                                   liPrevious.Dest_UTCOffset_Std,
                                                   liPrevious.Dest_UTCOffset_Sum,
                                                   liFP.Repeat,
                                                   True,
                                                   0,
                                                   0) &
                     vbTab &
                     IIf(liNext.TNG = True, " x  ", "    ").ToString)

            sTownName = listAirport.GetAirportDes_ICAO(liPrevious.Dest_ICAO, True)
            ' Truncating and then padding leaves every name exactly 24 characters long.
            While sTownName.Length > fCharWidth
                sTownName = sTownName.Substring(0, sTownName.Length - 1)
            End While
            While sTownName.Length < fCharWidth
                sTownName &= " "
            End While

            sLine &= (sTownName &
                     vbTab &
                     Time_and_TimeZones.FormatTime(liNext.DepTime,
                                                   0,
                                                   liPrevious.Dest_UTCOffset_Std,
                                                   liPrevious.Dest_UTCOffset_Sum,
                                                   liFP.Repeat,
                                                   True,
                                                   0,
                                                   0) &
                     vbTab &
                     " " & liNext.FN.ToString.PadLeft(5, CChar(" ")) &
                     vbTab &
                     liNext.Alt.ToString & vbCrLf)
            Utilities.WriteTextFile(sFile, sLine, True)
        Next

        ' The beep signals that the file has been written.
        Beep()
        oProcess = New Process()

        'Run Windows text editor to display timetable
        oProcess.EnableRaisingEvents = True
        ' The file path itself is started, not an editor program.
        oProcess.StartInfo.FileName = sFile
        oProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        oProcess.Start()
    End Sub
End Class

' Dialog for viewing and editing the UTC offsets of an airport's location, which are held as
' pipe-separated records in the shared Common.listUTCOffsets list. An airport is found by code,
' and its country, region, city and name are split from its Common.listAirportList record. The
' region-wide offsets and any city-specific record are then looked up. Apply writes the text-box
' offsets back into the in-memory list, or removes a city record that only repeats the region's
' offsets, and Save writes the whole list to Timezone.dat. Two flags track unapplied edits and
' unsaved list changes, and they drive the Apply and Save buttons.
Imports System.Windows.Forms
Public Class TimezoneEditor

    ''' <summary>
    ''' True once the in-memory offset list has changes not yet written; it enables Save and
    ''' triggers the prompt on close.
    ''' </summary>
    Private bFileChanged As Boolean = False
    ''' <summary>
    ''' True after a key press in either offset box, until Apply runs; it enables Apply.
    ''' </summary>
    Private bTZDataChanged As Boolean = False
    Private sTZFile As String
    ''' <summary>
    ''' Offsets of the region-wide record, the one looked up with city "-"; Apply compares the boxes
    ''' against these.
    ''' </summary>
    Private sTZStandard_Base As String
    Private sTZSummer_Base As String
    ''' <summary>
    ''' Index in Common.listUTCOffsets of the city-specific record for the shown airport, or -1 when
    ''' there is none or nothing is shown.
    ''' </summary>
    Private nIndex_City As Integer = -1

#Region "Opening and closing"
    ''' <summary>
    ''' Shared so that Open can hand the starting code to the Load handler of the new instance; it
    ''' stays set between openings.
    ''' </summary>
    Public Shared sOpeningICAO As String = ""

    Public Shared Sub Open(ByVal sICAO As String)
        Dim frmEditor As TimezoneEditor = New TimezoneEditor()
        sOpeningICAO = sICAO

        frmEditor.ShowDialog()

        frmEditor.Dispose()
        frmEditor = Nothing
    End Sub

    Private Sub EditLocalTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

        ' The list is sorted before any index into it is taken by this form.
        Common.listUTCOffsets.Sort(New AsciiCompare())

        ClearItems()


        tbICAO_IATA.Text = sOpeningICAO
        If sOpeningICAO <> "" Then
            ' Only the ICAO lookup is used here, regardless of Common.bUseIATA.
            Dim i As Integer = listAirport.GetAirportIndex_ICAO(sOpeningICAO)
            If i <> -1 Then
                DisplayData(i)
            End If
        End If
        EnableButtons()

    End Sub
#End Region

    Private Sub EnableButtons()
        btnApply.Enabled = bTZDataChanged
        btnSave.Enabled = bFileChanged
    End Sub

    Private Sub ClearItems()

        tbICAO_IATA.Text = ""

        tbSummer.Text = ""
        tbStandard.Text = ""

        lblName.Text = " "
        lblCity.Text = " "
        lblRegion.Text = " "
        lblCountry.Text = " "

        sTZStandard_Base = ""
        sTZSummer_Base = ""

        nIndex_City = -1

    End Sub

    Private Sub DisplayData(ByVal nIndex As Integer)
        If nIndex = -1 Then
            Exit Sub
        End If

        ' Airport records hold country, region, city and name in fields 0 to 3; a record with
        ' fewer fields throws here.
        Dim aAirports() As String = Split(Common.listAirportList.Item(nIndex), "|")

        lblName.Text = aAirports(3)
        lblCity.Text = aAirports(2)
        lblRegion.Text = aAirports(1)
        lblCountry.Text = aAirports(0)
        GetTimeZoneIndex()

    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnOpen.Click

        Dim nIndex As Integer

        If tbICAO_IATA.Text <> "" Then
            Dim sApCode As String = tbICAO_IATA.Text
            ' The first lookup uses GetAirportIndex_Des. If it fails, the code is retried as the
            ' other kind (ICAO when Common.bUseIATA is set, IATA otherwise), and the user must
            ' confirm that match.
            nIndex = listAirport.GetAirportIndex_Des(sApCode)

            If nIndex = -1 Then
                Dim sSearch, sFind As String

                'try the opposite
                If Common.bUseIATA Then
                    nIndex = listAirport.GetAirportIndex_ICAO(sApCode)
                    sSearch = "ICAO"
                    sFind = "IATA"
                Else
                    nIndex = listAirport.GetAirportIndex_IATA(sApCode)
                    sSearch = "IATA"
                    sFind = "ICAO"
                End If

                If nIndex <> -1 Then
                    If MsgBox("Do you mean " & sSearch & " code """ & sApCode & """?", _
                              MsgBoxStyle.YesNo _
                              ) = MsgBoxResult.No Then
                        nIndex = -1
                    End If
                Else
                    MsgBox("No airport in AirportList.dat uses that " & sFind & " code.")
                End If
            End If

            If nIndex <> -1 Then
                DisplayData(nIndex)
            Else
                ' A failed or declined lookup clears the labels, the offsets and nIndex_City.
                ClearItems()
            End If

            EnableButtons()
        Else
            MsgBox("Please enter an ICAO airport code.")
        End If

    End Sub

#Region "Timezone Data"
    Private Sub GetTimeZoneIndex()
        ' The region-wide record, looked up with city "-", must exist (a return other than -1)
        ' before the city-specific lookup is made; that second call's return becomes nIndex_City.
        If Time_and_TimeZones.GetLocalTimeOffsets(lblCountry.Text, lblRegion.Text, "-", _
                                     sTZStandard_Base, sTZSummer_Base _
                                 ) <> -1 Then

            nIndex_City = Time_and_TimeZones.GetLocalTimeOffsets(lblCountry.Text, lblRegion.Text, lblCity.Text, _
                                          tbStandard.Text, tbSummer.Text _
                                          )
        Else
            sTZStandard_Base = ""
            sTZSummer_Base = ""

            If MsgBox("No timezone data is available for this country/region.  Would you like to enter it now?", _
                  MsgBoxStyle.YesNo) _
            = MsgBoxResult.Yes Then
                ' With city and name set to "-", a later Apply stores the typed offsets as the
                ' region-wide record for this country and region.
                lblCity.Text = "-"
                lblName.Text = "-"
                nIndex_City = -1
            Else
                nIndex_City = -1
            End If

        End If
    End Sub

#Region "File write"
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnApply.Click
        Dim aTimeZone(4) As String
        Dim sCity As String    'FOUND OLD CITY

        sCity = ""
        ' sCity is the city of the record at nIndex_City, or empty when there is none; it decides
        ' between replacing, inserting and appending below.
        If nIndex_City >= 0 Then
            Dim aOldTimeZone() As String = Split(Common.listUTCOffsets.Item(nIndex_City), "|")
            sCity = aOldTimeZone(2)     'CITY from the OLD offset pull
        End If

        ' Offsets equal to the region's base, ignoring case, need no city record. For example,
        ' base "+1"/"+2" and boxes "+1"/"+2" delete a matching city record, and with no such
        ' record nothing changes.
        If (tbStandard.Text.Equals(sTZStandard_Base, StringComparison.OrdinalIgnoreCase) _
            AndAlso tbSummer.Text.Equals(sTZSummer_Base, StringComparison.OrdinalIgnoreCase) _
            ) Then

            If nIndex_City >= 0 AndAlso sCity.Equals(lblCity.Text, StringComparison.OrdinalIgnoreCase) Then
                'DATA DIDN'T CHANGE
                'DELETE THIS ONE FROM Timezone.dat IF CITIES MATCH
                Common.listUTCOffsets.RemoveAt(nIndex_City)
                nIndex_City = -1

                bFileChanged = True
            End If

        Else
            '------------------------------------------------------------
            'WHERE WE ARE FROM PULLED DATA
            ' WE NOW CHECK THE TEXTBOXES
            aTimeZone(0) = lblCountry.Text
            ' Blank country, region or city fields are stored as "-", the same placeholder used
            ' for region-wide records.
            If aTimeZone(0).Trim = "" Then
                aTimeZone(0) = "-"
            End If

            aTimeZone(1) = lblRegion.Text
            If aTimeZone(1).Trim = "" Then
                aTimeZone(1) = "-"
            End If

            aTimeZone(2) = lblCity.Text
            If aTimeZone(2).Trim = "" Then
                aTimeZone(2) = "-"
            End If

            aTimeZone(3) = tbStandard.Text
            aTimeZone(4) = tbSummer.Text

            ' For the same city the record is overwritten in place; a record for a different city
            ' gets the new one inserted at its index, pushing it down one; with no record the new
            ' one is appended.
            If nIndex_City >= 0 AndAlso sCity.Equals(lblCity.Text, StringComparison.OrdinalIgnoreCase) Then
                Common.listUTCOffsets.Item(nIndex_City) = Join(aTimeZone, "|")
            Else

                If sCity <> "" Then
                    Common.listUTCOffsets.Insert(nIndex_City, Join(aTimeZone, "|"))
                Else
                    Common.listUTCOffsets.Add(Join(aTimeZone, "|"))
                End If

            End If

            bFileChanged = True
        End If

        ' Shown even when nothing changed; Apply stays disabled until the next key press.
        MsgBox("Update accepted")
        bTZDataChanged = False

        EnableButtons()

    End Sub

    Private Sub SaveFile(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnSave.Click
        ' The list is written to Timezone.dat beside the executable.
        Dim sFolder As String = Application.StartupPath & "\Timezone.dat"

        If Utilities.WriteTextFile_List(sFolder, Common.listUTCOffsets) Then
            MsgBox("Updated timezone data saved.")
            ' Only a successful write notifies FPEditor and clears bFileChanged; the form closes
            ' either way.
            FPEditor.FPListChanged(0, True, -2)
            bFileChanged = False
        End If
        Me.Close()
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                Handles MyBase.FormClosing

        ' Prompts only when the list has unsaved changes.
        If btnSave.Enabled And bFileChanged Then
            Dim nResponse As Integer = MsgBox("Changes have not yet been saved.  Do you wish to save them?", MsgBoxStyle.YesNoCancel)

            If nResponse = MsgBoxResult.Cancel Then
                ' Cancel the Closing event

                e.Cancel = True
            ElseIf nResponse = MsgBoxResult.Yes Then
                SaveFile(Nothing, Nothing)
                ' bFileChanged still being set means the write failed, so the close is cancelled
                ' to keep the edits.
                If bFileChanged Then
                    e.Cancel = True
                Else
                    MessageBox_NonModal.MsgBox_NonModal( _
                            "Updates saved to ""Timezone.dat"".", 0, 2000, False _
                            )
                End If
            End If
        End If

    End Sub
#End Region

#End Region

#Region "Display changes"
    Private Sub tbICAO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles tbICAO_IATA.LostFocus

        ' Codes are upper-cased when focus leaves the box.
        tbICAO_IATA.Text = tbICAO_IATA.Text.ToUpper
    End Sub

    ''' <summary>
    ''' This handles KeyPress in both offset boxes, so any key press, even one that changes nothing,
    ''' marks the data as edited.
    ''' </summary>
    Private Sub tbStandard_TextChanged(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles tbSummer.KeyPress, tbStandard.KeyPress

        bTZDataChanged = True
        EnableButtons()

    End Sub
#End Region

End Class

''' <summary>
''' Only one report is prepared at a time. The pending report lives in shared fields, so a second
''' ShowReport before the timer fires replaces the first.
''' </summary>
Public Class Report

    Private Shared tmrReport As Timer

    Private Shared frmReport As Report = Nothing
    Private Shared sTitle_Bar As String = ""
    Private Shared sTitle_Report As String = ""
    Private Shared listReport As New List(Of String)

    ''' <summary>
    ''' The caller's lists are read, not changed. listMsg is copied. The missing-aircraft and
    ''' missing-airport lists may be Nothing or empty, and then they add no line.
    ''' </summary>
    Public Shared Sub ShowReport(ByRef listMsg As List(Of String), ByRef sTitle As String, ByRef sTitleBar As String, ByRef listMissingACs_RefNo As List(Of Integer), ByRef listMissingAPs As List(Of String), ByRef sAP As String)
        'Use to show a report with integrated message lists for each message line

        sTitle_Bar = sTitleBar
        sTitle_Report = sTitle
        ' Each pass removes one CR LF pair, so "Title" followed by two line breaks becomes
        ' "Title".
        Do While sTitle_Report.EndsWith(vbCrLf)
            sTitle_Report = sTitle_Report.Substring(0, sTitle_Report.Length - 2)
        Loop
        listReport.Clear()
        For Each s1 As String In listMsg
            listReport.Add(s1)
        Next

        'Remove any extraneous blank lines from the beginning
        Do While listReport.Count > 0 AndAlso listReport(0) = ""
            listReport.RemoveAt(0)
        Loop


        If listMissingACs_RefNo IsNot Nothing AndAlso listMissingACs_RefNo.Count > 0 Then
            listReport.Add("The flight plans refer to the following aircraft reference numbers not in the Aircraft List:" + Utilities.UniqueListMsg(listMissingACs_RefNo, True))
        End If

        If listMissingAPs IsNot Nothing AndAlso listMissingAPs.Count > 0 Then
            listReport.Add("The following airport(s): " + Utilities.UniqueListMsg(listMissingAPs, False) + " are not in ""AirportList.dat"".  " + sAP)
        End If
        ' Opening is deferred to a 10 ms tick so the form is built from the message loop after the
        ' caller returns.
        Utilities.MakeTimer(tmrReport, 10, AddressOf OpenReport)
    End Sub

    Private Shared Sub OpenReport(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Stopped first so the report opens only once.
        tmrReport.Stop()
        tmrReport.Dispose()
        frmReport = New Report
        frmReport.Text = sTitle_Bar
        frmReport.lblReport.Text = sTitle_Report
        For Each s2 As String In listReport
            Dim nStart As Integer = 0
            Dim nIdx As Integer
            'Search for any existing carriage returns and pick up the blocks of lines in the report that way to enter into the report
            Do
                ' A message that holds line breaks becomes several text box lines. For example,
                ' "a" CR LF "b" gives "a" and "b", each ending in CR LF.
                nIdx = s2.Substring(nStart).IndexOf(vbCrLf)
                If nIdx >= 0 Then
                    With frmReport.tbReport
                        .Text += s2.Substring(nStart, nIdx) + vbCrLf
                    End With
                    nStart += (nIdx + 2)
                Else
                    'If none exist, then this is the last segment before the line gets merged into the next
                    With frmReport.tbReport
                        .Text += s2.Substring(nStart) + vbCrLf
                    End With
                    Exit Do

                End If
            Loop
        Next
        frmReport.Show()
        frmReport.lblReport.Focus()
        Beep()
    End Sub

    Private Sub Report_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Matches the screen to the number of columns in the report
        Me.ClientSize = New Size(Math.Max(Me.lblReport.Width + btnPrint.Width + 10 + CInt(tbReport.Location.X * 2), Me.tbReport.Width), Me.ClientSize.Height)
        ResizeReport(Nothing, Nothing)
    End Sub

    Private Sub ResizeReport(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim szClient As Size = Me.ClientSize
        With szClient

            ' The text box keeps its left margin on both sides. Below it, room is left for the
            ' button plus 25.
            .Width -= tbReport.Location.X + tbReport.Location.X
            lblReport.Location = New System.Drawing.Point(tbReport.Location.X + (.Width - lblReport.Size.Width) \ 2, lblReport.Location.Y)
            .Height -= tbReport.Location.Y + btnPrint.Height + 25
            tbReport.Size = szClient
            btnPrint.Location = New System.Drawing.Point((tbReport.Width - btnPrint.Width) \ 2, tbReport.Location.Y + .Height + 12)
        End With

    End Sub

    Private Sub Report_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    'routines to print report below
    Dim i_PrintPage As Integer
    Dim nPage_PrintPage As Integer
    Dim lines_PrintPage() As String
    Dim font_PrintPage, font_PrintPage_Title As Font

    ''' <summary>
    ''' Called once per page. Progress is carried between calls in i_PrintPage and nPage_PrintPage.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, _
       ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
       Handles PrintDocument1.PrintPage
        'Document for text printing
        Dim nTop, nLine, nRows, nLeft, nHeight As Integer
        nLeft = 50
        nTop = 40

        'Setup global framework for reading print layout on page
        ' The page is drawn in points on both runtimes (Mono's print Graphics draws in points
        ' whatever its PageUnit says, and has an empty VisibleClipBounds).
        e.Graphics.PageUnit = GraphicsUnit.Point
        nHeight = font_PrintPage.GetHeight(e.Graphics)
        ' PageBounds is in 1/100 inch, so 72/100 of it is the page height in points. For example,
        ' an A4 page of 1169 gives 841 points, and a line height of 11 gives (841-80)/11, which
        ' rounds to 69 rows. Text starts at row 2, and page 1 gives two more rows to the report
        ' title.
        nRows = (e.PageBounds.Height * 72 / 100 - nTop - 40) / nHeight

        nLine = 2

        'Print heading (Title) and Report Title for page 1
        If nPage_PrintPage = 1 Then
            e.Graphics.DrawString(Me.Text, _
                font_PrintPage_Title, Brushes.Black, _
                nLeft + 25, nTop)
            If lblReport.Text <> "" Then
                e.Graphics.DrawString(lblReport.Text, _
                   Me.Font, Brushes.Black, _
                   nLeft, nTop + nLine * nHeight)
                nLine += 2
            End If
        Else
            e.Graphics.DrawString(Me.Text & " (con't)", _
                font_PrintPage_Title, Brushes.Black, _
                nLeft + 25, nTop)
        End If

        Do While i_PrintPage <= lines_PrintPage.GetUpperBound(0) And nLine < nRows
            e.Graphics.DrawString(lines_PrintPage(i_PrintPage), Me.Font, _
              Brushes.Black, nLeft, nTop + nLine * nHeight)
            nLine += 1
            i_PrintPage += 1
        Loop

        nPage_PrintPage += 1
        ' Setting this true makes PrintPage run again for the next page.
        e.HasMorePages = (i_PrintPage <= lines_PrintPage.GetUpperBound(0))
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Reset before every print, because PrintPage continues from these fields. The fonts are
        ' disposed only after Print has finished all pages.
        i_PrintPage = 0
        nPage_PrintPage = 1
        lines_PrintPage = Split(tbReport.Text, vbCrLf)
        font_PrintPage = New Font("Arial", 9, FontStyle.Regular)
        font_PrintPage_Title = New Font("Arial", 10, FontStyle.Bold)
        PrintDocument1.Print()
        font_PrintPage.Dispose()
        font_PrintPage_Title.Dispose()
    End Sub
End Class

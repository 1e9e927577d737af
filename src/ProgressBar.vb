''' <summary>
''' Two independent progress windows share this class through shared fields. Each window opens only
''' after a 500 ms timer tick, so a task that ends sooner never shows one. Values set before then
''' are kept and applied when the window opens.
''' </summary>
Public Class ProgressBar

    'Progress Bar is called to display progress on a lengthy task and an option to abort it.  See PBAIFP database.dat batch process for a good example
    ' Two progress bars are open at one time with their relevant subroutine.  Since these are called recursively (e.g. airport location within massive imports)
    ' ProgressBar 1 is used for wholesale operations like importing flight paths, adding a power airport, etc.
    ' ProgressBar 2 is used to reset values during abort processes
    '
    ' One way of delaying the open of the progressbar significantly (like importing the flight plans, etc.
    ' is to set a timer which checks the counters after the requested time.  

    ' This allows the foreground to continue processing without message box interruption on the opening of this form.

    Private Shared nPBMax_1 As Long = 0
    Private Shared nPBValue_1 As Long = 0
    Private Shared sPBInform_1 As String = ""
    Private Shared sPBOwner_1 As String = ""
    Private Shared frmProgressBar_1 As ProgressBar = Nothing


    Private Shared nPBMax_2 As Long = 0
    Private Shared nPBValue_2 As Long = 0
    Private Shared sPBInform_2 As String = ""
    Private Shared sPBOwner_2 As String = ""
    Private Shared frmProgressBar_2 As ProgressBar = Nothing

    Private Shared tmrPB_1 As Timer = Nothing
    Private Shared tmrPB_2 As Timer = Nothing
    Private Shared listPB As New List(Of ProgressBar)

    ''' <summary>
    ''' Also true while the window is still waiting on its timer and not yet shown.
    ''' </summary>
    Public Shared Function IsProgressBarOpen_1() As Boolean
        'Returns true if the progressbar is currently open
        If frmProgressBar_1 Is Nothing AndAlso tmrPB_1 Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' A negative nMax makes OpenPB run the bar as a looping indicator with a maximum of 50.
    ''' </summary>
    Public Shared Sub NewProgressBar_1(ByVal nMax As Long, ByVal sInform As String, ByVal sOwner As String)
        'Initializes all the values necessary to set up the progress bar and starts the timer to get the progress bar opened

        nPBMax_1 = nMax
        nPBValue_1 = 0
        sPBInform_1 = sInform
        sPBOwner_1 = sOwner
        Utilities.MakeTimer(tmrPB_1, 500, AddressOf CreateProgressBar_1)

        ' Clearing the flag here means an abort from an earlier task does not stop the new one.
        Common.bAbort = False ' set the global to notify all pgms that this variable is now in use and should be waited upon

    End Sub

    Public Shared Sub NewProgressBar_2(ByVal nMax As Long, ByVal sInform As String, ByVal sOwner As String)
        'Initializes all the values necessary to set up the progress bar and starts the timer to get the progress bar opened

        nPBMax_2 = nMax
        nPBValue_2 = 0
        sPBInform_2 = sInform
        sPBOwner_2 = sOwner
        Utilities.MakeTimer(tmrPB_2, 500, AddressOf CreateProgressBar_2)

        Common.bAbort = False ' set the global to notify all pgms that this variable is now in use and should be waited upon

    End Sub


    ''' <summary>
    ''' Runs on a timer tick and creates the window once, using the values gathered since
    ''' NewProgressBar_1.
    ''' </summary>
    Public Shared Sub CreateProgressBar_1(ByVal sender As Object, ByVal e As System.EventArgs)
        'Used to call the progress bar at the timed interval
        Utilities.ClearTimer(tmrPB_1)
        If frmProgressBar_1 Is Nothing Then
            frmProgressBar_1 = New ProgressBar
            OpenPB(frmProgressBar_1, nPBMax_1, nPBValue_1, sPBInform_1, sPBOwner_1)
        End If
        ' The caller's work runs on the UI thread, so this lets the new window paint.
        Application.DoEvents()
    End Sub

    Public Shared Sub CreateProgressBar_2(ByVal sender As Object, ByVal e As System.EventArgs)
        'Used to call the progress bar at the timed interval
        Utilities.ClearTimer(tmrPB_2)
        If frmProgressBar_2 Is Nothing Then
            frmProgressBar_2 = New ProgressBar
            OpenPB(frmProgressBar_2, nPBMax_2, nPBValue_2, sPBInform_2, sPBOwner_2)
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Pass -1 for nMax or nValue, or "" for sInform, to leave that value unchanged. Before the
    ''' window opens, the values are only stored.
    ''' </summary>
    Public Shared Sub UpdateProgressBar_1(ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String)
        'updates the progress bar with the current value and the message reporting all tasks conducted
        If frmProgressBar_1 IsNot Nothing Then
            ' Keeps keyboard focus on Abort while the caller's loop holds the UI thread.
            frmProgressBar_1.btnAbort.Focus()
            ModifyPB(frmProgressBar_1, nMax, nValue, sInform)
        Else
            'The format has to be set up before it is reset in the call.  This is how it works.
            If nMax <> -1 Then
                nPBMax_1 = nMax
            End If
            If nValue <> -1 Then
                nPBValue_1 = nValue
            End If
            If sInform <> "" Then
                sPBInform_1 = sInform
            End If
        End If
    End Sub

    Public Shared Sub UpdateProgressBar_2(ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String)
        'updates the progress bar with the current value and the message reporting all tasks conducted
        If frmProgressBar_2 IsNot Nothing Then
            frmProgressBar_2.btnAbort.Focus()
            ModifyPB(frmProgressBar_2, nMax, nValue, sInform)
        Else
            'The format has to be set up before it is reset in the call.  This is how it works.
            If nMax <> -1 Then
                nPBMax_2 = nMax
            End If
            If nValue <> -1 Then
                nPBValue_2 = nValue
            End If
            If sInform <> "" Then
                sPBInform_2 = sInform
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zero or negative steps are ignored, but messages are still pumped. Before the window opens,
    ''' the stored value grows without a limit and is clamped when OpenPB shows it.
    ''' </summary>
    Public Shared Sub IncProgressBar_1(ByVal nInc As Integer)
        'Increment the progress bar by a set amount (i.e. + 1, + 5, ...)
        If nInc > 0 Then
            If frmProgressBar_1 IsNot Nothing Then
                frmProgressBar_1.btnAbort.Focus()
                IncrementPB(frmProgressBar_1, nInc)
            Else
                nPBValue_1 += nInc
            End If
        End If
        Application.DoEvents()
    End Sub

    Public Shared Sub IncProgressBar_2(ByVal nInc As Integer)
        'Increment the progress bar by a set amount (i.e. + 1, + 5, ...)
        If nInc > 0 Then
            If frmProgressBar_2 IsNot Nothing Then
                frmProgressBar_2.btnAbort.Focus()
                IncrementPB(frmProgressBar_2, nInc)
            Else
                nPBValue_2 += nInc
            End If
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Closing the form raises Form_Closing, which empties the slot. Stopping the timer keeps a
    ''' pending window from ever appearing.
    ''' </summary>
    Public Shared Sub CloseProgressBar_1()
        'Closes the progress bar, or in the negative case, the timer if the progress bar is already open
        If frmProgressBar_1 IsNot Nothing Then
            frmProgressBar_1.Close()
        End If
        Utilities.ClearTimer(tmrPB_1)
    End Sub

    Public Shared Sub CloseProgressBar_2()
        'Closes the progress bar, or in the negative case, the timer if the progress bar is already open
        If frmProgressBar_2 IsNot Nothing Then
            frmProgressBar_2.Close()
        End If
        If tmrPB_2 IsNot Nothing Then
            tmrPB_2.Stop()
            tmrPB_2.Dispose()
        End If
    End Sub

    Public Shared Sub CloseProgressBars()
        'Closes all open progress bars
        CloseProgressBar_1()
        CloseProgressBar_2()
    End Sub

    Private Sub ProgressBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CenterInform(Me)
    End Sub

    ''' <summary>
    ''' Any form that is not in slot 1 is treated as slot 2. Clearing the slot lets the next
    ''' NewProgressBar call create a fresh window.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Allows the form to be redisplayed again
        listPB.Remove(Me)
        If sender Is frmProgressBar_1 Then
            frmProgressBar_1.Dispose()
            frmProgressBar_1 = Nothing
            Utilities.ClearTimer(tmrPB_1)
        Else
            frmProgressBar_2.Dispose()
            frmProgressBar_2 = Nothing
            If tmrPB_2 IsNot Nothing Then
                tmrPB_2.Stop()
                tmrPB_2.Dispose()
            End If
        End If
    End Sub

    Private Shared Sub OpenPB(ByVal pb As ProgressBar, ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String, ByVal sOwner As String)

        'Format and open the progress bar
        pb.Text = "AI Flight Planner"
        pb.Top = Main_Panel.Top + CInt(Main_Panel.Size.Height / 5 * listPB.Count)
        pb.Left = Main_Panel.Left + CInt(Main_Panel.Size.Width / 5 * listPB.Count)
        listPB.Add(pb)
        pb.lblInform.Text = sInform

        ' ProgressBar.Maximum is an Integer. For example, 3,000,000,000 becomes 2,147,483,647.
        If nMax >= 0 Then
            If nMax > Integer.MaxValue Then
                nMax = Integer.MaxValue '2,147,483,647(231 - 1) the max value of the pb
            End If
        Else
            ' If we don't enter the maximum value, assume 50 and auto-increment the pb every 100 ms
            nMax = 50
            If pb Is frmProgressBar_1 Then
                Utilities.MakeTimer(tmrPB_1, 100, AddressOf pb.AutoIncrementPB)
            Else
                Utilities.MakeTimer(tmrPB_2, 100, AddressOf pb.AutoIncrementPB)
            End If
        End If

        ' Maximum is set before Value because Value must lie within Minimum..Maximum. A negative
        ' nValue leaves the bar at 0.
        pb.pbPB.Maximum = CInt(nMax)
        pb.pbPB.Minimum = 0

        If nValue > pb.pbPB.Maximum Then
            pb.pbPB.Value = pb.pbPB.Maximum
        ElseIf nValue >= 0 Then
            pb.pbPB.Value = CInt(nValue)
        End If

        pb.Show()

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' A negative nMax keeps the current maximum. A value above the maximum is shown as full.
    ''' </summary>
    Private Shared Sub ModifyPB(ByVal pb As ProgressBar, ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String)

        If nMax >= 0 Then
            If nMax > Integer.MaxValue Then
                nMax = Integer.MaxValue '2,147,483,647(231 - 1) the max value of the pb
            End If
            pb.pbPB.Maximum = CInt(nMax)
        End If

        If nValue > pb.pbPB.Maximum Then
            pb.pbPB.Value = pb.pbPB.Maximum
        ElseIf nValue >= 0 Then
            pb.pbPB.Value = CInt(nValue)
        End If

        If sInform <> "" Then
            pb.lblInform.Text = sInform
            ' The label sizes itself to its text, so it is centred again after each change.
            CenterInform(pb)
        End If

    End Sub

    ''' <summary>
    ''' Clamps at Maximum. For example, value 48, maximum 50 and step 5 gives 50.
    ''' </summary>
    Private Shared Sub IncrementPB(ByVal pb As ProgressBar, ByVal nInc As Integer)

        If pb.pbPB.Value + nInc <= pb.pbPB.Maximum Then
            pb.pbPB.Value += nInc
        Else
            pb.pbPB.Value = pb.pbPB.Maximum
        End If
        Application.DoEvents()

    End Sub

    Private Sub AutoIncrementPB(ByVal sender As Object, ByVal e As System.EventArgs)
        'This is a timer used to provide a background indicator of the sub still being processed

        Dim pb As ProgressBar
        If sender Is tmrPB_1 Then
            pb = frmProgressBar_1
        Else
            pb = frmProgressBar_2
        End If

        ' At the maximum the bar wraps to 0, so it keeps moving while no real total is known.
        If pb.pbPB.Value < pb.pbPB.Maximum Then
            pb.pbPB.Value += 1
        Else
            pb.pbPB.Value = 0
        End If

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Uses the outer form width, borders included. For example, a form 500 wide and a label 46
    ''' wide give X = 227.
    ''' </summary>
    Private Shared Sub CenterInform(ByVal pb As ProgressBar)
        Dim p As Point = pb.lblInform.Location
        Dim nWidthLabel As Integer = pb.lblInform.Size.Width
        p.X = (pb.Size.Width - nWidthLabel) \ 2
        pb.lblInform.Location = p
    End Sub

    ''' <summary>
    ''' This only raises the shared flag. The running task must check Common.bAbort and stop itself.
    ''' </summary>
    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        Common.bAbort = True
    End Sub
End Class

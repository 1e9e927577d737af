Friend Class SelectFromList
    Private Shared bBtnClicked As Boolean                               'True if Button clicked; Selects list items
    Private Shared frmListSelect As SelectFromList = Nothing
    Private Shared pLocation As Point
    Private Shared listComboBoxItems As New List(Of String)            'Combobox items
    Private processOnSelect As OnSelect
    Private processOnGo As Common.OnGo
    Private bStayOpen As Boolean                                        'True if allowing other user input actions
    Private Shared listPass As List(Of Object)                          'An object to be passed back and forth via the selectfromlist form


    '******************************************************************
    '            INITIALIZATION
    Friend Shared Function Open(sTitle As String, ByRef list As List(Of String), _
                                ByRef listPass_ As List(Of Object), _
                                sLabel_BtnGo As String, sLabel_Btn2 As String, ByRef sInstructions As String, _
                                selectionmode As SelectionMode, _
                                pLocation_ As Point, _
                                bStayOpen_ As Boolean, _
                                Optional sComboBox As String = "", _
                                Optional ByRef processOnSelect_ As OnSelect = Nothing, Optional ByRef processOnGo_ As Common.OnGo = Nothing _
                                ) As List(Of Integer)
        'PURPOSE: Show a form with a list and buttons, as well as initialize variables
        Dim listSelected As New List(Of Integer)
        pLocation = pLocation_
        ' These are shared, so the most recent Open sets the values every handler sees. OnSelect
        ' takes listPass ByRef and can replace it.
        listPass = listPass_

        'Start the form
        If IsNothing(frmListSelect) Then frmListSelect = New SelectFromList()

        'Set variables
        frmListSelect.processOnSelect = processOnSelect_
        frmListSelect.processOnGo = processOnGo_
        frmListSelect.bStayOpen = bStayOpen_


        'Configure Dialog
        frmListSelect.lblTitle.Text = sTitle
        'Populate the list
        For n = 0 To list.Count - 1
            ' A stay-open form that is still open is reused, so these items are added after its
            ' existing entries.
            frmListSelect.lbList.Items.Add(list(n))
        Next
        frmListSelect.lbList.SelectionMode = selectionmode
        If sInstructions <> "" Then
            frmListSelect.lblMessage.Text = sInstructions
        Else
            frmListSelect.lblMessage.Text = ""
            frmListSelect.lblMessage.Visible = False
        End If
        'Combobox: Add sComboBox to items after any operator added into the List
        If sComboBox <> "" Then
            frmListSelect.cbSelect.Items.Clear()
            For Each s In listComboBoxItems
                frmListSelect.cbSelect.Items.Add(s)
            Next
            frmListSelect.cbSelect.Text = sComboBox
        Else
            ' With no preset search, ConfigureDialog reserves no space for the search row.
            frmListSelect.cbSelect.Visible = False
            frmListSelect.btnUseIt.Visible = False
        End If
        frmListSelect.btnGo.Text = sLabel_BtnGo
        If sLabel_Btn2 <> "" Then
            frmListSelect.btn2.Text = sLabel_Btn2
        Else
            ' A hidden btn2 makes ConfigureDialog centre btnGo on its own.
            frmListSelect.btn2.Visible = False
        End If
        ' Reset on every Open so a click from an earlier showing is not reused.
        bBtnClicked = False

        'Display and get selected items
        If frmListSelect.bStayOpen Then 'STAY OPEN and continue running
            ' Show returns at once, so Open returns an empty list here and selections reach the
            ' caller only through processOnGo.
            frmListSelect.Show()
        Else 'PAUSE CODE UNTIL THE DIALOG CLOSES
            frmListSelect.ShowDialog()  'WAIT
            ' Only a button or a double-click sets this flag, so closing with the X returns an
            ' empty list.
            If bBtnClicked Then
                For Each i As Integer In frmListSelect.lbList.SelectedIndices
                    listSelected.Add(i)
                Next
            End If
            ' The modal path disposes here, while Form_Closing disposes only in stay-open mode, so
            ' the next Open builds a new form.
            frmListSelect.Dispose()
            frmListSelect = Nothing
        End If

        Return listSelected
    End Function


    Friend Shared Function IsDialogOpen() As Boolean
        'PURPOSE: Return True if the SelectFromList dialog is open
        Return Not IsNothing(frmListSelect)
    End Function

    Friend Shared Sub CloseDialog()
        'PURPOSE: Close the form should it be open
        If Not IsNothing(frmListSelect) Then
            frmListSelect.Close()
        End If
    End Sub

    Private Sub ListSelect_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        'PURPOSE: CUstomizes the form
        ConfigureDialog()

        ' If there is no search history yet but a preset search text exists, one search runs so
        ' the list opens already filled.
        If cbSelect.Items.Count = 0 And cbSelect.Text.Trim <> "" Then btnUseIt_Click(Nothing, Nothing) 'Perform one search to show list

        EnableControls()
    End Sub

    Private Sub ConfigureDialog()
        'Purpose: Adjust listbox so that it is the correct width and height
        '         Adjust form width & height to be the right ratio
        '         Adjust location of Labels & Controls
        Dim g As Graphics = Me.CreateGraphics()

        'Determine WIDTH and HEIGHT.
        If pLocation.X > 0 Then Me.Location = pLocation

        'Apply TEXT
        Me.Text = "AI Flight Planner"

        'Calculate the width to display the largest item.
        Dim wid As Single = 0
        For Each itm As String In lbList.Items
            wid = Math.Max(wid, g.MeasureString(itm, lbList.Font).Width)
        Next

        Dim newWidth As Integer
        Dim y_listNext = lblTitle.Location.Y + lblTitle.Height + 15
        lbList.Location = New Point(lbList.Location.X, y_listNext)
        ' Width is the widest item, capped at half the working-area width but never less than the
        ' wider label plus 25. For example, a 500 px item on a 1920 px screen with a 100 px label
        ' gives max(min(500, 960), 125) = 500.
        lbList.Width = Math.Max(Math.Min(wid, CSng(Screen.GetWorkingArea(Me).Width \ 2)), CSng(Math.Max(lblTitle.Width, lblMessage.Width) + 25))
        ' The list is always at least 5 rows high and at most half the screen. For example, 3
        ' items at ItemHeight 13 give 13 * 5 + 5 = 70.
        lbList.Height = Math.Min(Screen.GetWorkingArea(Me).Height \ 2, lbList.ItemHeight * Math.Max(5, lbList.Items.Count) + 5)
        'Determine Form Width: Larger of the listbox width or the titlebar width
        newWidth = (Math.Max(lblMessage.Width + 50, lbList.Width + lbList.Location.X * 2))

        'Move controls to new location (do here bc add end code FIRST
        y_listNext += lbList.Height + 20 'Increase location for the next controls below the listbox
        If lblMessage.Text <> "" Then   'Make sure the label isn't simply empty because not instructions needed
            lblMessage.Location = New Point((newWidth - lblMessage.Width) \ 2, y_listNext)
            y_listNext += lblMessage.Height + 10
        End If
        If cbSelect.Visible Then
            cbSelect.Location = New Point(lbList.Location.X, y_listNext)
            btnUseIt.Location = New Point(lbList.Location.X + lbList.Width - btnUseIt.Width, cbSelect.Location.Y - 4)
            cbSelect.Width = lbList.Width - btnUseIt.Width - 20
            y_listNext += cbSelect.Height + 20
        End If
        ' The 50 px bottom band holds the buttons, which sit 20 px above the bottom edge.
        Me.ClientSize = New Size(newWidth, y_listNext + 50)
        lblTitle.Location = New Point((ClientSize.Width - lblTitle.Width) \ 2, lblTitle.Location.Y)    'Center the title
        btnGo.Size = New Size(CInt(g.MeasureString(btnGo.Text, lbList.Font).Width) + 20, btnGo.Height)
        If btn2.Visible Then
            btn2.Size = New Size(CInt(g.MeasureString(btn2.Text, lbList.Font).Width) + 20, btnGo.Height)
            ' The two buttons are centred as a pair with a 50 px gap. For example, width 400,
            ' btnGo 100 and btn2 90 give X = (400 - 100 - 90 - 50) / 2 = 80, and btn2 sits at 230.
            btnGo.Location = New Point(CInt((ClientSize.Width - btnGo.Width - btn2.Width - 50) / 2), ClientSize.Height - btnGo.Height - 20)
            btn2.Location = New Point(btnGo.Location.X + btnGo.Width + 50, btnGo.Location.Y)
        Else    'Only have the btnGo so center it on the form; The btnGo/btn1 is either LEFT or CENTER, but never RIGHT
            btnGo.Location = New Point(CInt((ClientSize.Width - btnGo.Width) / 2), ClientSize.Height - btnGo.Height - 20)
        End If
        g.Dispose()
    End Sub

    '******************************************************************
    '           FORM
    Private Sub Form_Closing(sender As Object, e As System.EventArgs) Handles MyBase.FormClosing
        'PURPOSE: Closing the form as normal or user clicks "X" in the corner of the window.
        If bStayOpen Then
            ' Clearing the shared reference makes IsDialogOpen return False and lets the next Open
            ' create a new form.
            frmListSelect.Dispose()
            frmListSelect = Nothing
        End If
    End Sub

    '******************************************************************
    '            EVENTS
    Private Sub EnableControls()
        'Purpose: Enable controls
        '1-BtnGo
        btnGo.Enabled = lbList.SelectedIndex >= 0
    End Sub

    Private Sub lbList_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lbList.SelectedIndexChanged
        ' Go is enabled only while something is selected. btn2 is never disabled.
        btnGo.Enabled = (lbList.SelectedIndex <> -1)
    End Sub

    '-----------------------CBSELECT
    Private Sub cbselect_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cbSelect.KeyPress
        'PURPOSE: If the user hits the ENTER Button functionality is replaced with btnUseIt_Click
        If e.KeyChar = CChar(ChrW(13)) Then
            ' Marking the key handled stops further processing of Enter; the search runs instead.
            e.Handled = True
            btnUseIt_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub btnUseIt_Click(sender As Object, e As System.EventArgs) Handles btnUseIt.Click
        'Purpose: Perform cbselect function (search) 
        '         Handles combobox textchange and button use it
        Dim listItems As List(Of String) = Nothing

        'Check if adding new item to listComboBox (Use the lbList for the search bc can't scroll into .item as doesn't exist)
        If cbSelect.FindStringExact(cbSelect.Text) < 0 Then    'Not in combobox.items list so add
            ' The search text goes to the front of the shared history, which outlives this form.
            ' FindStringExact ignores case, so a text differing only in case is not added again.
            listComboBoxItems.Insert(0, cbSelect.Text)         'Add to the Search List which is the FIRST ITEM of the listbox
            cbSelect.Items.Insert(0, cbSelect.Text)
            cbSelect.SelectedIndex = 0
        End If

        'Update list
        If Not IsNothing(processOnSelect) Then listItems = processOnSelect(cbSelect.Text, listPass, Me.Location)             'Perform SEARCH and get items that start with search text 

        'Update ListBox items to display all search matches
        lbList.Items.Clear()
        ' Nothing from the handler, or no handler at all, leaves the list empty and shows the
        ' message. An empty list shows no message.
        If Not IsNothing(listItems) Then
            For Each s As String In listItems
                lbList.Items.Add(s)
            Next
            ' The layout is recomputed for the new items, which can change the list and form size.
            ConfigureDialog()
        Else
            MsgBox("No installed aircraft match the entered criteria.")
        End If

        EnableControls()
    End Sub

    Private Sub btnGo_Click(sender As Object, e As System.EventArgs) Handles btnGo.Click, btn2.Click, lbList.MouseDoubleClick
        'PURPOSE: User clicks the BtnGo
        '         This occurs whether the form LoadDialog or another method calls AddItem to byRef add items to lbList
        'Processing starts with list index AFTER the last item (which may be new)
        Dim listSelected As New List(Of Integer)
        ' In stay-open mode with a handler, the selection goes to processOnGo and the form stays
        ' open. Otherwise the form closes.
        If bStayOpen And Not IsNothing(processOnGo) Then
            'Dont call processOnGo_Invoke in form AIFP as causing Common to call selectfrom list twice which freezes after first iteration

            'Populate listBoxSelected with the selected items
            For Each i As Integer In frmListSelect.lbList.SelectedIndices
                listSelected.Add(i)
            Next
            processOnGo(listPass, listSelected)                 'INVOKE LOOP and process all items found in Sub Open until no more listBoxSelects found. Calls Common's getAircraft routine
        Else
            ' The second button clears the selection but still sets bBtnClicked, so Open returns
            ' an empty list.
            If sender Is btn2 Then lbList.SelectedIndex = -1
            bBtnClicked = True
            Close()
        End If
    End Sub


    ''' <summary>
    ''' Returns the items to display. Nothing means no match.
    ''' </summary>
    Public Delegate Function OnSelect(sSearchString As String, ByRef listPass As List(Of Object), pLocation As Point) As List(Of String)
End Class

''' <summary>
''' Runs a modal tree-picker dialog. The user checks or selects nodes in one of two trees: a
''' country/state/city/airport tree built from '|'-delimited airport records, or a drive/folder/file
''' tree. A caller calls Initialize, sets the shared flags, captions and delegates, then calls
''' ShowTree; the form's Load lays out the controls and fills the root level. Both trees load
''' children lazily: each unexpanded node carries one blank-text placeholder child, which the
''' AfterExpand handler replaces with real children. Check changes cascade down to children and up
''' to parents. Go walks the tree with GetCheckedNodes, filling listSelected with file and folder
''' paths or, for airports, handing record indices to pCheckedNode_AP.
''' </summary>
Public Class TreeView
    ''' <summary>
    ''' Selects which of the two tree kinds tv_Load, the expand handlers and GetCheckedNodes use.
    ''' The airport flag wins when both are True, and when neither is set Load closes the form at
    ''' once.
    ''' </summary>
    Public Shared bTree_Airport As Boolean = False, bTree_Path As Boolean = False
    Public Shared sTitle As String = "", sInstructions As String = ""
    ''' <summary>
    ''' bCheckboxes turns on tree check boxes; without them the selected node stands in for a
    ''' checked one in EnableControls and GetCheckedNodes. bFiles and bFolders decide whether file
    ''' paths and folder paths go into listSelected. With bMultiSelect False, a new check clears the
    ''' previous one.
    ''' </summary>
    Public Shared bCheckboxes As Boolean = False, bFiles As Boolean = False, bFolders As Boolean = False, bMultiSelect As Boolean = False
    ''' <summary>
    ''' Initial states of the four optional check boxes. The CheckedChanged handlers write the
    ''' user's choices back here so the caller can read them after ShowTree returns; an empty
    ''' caption in sChkUser1..4 hides that box.
    ''' </summary>
    Public Shared bChkUser1 As Boolean = False, bChkUser2 As Boolean = False, bChkUser3 As Boolean = False, bChkUser4 As Boolean = False
    Public Shared sChkUser1 As String = "", sChkUser2 As String = "", sChkUser3 As String = "", sChkUser4 As String = ""
    ''' <summary>
    ''' An empty sBtnGo hides the Go button. With bExitOnDblClick, double-clicking the selected node
    ''' acts as a Go click.
    ''' </summary>
    Public Shared sBtnGo As String = "", bExitOnDblClick As Boolean = False
    ''' <summary>
    ''' Output of the dialog: the file and folder paths gathered by the path tree when Go is
    ''' clicked. GetCheckedNodes clears it at the start of each collection.
    ''' </summary>
    Public Shared listSelected As New List(Of String)

    ''' <summary>
    ''' Index of an airport record, as passed to listAirport.GetAirportData_Index, whose
    ''' country/state/city branch is expanded when the airport tree loads; -1 opens nothing.
    ''' </summary>
    Public Shared nOpenAtIndex_AP As Integer = -1
    ''' <summary>
    ''' AfterCheck_AP swaps pOnCheck_AP into pCheckedNode_AP for a click on a leaf. pCheckedNode_AP
    ''' is what Nodes_AP calls with the record index of each record under a checked node.
    ''' </summary>
    Public Shared pOnCheck_AP As ProcessCheckedNode_AP = Nothing
    Public Shared pCheckedNode_AP As ProcessCheckedNode_AP = Nothing
    ''' <summary>
    ''' Supplies records in tree order through a shared cursor; Initialize points it at
    ''' GetBaseAirportData. pAirportNameNodeText may add text to an airport node's caption, as
    ''' Nodes_AP shows.
    ''' </summary>
    Public Shared pGetAirportData As GetAirportData = Nothing
    Public Shared pAirportNameNodeText As MakeAirportNameNodeText = Nothing
    ''' <summary>
    ''' sOpenAtPath names a path to expand to and select on load; Populate_tv_Path clears it once a
    ''' drive matches. sFileTemplate is the wildcard passed to every file listing.
    ''' </summary>
    Public Shared sOpenAtPath As String = "", sFileTemplate As String = ""
    ''' <summary>
    ''' Grading filters for the path tree. For folders, a negative result hides the folder, zero
    ''' shows it only if it has subfolders or a qualifying file, and a positive result marks it as
    ''' qualifying as a whole. For files, positive includes and zero leaves out; a negative result
    ''' also leaves the file out of an expanded node, but it ends the collection when Go is clicked.
    ''' </summary>
    Public Shared pQualify_File As ProcessQualify_File = Nothing
    Public Shared pQualify_Dir As ProcessQualify_Dir = Nothing

    Public Delegate Function ProcessFormClosing() As Boolean
    ''' <summary>
    ''' Fills aplist with the record at nIndex, or at nIndex+1 (advancing the cursor) when bNext is
    ''' True, and returns False when there is no record to read. Populate_tv_AP and Nodes_AP loop
    ''' while it returns True.
    ''' </summary>
    Public Delegate Function GetAirportData(ByRef aplist As String(), ByRef nIndex As Integer, ByRef bNext As Boolean) As Boolean
    Public Delegate Sub ProcessCheckedNode_AP(ByVal nIndex As Integer)
    ''' <summary>
    ''' Given an airport record, returns extra caption text; a result starting with '!' checks the
    ''' new node and appends the rest.
    ''' </summary>
    Public Delegate Function MakeAirportNameNodeText(ByRef sAirportData() As String) As String
    Public Delegate Function ProcessQualify_Dir(ByRef sPath As String) As Integer
    Public Delegate Function ProcessQualify_File(ByRef sPath As String) As Integer

    ''' <summary>
    ''' Caption shown for a country field of '-'; Nodes_AP maps it back to '-' when matching
    ''' records.
    ''' </summary>
    Private Const NOCOUNTRY As String = "-Unspecified"
    ''' <summary>
    ''' The node last expanded or collapsed by a (+/-) click. Expand_Collapse uses these so it does
    ''' not undo that toggle when the same click also selects the node.
    ''' </summary>
    Private tvnJustExpanded As TreeNode = Nothing
    Private tvnJustCollapsed As TreeNode = Nothing

    ''' <summary>
    ''' Restores every shared setting to its default. Call it before setting flags for a new dialog,
    ''' because the fields are shared and keep the previous caller's values. It turns bMultiSelect
    ''' on, whereas the field's initial value is False, and it makes GetBaseAirportData the record
    ''' source.
    ''' </summary>
    Public Shared Sub Initialize()
        bTree_Airport = False
        bTree_Path = False
        sTitle = ""
        sInstructions = ""
        bCheckboxes = False
        bFiles = False
        bFolders = False
        bMultiSelect = True
        bChkUser1 = False
        bChkUser2 = False
        bChkUser3 = False
        bChkUser4 = False
        sChkUser1 = ""
        sChkUser2 = ""
        sChkUser3 = ""
        sChkUser4 = ""
        sBtnGo = ""
        bExitOnDblClick = False
        listSelected.Clear()
        nOpenAtIndex_AP = -1
        pGetAirportData = AddressOf GetBaseAirportData
        pAirportNameNodeText = Nothing
        pCheckedNode_AP = Nothing
        pOnCheck_AP = Nothing
        sOpenAtPath = ""
        sFileTemplate = "*.*"
        pQualify_Dir = Nothing
        pQualify_File = Nothing
    End Sub

    ''' <summary>
    ''' Shows the form modally and disposes it; on return the results are in listSelected and
    ''' bChkUser1..4.
    ''' </summary>
    Public Shared Sub ShowTree()

        Dim frmTV As New TreeView
        frmTV.ShowDialog()
        frmTV.Dispose()
        frmTV = Nothing

    End Sub

    ''' <summary>
    ''' Stacks the controls top to bottom, with pt as a running cursor. The help label and the
    ''' optional instructions are centred horizontally, followed by the tree, the check boxes and
    ''' the Go button, each placed 10 pixels below the previous one. The form is then sized to end
    ''' 50 pixels below the last control, and the root level of the chosen tree is filled.
    ''' </summary>
    Private Sub tv_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bPopulated As Boolean
        Dim sz As New Size
        Dim pt As New Point

        Text = sTitle
        lblBase.Text = "Click on (+/-) to expand/compress a tree node."
        ' When either filter is set, the help text is extended to explain dimmed folders and, when
        ' a file filter is set, hidden files.
        If Not pQualify_Dir Is Nothing Or Not pQualify_File Is Nothing Then
            lblBase.Text &= "  ("
            lblBase.Text &= "Folders that do not meet specified criteria or that do not hold files meeting specified criteria are shown dimmed."
            If Not pQualify_File Is Nothing Then
                lblBase.Text &= "  Files that do not meet specified criteria are not displayed."
            End If
            lblBase.Text &= ")"
        End If
        pt = lblBase.Location
        pt.X = (Me.Size.Width - lblBase.Size.Width) / 2
        lblBase.Location = pt
        pt.Y += lblBase.Size.Height + 10
        lblInstructions.Text = sInstructions
        If sInstructions <> "" Then
            pt.X = (Me.Size.Width - lblInstructions.Size.Width) / 2
            lblInstructions.Location = pt
            pt.Y += lblInstructions.Size.Height + 10
        Else
            lblInstructions.Visible = False
        End If

        ' The tree keeps its designed X position and height; only its Y moves to sit under the
        ' labels.
        pt.X = tv.Location.X
        tv.Location = pt
        pt.Y += tv.Size.Height + 10
        SetUpCheckBox(chkUser1, sChkUser1, bChkUser1, pt)
        SetUpCheckBox(chkUser2, sChkUser2, bChkUser2, pt)
        SetUpCheckBox(chkUser3, sChkUser3, bChkUser3, pt)
        SetUpCheckBox(chkUser4, sChkUser4, bChkUser4, pt)

        If sBtnGo <> "" Then
            btnGo.Text = sBtnGo
            pt.X = btnGo.Location.X
            btnGo.Location = pt
            pt.Y += btnGo.Size.Height
        Else
            btnGo.Visible = False
        End If

        sz = Me.Size()
        sz.Height = pt.Y + 50
        Me.Size = sz

        tv.CheckBoxes = bCheckboxes

        If bTree_Airport Then
            bPopulated = Populate_tv_AP()
        ElseIf bTree_Path Then
            bPopulated = Populate_tv_Path()
        End If

        ' If no tree flag was set or population failed, the form closes from its own Load, so
        ' ShowTree returns without any selection being collected.
        If bPopulated Then
            EnableControls()
        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Shows the box only if it has a caption, centring the measured caption width plus 25 pixels.
    ''' It moves the shared cursor ptChkUser down by the box height plus 10 for the next control.
    ''' </summary>
    Private Sub SetUpCheckBox(ByVal chkUser As CheckBox, ByVal sChkUser As String, ByVal bChkUser As Boolean, ByRef ptChkUser As Point)
        Dim g As Graphics

        If sChkUser <> "" Then
            chkUser.Text = sChkUser
            g = Me.CreateGraphics
            ptChkUser.X = (Me.Size.Width - g.MeasureString(sChkUser, chkUser.Font).Width - 25) / 2
            g.Dispose()
            chkUser.Location = ptChkUser
            ptChkUser.Y += chkUser.Size.Height + 10
            chkUser.Checked = bChkUser
        Else
            chkUser.Visible = False
        End If
    End Sub


    Private Sub EnableControls()
        ' Go is enabled while at least one node is checked or, without check boxes, while a node is selected.
        btnGo.Enabled = Not Me.GetFirstCheckedNode(tv.Nodes, Nothing) Is Nothing OrElse (Not bCheckboxes AndAlso tv.SelectedNode IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Each user box writes its state straight to its shared flag, so the caller sees the final
    ''' choice even though the form is disposed.
    ''' </summary>
    Private Sub chkUser1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUser1.CheckedChanged
        bChkUser1 = chkUser1.Checked
    End Sub

    Private Sub chkUser2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUser2.CheckedChanged
        bChkUser2 = chkUser2.Checked
    End Sub

    Private Sub chkUser3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUser3.CheckedChanged
        bChkUser3 = chkUser3.Checked
    End Sub

    Private Sub chkUser4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUser4.CheckedChanged
        bChkUser4 = chkUser4.Checked
    End Sub

    ''' <summary>
    ''' Runs after a node opens. It records the node for Expand_Collapse, clears the selection and
    ''' lets the tree-specific loader replace the blank placeholder with real children. The loader
    ''' detects a first expansion by that placeholder, so it must run before the placeholder is
    ''' removed below.
    ''' </summary>
    Private Sub tvAfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterExpand
        Dim tvn As TreeNode

        tvnJustExpanded = e.Node
        tvnJustCollapsed = Nothing
        ' With the selection cleared, a later click on any node, this one included, is a new
        ' selection that raises BeforeSelect and AfterSelect.
        tv.SelectedNode = Nothing

        If bTree_Airport Then
            AfterExpand_AP(e.Node)
        ElseIf bTree_Path Then
            AfterExpand_Path(e.Node)
        End If

        ' After loading, a first child with empty text is the placeholder; removing it leaves only
        ' real children, or none.
        If Not e.Node.FirstNode Is Nothing And e.Node.FirstNode.Text = "" Then
            e.Node.FirstNode.Remove()
        End If

        ' Children loaded into a checked node are checked too, except dimmed 'empty' ones. The
        ' blank-text test skips a node whose first child is still a placeholder.
        If bCheckboxes Then
            If e.Node.Checked Then
                tvn = e.Node.FirstNode
                If Not tvn Is Nothing Then
                    If tvn.Text <> "" Then
                        Do Until tvn Is Nothing
                            If Not tvn.Checked Then
                                If Not tvn.ImageKey.Equals("empty", StringComparison.OrdinalIgnoreCase) Then       'do not check empty node
                                    tvn.Checked = True
                                End If
                            End If
                            tvn = tvn.NextNode
                        Loop
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub tvAfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCollapse
        tvnJustExpanded = Nothing
        tvnJustCollapsed = e.Node
    End Sub

    ''' <summary>
    ''' Keeps checks consistent across the tree. Each Checked change made below raises this handler
    ''' again for that node, so changes ripple down and up. Because values are assigned only when
    ''' they differ, the recursion ends.
    ''' </summary>
    Private Sub tvAfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCheck
        Dim bChecked As Boolean
        Dim tvn As TreeNode

        If e.Node.Checked Then
            ' In single-select mode, a new check clears the one other checked node, found with
            ' this node excluded; that uncheck runs through this handler in turn.
            If Not bMultiSelect Then
                tvn = Me.GetFirstCheckedNode(tv.Nodes, e.Node)
                If Not tvn Is Nothing Then
                    tvn.Checked = False
                End If
            End If
        End If

        Application.DoEvents()

        ' Downward pass. A check always spreads to every non-empty child. An uncheck spreads only
        ' if all non-empty children are currently checked, meaning the user cleared the parent. If
        ' some child is already unchecked, the parent was cleared by the upward pass from that
        ' child, and the siblings are left as they are.
        tvn = e.Node.FirstNode
        If Not tvn Is Nothing Then
            If tvn.Text <> "" Then
                bChecked = e.Node.Checked
                If Not bChecked Then
                    bChecked = True     'is set to false if any child node is not checked
                    Do Until tvn Is Nothing
                        If Not tvn.Checked Then
                            If Not tvn.ImageKey.Equals("empty", StringComparison.OrdinalIgnoreCase) Then       'do not check empty node
                                bChecked = False
                                Exit Do
                            End If
                        End If
                        tvn = tvn.NextNode
                    Loop
                End If
                If bChecked Then
                    bChecked = e.Node.Checked
                    tvn = e.Node.FirstNode
                    Do Until tvn Is Nothing
                        If tvn.Checked <> bChecked Then
                            If Not tvn.ImageKey.Equals("empty", StringComparison.OrdinalIgnoreCase) Then       'do not check empty node
                                tvn.Checked = bChecked
                            End If
                        End If
                        tvn = tvn.NextNode
                    Loop
                End If
            End If
        End If

        ' Upward pass. Unchecking a node unchecks its parent. Checking it checks the parent only
        ' when every non-empty sibling is checked; otherwise the parent's current state is kept.
        ' Example: parent P has children A, B and C, all checked. Unchecking B unchecks P, P's
        ' downward pass finds B unchecked, and so A and C stay checked.
        If Not e.Node.Parent Is Nothing Then
            If Not e.Node.ImageKey.Equals("empty", StringComparison.OrdinalIgnoreCase) Then           'do not check empty node
                bChecked = e.Node.Checked
                If bChecked Then
                    tvn = e.Node.Parent.FirstNode
                    Do Until tvn Is Nothing
                        If Not tvn.Checked Then
                            If Not tvn.ImageKey.Equals("empty", StringComparison.OrdinalIgnoreCase) Then       'do not check empty node
                                bChecked = tvn.Parent.Checked               'see if parent node is checked
                                Exit Do                                     'whether parent was checked or not, exit loop
                            End If
                        End If
                        tvn = tvn.NextNode
                    Loop
                End If
                If e.Node.Parent.Checked <> bChecked Then
                    e.Node.Parent.Checked = bChecked
                End If
            End If
        End If

        ' Only a real mouse check reaches the tree-specific hook; the cascaded changes above
        ' arrive with TreeViewAction.Unknown and are not reported.
        If e.Action = TreeViewAction.ByMouse Then           'only do if candidate change via user; not programmatically
            If bTree_Airport Then
                AfterCheck_AP(e.Node)
            ElseIf bTree_Path Then
                AfterCheck_Path(e.Node)
            End If
        End If

        EnableControls()

    End Sub

    ''' <summary>
    ''' Toggles a node when its label is clicked, unless that node was just expanded or collapsed by
    ''' the (+/-) glyph in the same click, which would otherwise be undone. Nodes are compared by
    ''' FullPath. Each branch clears its own marker, and BeforeSelect then clears both.
    ''' </summary>
    Private Sub Expand_Collapse(ByVal tvn As TreeNode)

        If tvn.IsExpanded Then
            If tvnJustExpanded Is Nothing OrElse tvnJustExpanded.FullPath <> tvn.FullPath Then
                tvn.Collapse()
                tvnJustCollapsed = tvn
            End If
            tvnJustExpanded = Nothing
        Else
            If tvnJustCollapsed Is Nothing OrElse tvnJustCollapsed.FullPath <> tvn.FullPath Then
                tvn.Expand()
                tvnJustExpanded = tvn
            End If
            tvnJustCollapsed = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A selection made by the user, by keyboard or mouse, toggles the node open or closed, except
    ''' for dimmed 'empty' nodes; selections made in code (Action Unknown) do not. Both markers are
    ''' then cleared so they apply to one click only.
    ''' </summary>
    Private Sub tv_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect
        If e.Action <> TreeViewAction.Unknown Then                                                     'if the user selected the node...
            If Not e.Node.ImageKey.Equals("empty", StringComparison.OrdinalIgnoreCase) Then
                Expand_Collapse(e.Node)                                                                 'allow a (+/-) click in context of a mouse click
            End If
        End If

        tvnJustExpanded = Nothing
        tvnJustCollapsed = Nothing
    End Sub

    ''' <summary>
    ''' Selecting a leaf that is not 'empty' is treated like a user check: the tree-specific hook
    ''' runs and Go is re-evaluated, which is how Go becomes usable when the tree has no check
    ''' boxes.
    ''' </summary>
    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        If e.Node.FirstNode Is Nothing Then
            If Not e.Node.ImageKey.Equals("empty", StringComparison.OrdinalIgnoreCase) Then     'if an empty node was selected, do nothing
                If bTree_Airport Then
                    AfterCheck_AP(e.Node)
                ElseIf bTree_Path Then
                    AfterCheck_Path(e.Node)
                End If
                EnableControls()
            End If
        End If
    End Sub

    Private Sub tv_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tv.NodeMouseClick
        If tv.SelectedNode Is e.Node Then
            If e.Node.ImageKey.Equals("empty", StringComparison.OrdinalIgnoreCase) Then

            End If
        End If
    End Sub

    ''' <summary>
    ''' With bExitOnDblClick, a double-click first reports the node through the hook. It finishes
    ''' the dialog through btnGo_Click only if that node is also the selected one.
    ''' </summary>
    Private Sub Node_MouseDBlClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tv.NodeMouseDoubleClick
        If bExitOnDblClick Then
            If bTree_Airport Then
                AfterCheck_AP(e.Node)
            ElseIf bTree_Path Then
                AfterCheck_Path(e.Node)
            End If
            If e.Node.IsSelected Then                       'only exit dialog if the double-click was on the selected node candidate
                btnGo_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the result while a non-modal notice is shown, warns when the path tree produced no
    ''' paths, and closes the form in every case so ShowTree returns. The airport tree delivers its
    ''' results through pCheckedNode_AP, so an empty listSelected gives no warning there.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Dim s As String

        s = "Looking for files/folders of interest in checked node(s)."
        MessageBox_NonModal.MsgBox_NonModal(s, 500, 1000000, True)
        GetCheckedNodes()
        MessageBox_NonModal.CloseMsgBox()

        If listSelected.Count = 0 And Not bTree_Airport Then
            MessageBox_NonModal.MsgBox_NonModal("No files/folders found", 0, 2000, False)
            Beep()
        End If

        Me.Close()
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Searches depth first, parent before children, in tree order. Returns the first checked node
    ''' that is not tvnIgnore, or Nothing when none is checked; the ignored node's children are
    ''' still searched.
    ''' </summary>
    Friend Function GetFirstCheckedNode(ByRef tvNodes As TreeNodeCollection, ByVal tvnIgnore As TreeNode) As TreeNode
        Dim tvn As TreeNode, tvnReturn As TreeNode = Nothing

        For Each tvn In tvNodes
            If tvn.Checked AndAlso tvn IsNot tvnIgnore Then
                Return tvn
            End If
            tvnReturn = GetFirstCheckedNode(tvn.Nodes, tvnIgnore)
            If Not tvnReturn Is Nothing Then
                Return tvnReturn
            End If
        Next

        Return Nothing

    End Function
#Region "AirportTree"
    ''' <summary>
    ''' Walks the whole tree in pre-order, one call per visited node. Called without an argument, it
    ''' starts from the first root, clears listSelected and rewinds the airport cursor. A checked
    ''' node, or the selected node when there are no check boxes, is processed as a unit and its
    ''' subtree skipped. Otherwise the walk descends to the first child or moves to the next
    ''' sibling. Processing that returns False ends the whole walk.
    ''' </summary>
    Friend Sub GetCheckedNodes(Optional ByRef tvn As TreeNode = Nothing)
        Dim tvnNext As TreeNode

        Application.DoEvents()
        If tvn Is Nothing Then
            listSelected.Clear()
            tvn = tv.Nodes(0)
            nIndex_AP = 0
        End If
        If tvn.Checked OrElse (tvn.IsSelected AndAlso Not bCheckboxes) Then
            If bTree_Airport Then
                ' Nodes_AP reads from the shared cursor as the previous node left it. Its first
                ' read uses bNext False, so the record at which the last scan stopped is tested
                ' again for this node.
                If Not Nodes_AP(tvn, True) Then     'get all airports associated with tvn
                    Exit Sub
                End If
            ElseIf bTree_Path Then
                If Not ProcessCheckedNode_Path(tvn) Then
                    Exit Sub
                End If
            End If
            tvnNext = tvn.NextNode
        ElseIf tvn.FirstNode Is Nothing Then
            tvnNext = tvn.NextNode
        Else
            tvnNext = tvn.FirstNode
        End If

        ' With no sibling left, the walk climbs to the nearest ancestor that has a next sibling;
        ' climbing past a root ends the walk.
        Do While tvnNext Is Nothing
            tvn = tvn.Parent
            If tvn Is Nothing Then
                Application.DoEvents()
                Exit Sub
            End If
            tvnNext = tvn.NextNode
        Loop
        GetCheckedNodes(tvnNext)

    End Sub


    ''' <summary>
    ''' Adds one root node per run of consecutive records sharing the same country field, each with
    ''' a placeholder child so it can be expanded later. The first read uses bNext False, so record
    ''' 0 is included. A country appears once only if its records are contiguous, since each record
    ''' is compared only with the previous one. sCandidate starts as '*', so the first record always
    ''' starts a run unless its country is literally '*'.
    ''' </summary>
    Friend Function Populate_tv_AP() As Boolean
        Dim aplist(11) As String, aplist_Open() As String
        Dim bNext As Boolean, sName As String, sCandidate As String
        Dim tvn As TreeNode

        aplist_Open = New String(11) {}
        ' With an opening index, the whole record is fetched up front so its country can be
        ' recognised as its root node is added.
        If nOpenAtIndex_AP <> -1 Then
            aplist_Open = listAirport.GetAirportData_Index(nOpenAtIndex_AP)
        Else
            aplist_Open(0) = ""
        End If
        sCandidate = "*"
        bNext = False
        nIndex_AP = 0

        Do While pGetAirportData(aplist, nIndex_AP, bNext)
            bNext = True
            If aplist(0).Equals(sCandidate, StringComparison.OrdinalIgnoreCase) Then            'If the country node was already added
                Continue Do                                                                     'skip it
            Else
                sName = aplist(0)
                sCandidate = sName
                ' The displayed text is NOCOUNTRY, but sCandidate keeps the raw '-' so the run
                ' test and the opening-record comparison still see the record's value.
                If sName = "-" Then sName = NOCOUNTRY
                tvn = tv.Nodes.Add(sName)
                tvn.Nodes.Add("")
                If sCandidate.Equals(aplist_Open(0), StringComparison.OrdinalIgnoreCase) Then
                    ' OpenAtICAO expands this node, which runs Nodes_AP and moves the shared
                    ' cursor. It receives the current cursor value so it can put it back before
                    ' this loop reads on.
                    OpenAtICAO(tvn, aplist_Open, 0, nIndex_AP)
                End If
            End If
        Loop

        Return True

    End Function
    ''' <summary>
    ''' Shared cursor into the airport records, advanced by pGetAirportData through its ByRef
    ''' argument. Populate_tv_AP, AfterExpand_AP, AfterCheck_AP and GetCheckedNodes reset it to 0,
    ''' and OpenAtICAO restores it after its expansions.
    ''' </summary>
    Private Shared nIndex_AP As Integer = -1

    ''' <summary>
    ''' Expands tvn, which loads its children, then follows the opening record down one level at a
    ''' time. Fields 1 and 2 of aplist_Open are matched against trimmed child captions, and the
    ''' matching child is expanded in turn. Level 1 is skipped when field 1 is '-', since Nodes_AP
    ''' makes no node for a '-' field. It stops at level 2, so an airport leaf is never expanded.
    ''' Example: for country X, field 1 '-' and city C, X is expanded and then the node 'C '.
    ''' </summary>
    Private Sub OpenAtICAO(ByVal tvn As TreeNode, ByRef aplist_Open() As String, ByVal nLevel As Integer, ByVal nIndex As Integer)
        Dim tvnSub As TreeNode

        tvn.Expand()
        nLevel += 1
        If nLevel = 1 And aplist_Open(1) = "-" Then nLevel += 1
        ' tvn.Expand above ran Nodes_AP, which rewound and advanced the shared cursor. Restoring
        ' nIndex lets Populate_tv_AP continue its loop from where it was.
        nIndex_AP = nIndex
        If nLevel < 3 Then
            For Each tvnSub In tvn.Nodes
                If tvnSub.Text.TrimEnd.Equals(aplist_Open(nLevel), StringComparison.OrdinalIgnoreCase) Then
                    OpenAtICAO(tvnSub, aplist_Open, nLevel, nIndex)
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Loads children only on the first expansion, detected by the blank placeholder still being
    ''' the first child; later expansions reuse the nodes already built.
    ''' </summary>
    Friend Sub AfterExpand_AP(ByRef tvn As TreeNode)
        If Not tvn.FirstNode Is Nothing Then
            If tvn.FirstNode.Text = "" Then
                nIndex_AP = 0                                                                          'rewind the data in order to process next airport data set
                Nodes_AP(tvn, False)                                                                   'ensure the tv node has all intended airport nodes
            End If
        End If
    End Sub
    ''' <summary>
    ''' Acts only on nodes without children, such as airport nodes, and only when pOnCheck_AP is
    ''' set. pOnCheck_AP is put in pCheckedNode_AP for one Nodes_AP pass, so the records matching
    ''' this node are reported through it. The caller's pCheckedNode_AP is then put back.
    ''' </summary>
    Friend Sub AfterCheck_AP(ByRef tvn As TreeNode)
        Dim pSaved As ProcessCheckedNode_AP
        If Not pOnCheck_AP Is Nothing Then
            If tvn.FirstNode Is Nothing Then
                nIndex_AP = 0                                                                          'rewind the data in order to process next airport data set
                pSaved = pCheckedNode_AP
                pCheckedNode_AP = pOnCheck_AP
                Nodes_AP(tvn, True)                                                                    'get all intended airport nodes
                pCheckedNode_AP = pSaved
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scans records from the shared cursor for those lying under tvn. With bGetChecked it passes
    ''' each matching record's index to pCheckedNode_AP; otherwise it adds one child node per
    ''' distinct next-level value. It returns False only after showing a message for an exception.
    ''' </summary>
    Friend Function Nodes_AP(ByVal tvn As TreeNode, ByVal bGetChecked As Boolean) As Boolean

        Dim sAirportData(11) As String
        Dim bNext As Boolean, nChar As Integer, sName As String, nSearched As Integer, nSought As Integer, nMatchLevel As Integer
        Dim sMatches(3) As String, sNM As String, tvnNew As TreeNode, sMatchTest As String
        Dim bChecked As Boolean
        Dim tvnMatch As TreeNode, sDisplay As String

        Application.DoEvents()

        Try
            ' sMatches holds the country, state, city and airport-name values on tvn's path.
            ' Levels not on the path stay '-' and match records whose field at that level is '-'.
            For nChar = 0 To 3                                                                            'initialize match array
                sMatches(nChar) = "-"
            Next nChar
            nMatchLevel = 0

            ' Climbs from tvn to its root. The root caption fills level 0, and the other captions
            ' are placed by their trailing spaces: two for an airport, one for a city, none for a
            ' state. nMatchLevel takes the level of tvn itself, the first one seen, and stays 0
            ' when tvn is a root.
            tvnMatch = tvn
            Do
                sNM = tvnMatch.Text
                tvnMatch = tvnMatch.Parent
                If tvnMatch Is Nothing Then
                    sMatches(0) = sNM
                    If Not sMatches(0) = NOCOUNTRY Then
                        Exit Do                        'normal exit
                    End If
                    sMatches(0) = "-"
                    Exit Do                          'special case
                End If
                If sNM.EndsWith("  ") Then
                    nChar = 3                                               'airport name node
                ElseIf sNM.EndsWith(" ") Then
                    nChar = 2                                               'city name node
                Else
                    nChar = 1                                               'state name node
                End If
                sMatches(nChar) = sNM.Trim
                If nMatchLevel = 0 Then nMatchLevel = nChar                 'save index of deepest node along path from start to root
            Loop

            ' sMatchTest holds the last child name added, so consecutive records with the same
            ' next-level value add only one node; starting it empty lets the first one through.
            sMatchTest = ""                                                                         'ensure data is processed at least once

            bNext = False
            Do While pGetAirportData(sAirportData, nIndex_AP, bNext)                                  'get next airport info
                bNext = True
                ' Compares levels 0 to nMatchLevel. When all of them match, the loop ends with
                ' nSearched = nMatchLevel + 1. A record that sorts after tvn's values sets it to
                ' -1, and one that sorts before leaves it at the level that failed. Example: for
                ' tvn as state 'B' in country 'A', record A|B matches, A|Aa is skipped and A|C
                ' ends the scan.
                For nSearched = 0 To nMatchLevel
                    If (sAirportData(nSearched) & "|").Equals(sMatches(nSearched) & "|", StringComparison.OrdinalIgnoreCase) Then
                        'AirportData and Matches match thus far (be as case-blind as FileIO.)
                        'Continue processing at next lower level
                    Else
                        ' At level 3, tvn's caption also carries the parenthesised suffix, so a
                        ' record matches when that caption begins with the record's airport name.
                        If nSearched = 3 And sMatches(nSearched).StartsWith(sAirportData(nSearched), StringComparison.OrdinalIgnoreCase) Then
                            'AirportData matches if treenode lacks airport name part
                        ElseIf String.Compare(sAirportData(nSearched) & "|", sMatches(nSearched) & "|", StringComparison.OrdinalIgnoreCase) > 0 Then
                            nSearched = -1                                  'AirportData is past the mismatched node
                            Exit For                                        'Nodes are in alphabetical order
                        Else
                            Exit For                                        'AirportData is before the mismatched node; try the next data
                        End If
                    End If
                Next nSearched
                ' Stopping here relies on the records being in the same order as the nodes. The
                ' cursor stays on this record, so the next caller's first read, with bNext False,
                ' tests it again.
                If nSearched = -1 Then
                    Exit Do                      'no further airport data can match the node
                End If
                If nSearched > nMatchLevel Then
                    If bGetChecked Then
                        If Not pCheckedNode_AP Is Nothing Then
                            pCheckedNode_AP(nIndex_AP)
                        End If
                    Else
                        ' The child level is the first level below tvn whose field is not '-'.
                        ' Example: tvn is country X and the record has state '-' and city C, so
                        ' nSought goes from 1 to 2 and a city node 'C ' is made directly under the
                        ' country.
                        nSought = nMatchLevel + 1                                                   'nMatchLevel +1 = next node to process
                        Do
                            sName = sAirportData(nSought).Trim
                            If Not sName = "-" Or nSought > 3 Then Exit Do                         'skip any "-" levels
                            nSought += 1
                        Loop

                        If Not sName.Equals(sMatchTest, StringComparison.OrdinalIgnoreCase) Then
                            'If this airport is already processed/being processed by the current tv node, skip to the next level (go back to Loop)
                            sMatchTest = sName
                            bChecked = tvn.Checked
                            ' Captions encode the level, and Nodes_AP reads these endings back
                            ' when matching. A state gets no suffix and a city gets one trailing
                            ' space. An airport gets '  (field 9[ / field 10])', then any
                            ' pAirportNameNodeText extra, then two trailing spaces.
                            If nSought = 2 Then
                                sName &= " "                                                        'special case for city, not airport, node
                            ElseIf nSought >= 3 Then
                                sName &= "  (" & sAirportData(9)                                    '2 spaces identify a node as a airport name level
                                If Not sAirportData(10) = "" Then
                                    sName &= " / " & sAirportData(10)
                                End If
                                sName &= ")"                                                        'visually, differentiate airports with same name
                                If Not pAirportNameNodeText Is Nothing Then
                                    sDisplay = pAirportNameNodeText(sAirportData)
                                    If Not bChecked And sDisplay.StartsWith("!") Then
                                        bChecked = True
                                        sName &= sDisplay.Substring(1)
                                    End If
                                End If
                                sName &= "  "                                                       'After applying a pAirportNameNodeText, ensure a 2-space terminator
                            End If
                            ' Each new node takes tvn's check, or is checked when the name
                            ' delegate asked for it with '!'. State and city nodes get a
                            ' placeholder so they load on expansion; airport nodes stay leaves.
                            tvnNew = tvn.Nodes.Add(sName)
                            tvnNew.Checked = bChecked                                               'the expanded node should retain the check of the
                            If nSought < 3 Then
                                tvnNew.Nodes.Add("")                                                'collapsed node
                            End If
                        End If
                    End If
                End If
            Loop
        Catch ex As Exception
            MsgBox("Unable to extract nodes from tree." & vbNewLine & ex.Message)
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' When bNext is False this reads the current entry without advancing; when True it reads the
    ''' next one. It returns False when the entry to be read lies past the last entry. It also returns
    ''' False for an entry with an empty field 9, and since callers loop While this is True, they
    ''' stop at the first such entry.
    ''' </summary>
    Private Shared Function GetBaseAirportData(ByRef aplist As String(), ByRef nIndex As Integer, ByRef bNext As Boolean) As Boolean

        ' Reading without advancing needs nIndex < Count, and advancing needs nIndex + 1 < Count.
        ' Example with 5 records: nIndex 4 with bNext False reads record 4; nIndex 4 with bNext
        ' True returns False; nIndex 3 with bNext True moves the cursor to 4 and reads it. The
        ' record must split into at least ten fields for field 9 to exist.
        If nIndex < listAirportList.Count - 1 OrElse (Not bNext AndAlso nIndex < listAirportList.Count) Then
            If bNext Then
                nIndex += 1
            End If
            aplist = Split(listAirportList(nIndex), "|")
            Return Not (aplist(9) = "")                 'if no facility, don't process
        End If

        Return False

    End Function

#End Region

#Region "PathTree"

    ''' <summary>
    ''' Adds a root node for each fixed drive, and for any other ready drive when bAccessAllDrives
    ''' is set. Each is captioned without its trailing separator, so a child's FullPath reads like
    ''' 'C:\Users'. Each gets a placeholder child so AfterExpand_Path can load it later.
    ''' </summary>
    Friend Function Populate_tv_Path() As Boolean
        Dim tvn As TreeNode, dr As IO.DriveInfo

        Try
            tv.Nodes.Clear()
            For Each dr In IO.DriveInfo.GetDrives()
                If dr.DriveType = IO.DriveType.Fixed OrElse (bAccessAllDrives AndAlso dr.IsReady) Then
                    tvn = tv.Nodes.Add(dr.Name.Substring(0, dr.Name.Length - 1))                 'eliminate the trailing slash from the drive name
                    tvn.Nodes.Add("")                                                       'initialized as collapsed node
                    tvn.ImageKey = "drive"
                    tvn.SelectedImageKey = "drive"
                    ' Once a drive contains the opening path, sOpenAtPath is cleared so later
                    ' drives are not searched.
                    If sOpenAtPath <> "" Then
                        If Me.OpenAtPath(tvn) Then                  'only need to find one drive match
                            sOpenAtPath = ""
                        End If
                    End If
                End If
            Next dr
            Return True
        Catch ex As Exception
            MsgBox("Unable to populate the directory tree." & vbNewLine & ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Expands tvn when sOpenAtPath lies below it, which loads its children through
    ''' AfterExpand_Path. It then selects the child whose FullPath equals the path and recurses into
    ''' every child that has children; children not on the path return False at once. Example: for
    ''' 'C:\Users\Me', drive 'C:' and then 'C:\Users' expand, and 'C:\Users\Me' is selected but not
    ''' expanded. Returns True when tvn was on the path.
    ''' </summary>
    Private Function OpenAtPath(ByVal tvn As TreeNode) As Boolean
        Dim tvnSub As TreeNode

        If sOpenAtPath.StartsWith(tvn.FullPath & "\", StringComparison.OrdinalIgnoreCase) Then
            tvn.Expand()
            tv.TopNode = tvn.Parent
            For Each tvnSub In tvn.Nodes
                If sOpenAtPath.Equals(tvnSub.FullPath, StringComparison.OrdinalIgnoreCase) Then
                    tv.SelectedNode = tvnSub
                End If
                If Not tvnSub.FirstNode Is Nothing Then
                    OpenAtPath(tvnSub)
                End If
            Next
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' On the first expansion of a folder or drive, lists its visible subfolders and the files
    ''' matching sFileTemplate, skipping hidden and system items. It adds nodes for them while a
    ''' progress bar advances, and bAbort stops either loop early. Folders are graded by
    ''' pQualify_Dir and, for grade zero, by a look inside; files are graded by pQualify_File. An
    ''' access refusal is reported by a message and leaves the node partly filled.
    ''' </summary>
    Friend Sub AfterExpand_Path(ByRef tvn As TreeNode)
        Dim nQualify_Dir As Integer = -1
        Dim bDirQualified As Boolean = False
        Dim aryDirs As ObjectModel.ReadOnlyCollection(Of String)
        Dim aryFiles As ObjectModel.ReadOnlyCollection(Of String)
        Dim arySubFiles As ObjectModel.ReadOnlyCollection(Of String)
        Dim sPath As String
        Dim tvnDir As TreeNode, tvnFile As TreeNode
        Dim sDir As String
        Dim sFile As String
        Dim uaex As UnauthorizedAccessException

        Try
            If Not tvn.FirstNode Is Nothing Then
                If tvn.FirstNode.Text = "" Then
                    If tvn.ImageKey <> "drive" Then
                        tvn.ImageKey = "folder_open"
                        tvn.SelectedImageKey = "folder_open"
                    End If
                    sPath = tvn.FullPath
                    ' The root drive "/" (Mono) is left with no name once its slash is cut.
                    If sPath = "" Then sPath = "/"
                    If sPath.Length = 2 Then                    'If expanding a drive node, assign the drive as current dir to permit file search
                        My.Computer.FileSystem.CurrentDirectory = sPath & "\"
                    End If
                    Try
                        aryDirs = My.Computer.FileSystem.GetDirectories(sPath, FileIO.SearchOption.SearchTopLevelOnly)
                        aryFiles = My.Computer.FileSystem.GetFiles(sPath, FileIO.SearchOption.SearchTopLevelOnly, sFileTemplate)
                        ProgressBar.NewProgressBar_1(aryDirs.Count + aryFiles.Count, "Expanding Node", "ExpandTreeview")
                        If aryDirs.Count > 0 Then                                           'populate the Dirs(nodes)
                            For Each sDir In aryDirs
                                If (My.Computer.FileSystem.GetDirectoryInfo(sDir).Attributes And (IO.FileAttributes.System Or IO.FileAttributes.Hidden)) = 0 Then
                                    ' A grade of -1 or lower leaves the folder out, 0 means it is
                                    ' shown only if it holds something, and 1 or more means it
                                    ' qualifies.
                                    If Not pQualify_Dir Is Nothing Then
                                        nQualify_Dir = pQualify_Dir(sDir)
                                    Else
                                        nQualify_Dir = 0
                                    End If
                                    If nQualify_Dir >= 0 Then
                                        tvnDir = tvn.Nodes.Add(GetLastPathElement(sDir))
                                        bDirQualified = True
                                        ' For grade 0, a folder with subfolders becomes 1 without
                                        ' looking further. A folder without subfolders takes the
                                        ' grade of its first visible file with a nonzero
                                        ' pQualify_File result (1 without a file filter), or stays
                                        ' 0 if there is none. Only a grade of exactly 1 adds a
                                        ' placeholder, so only such folders can be expanded; a
                                        ' folder graded positive by pQualify_Dir itself gets none.
                                        If nQualify_Dir = 0 Then
                                            Try
                                                If My.Computer.FileSystem.GetDirectories(sDir, FileIO.SearchOption.SearchTopLevelOnly).Count = 0 Then
                                                    arySubFiles = My.Computer.FileSystem.GetFiles(sDir, FileIO.SearchOption.SearchTopLevelOnly, sFileTemplate)
                                                    For Each sFile In arySubFiles
                                                        If (My.Computer.FileSystem.GetFileInfo(sFile).Attributes And (IO.FileAttributes.System Or IO.FileAttributes.Hidden)) = 0 Then
                                                            'A File in the Select tree must satisfy File requirement or folder requirement.
                                                            If Not pQualify_File Is Nothing Then
                                                                nQualify_Dir = pQualify_File(sFile)
                                                            Else
                                                                nQualify_Dir = 1
                                                            End If
                                                            ' Visual Basic treats any nonzero Integer as True
                                                            ' here, so the first file with either a positive or
                                                            ' a negative grade ends the scan.
                                                            If nQualify_Dir Then Exit For           'exit if nQualify_Dir is nonzero
                                                        End If
                                                    Next sFile
                                                Else
                                                    nQualify_Dir = 1                    'no need to expand to see if no sub-dir satisfy req'ts but does have file that does
                                                End If
                                                If nQualify_Dir = 1 Then
                                                    tvnDir.Nodes.Add("")
                                                End If
                                            Catch uaex
                                                'do not expand dir node since not authorized to see its file/folders
                                            End Try
                                        End If
                                        ' A positive grade shows a normal closed folder that
                                        ' inherits its parent's check. A zero or negative grade
                                        ' shows a grey folder with the 'empty' key, which the
                                        ' check, select and collection code all pass over.
                                        If nQualify_Dir > 0 Then
                                            tvnDir.ImageKey = "folder_closed"
                                            tvnDir.SelectedImageKey = "folder_closed"
                                            tvnDir.Checked = tvnDir.Parent.Checked
                                        Else
                                            tvnDir.ForeColor = Color.Gray                                           'exist but are not otherwise shown
                                            tvnDir.ImageKey = "empty"
                                            tvnDir.SelectedImageKey = "empty"
                                        End If
                                    End If
                                    ProgressBar.IncProgressBar_1(1)
                                    Application.DoEvents()
                                    If bAbort Then Exit For
                                End If
                            Next sDir
                        Else
                            ' With no subfolders, grade 0 lets the file pass below run.
                            nQualify_Dir = 0                    'assume the default -- even tho there may be dirs (not visible), only qualifying files apply
                        End If
                        ' nQualify_Dir here is the grade left by the last subfolder examined. The
                        ' file pass runs when that grade is not negative or when any subfolder was
                        ' added, and only if files were asked for or a file filter is set.
                        If nQualify_Dir >= 0 OrElse bDirQualified Then           'don't process file search if no dir qualifies
                            If bFiles OrElse pQualify_File IsNot Nothing Then
                                If aryFiles.Count > 0 AndAlso Not bAbort Then                'search for top directory files
                                    For Each sFile In aryFiles
                                        If (My.Computer.FileSystem.GetFileInfo(sFile).Attributes And (IO.FileAttributes.System Or IO.FileAttributes.Hidden)) = 0 Then
                                            If Not pQualify_File Is Nothing Then
                                                nQualify_Dir = pQualify_File(sFile)
                                            Else
                                                nQualify_Dir = 1
                                            End If
                                            If nQualify_Dir > 0 Then
                                                tvnFile = tvn.Nodes.Add(GetLastPathElement(sFile))
                                                tvnFile.ImageKey = "file"
                                                tvnFile.SelectedImageKey = "file"
                                                tvnFile.Checked = tvnFile.Parent.Checked
                                            End If
                                            ProgressBar.IncProgressBar_1(1)
                                            Application.DoEvents()
                                            If bAbort Then Exit For
                                        End If
                                    Next sFile
                                    ' The placeholder is still the first child here, because
                                    ' tvAfterExpand removes it only after this returns. No sibling
                                    ' after it means nothing was added, so this folder is dimmed;
                                    ' the test is made only when the folder had files to scan.
                                    If tvn.FirstNode.NextNode Is Nothing Then       'no files or folders passed the previous filters, mark dir unavailable (dimmed)
                                        tvn.ForeColor = Color.Gray
                                        tvn.ImageKey = "empty"
                                        tvn.SelectedImageKey = "empty"
                                    End If
                                End If
                            End If
                        End If
                    Catch uaex
                        MsgBox("The operating system refuses you access to the contents of this folder." & vbNewLine & uaex.Message)
                    End Try
                End If
            End If
        Catch ex As Exception
            MsgBox("Unable to expand the directory/file tree node." & vbNewLine & ex.Message)
        End Try

        ' Reached on every path out of the method, including after a caught exception, so the
        ' progress bar is always closed.
        ProgressBar.CloseProgressBar_1()

    End Sub

    ''' <summary>
    ''' Has no body, so a user check or leaf selection in the path tree does nothing beyond the
    ''' cascades in tvAfterCheck; results are gathered only when Go is clicked.
    ''' </summary>
    Friend Sub AfterCheck_Path(ByRef tvn As TreeNode)
    End Sub

    ''' <summary>
    ''' Handles one checked or selected node for GetCheckedNodes. A folder or drive is handed to
    ''' GetFilesAndFolders for recursive collection; a file is added to listSelected when files were
    ''' requested and its grade is positive. Returns False, stopping the walk, on a negative file
    ''' grade or an exception; 'empty' nodes are passed over with True.
    ''' </summary>
    Private Function ProcessCheckedNode_Path(ByVal tvn As TreeNode) As Boolean
        Dim sPath As String = "", nQualify_File As Integer

        If Not tvn.ImageKey.Equals("empty", StringComparison.OrdinalIgnoreCase) Then                 'never select the empty node
            Try
                sPath = tvn.FullPath
                If Not tvn.ImageKey.Equals("file", StringComparison.OrdinalIgnoreCase) Then         'if checked (or selected), save the tn.path
                    'If the image is a file, then nothing else to process since it represents a file.
                    If sPath.Length = 2 Then                    'If checked or selected drive node, assign the drive as current dir to permit file search
                        My.Computer.FileSystem.CurrentDirectory = sPath & "\"
                    End If
                    GetFilesAndFolders(sPath)
                Else
                    If bFiles Then      'add the file to the list only if files were requested (checked or selected)
                        If Not pQualify_File Is Nothing Then
                            nQualify_File = pQualify_File(sPath)
                            If nQualify_File < 0 Then
                                'negative result aborts the loop (ignores or aborts)
                                Return False
                            End If
                        Else
                            nQualify_File = 1
                        End If
                        If nQualify_File > 0 Then
                            listSelected.Add(sPath)
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox("Unable to process directory/file tree node """ & sPath & """." & vbNewLine & ex.Message)
                Return False
            End Try
        End If

        Return True

    End Function

    ''' <summary>
    ''' Collects paths under sPath, depth first. If folders are wanted and pQualify_Dir grades the
    ''' folder positive, the folder alone is added and its contents are ignored. Otherwise, when
    ''' files are wanted, each visible file matching sFileTemplate with a positive grade is added,
    ''' and then each visible subfolder is processed the same way. Without pQualify_Dir, only
    ''' folders with no subfolders are added. Example: with bFolders on and no filter, if C:\A holds
    ''' only subfolder B, which has none, B is added and A is not.
    ''' </summary>
    Private Function GetFilesAndFolders(ByVal sPath As String) As Boolean
        Dim bErrorMsg As Boolean = False, sMsg As String = "", nQualify_File As Integer
        Dim sF As String, aryPaths As ObjectModel.ReadOnlyCollection(Of String)

        ' bAbort is checked at every call, so setting it ends the recursion at the next folder.
        If bAbort Then Return False

        Try
            If bFolders AndAlso Not pQualify_Dir Is Nothing AndAlso pQualify_Dir(sPath) > 0 Then
                listSelected.Add(sPath)
                Exit Try            'If a directory -- in it's entirety -- qualifies, do no more
            End If
            Application.DoEvents()
            If bFiles Then
                'If qualify_dir was not provided or the directory does not qualify, then process the files selection as indicated
                For Each sF In My.Computer.FileSystem.GetFiles(sPath, FileIO.SearchOption.SearchTopLevelOnly, sFileTemplate)
                    If (My.Computer.FileSystem.GetFileInfo(sF).Attributes And (IO.FileAttributes.System Or IO.FileAttributes.Hidden)) = 0 Then
                        If Not pQualify_File Is Nothing Then
                            nQualify_File = pQualify_File(sF)
                            ' A negative file grade stops this folder's file scan and, through
                            ' bErrorMsg, fails the whole collection with a message that carries no
                            ' exception text.
                            If nQualify_File < 0 Then                            '<0 = do not process (or show) any files; >0 = process file as applicable)
                                bErrorMsg = True
                                Exit For
                            End If
                        Else
                            nQualify_File = 1
                        End If
                        If nQualify_File > 0 Then
                            listSelected.Add(sF)
                        End If
                    End If
                Next sF
            End If
            aryPaths = My.Computer.FileSystem.GetDirectories(sPath, FileIO.SearchOption.SearchTopLevelOnly)
            If aryPaths.Count > 0 Then
                Application.DoEvents()                                                  'allow checking the box w/o being tied up
                For Each sF In aryPaths
                    If (My.Computer.FileSystem.GetDirectoryInfo(sF).Attributes And (IO.FileAttributes.System Or IO.FileAttributes.Hidden)) = 0 Then
                        ' A failure in any subfolder returns False at once, up through every level
                        ' to ProcessCheckedNode_Path.
                        If GetFilesAndFolders(sF) = False Then
                            Return False
                        End If
                    End If
                Next sF
            ElseIf bFolders AndAlso pQualify_Dir Is Nothing Then
                listSelected.Add(sPath)                                 'used only if pQualify_Dir was not provided. Else, the subdir must be explicitly qualified
            End If
        Catch ex As Exception
            sMsg = vbNewLine & ex.Message
            bErrorMsg = True
        End Try

        If bErrorMsg Then
            MsgBox("Unable to expand the directory/file tree node." & sMsg)
            Return False
        Else
            Return True
        End If

    End Function
#End Region

End Class 'TreeView

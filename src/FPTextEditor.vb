' Modal editor for flight-plan list items. Open stores the target index in a shared field, shows
' the dialog and disposes it once it closes. On load the selected item is converted to a file line
' and shown in tabular form. Saving splits the text into pieces that start at "AC#", ";" or "//".
' Each AC# piece is parsed and validated, other text becomes a comment item, and each piece is
' stored in listFP_Main by add, replace or insert. Format rewrites the text in tabular form and
' keeps one level of undo.
Option Explicit On
Option Strict On


Public Class FPTextEditor
    ''' <summary>
    ''' Shared so that Load, which runs inside ShowDialog, can read the index set by Open. Add also
    ''' overwrites it with the position returned by PutFPItemInList.
    ''' </summary>
    Private Shared iIndex_Open As Integer
    Public Shared Sub Open(iIndex As Integer)

        Dim frmEdit As New FPTextEditor
        iIndex_Open = iIndex       'index of list item to edit, or -1 (index out of range) to create a new item

        ' ShowDialog blocks until the form closes, so Dispose runs only after the user has
        ' finished.
        frmEdit.ShowDialog()
        frmEdit.Dispose()
        frmEdit = Nothing
    End Sub

    Private Sub FPText_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' With -1 the text box stays empty so a new entry can be typed.
        If iIndex_Open <> -1 Then

            'FP list item selected for editing
            tbEdit.Text = ListFP.FormatFP_Tabular(File_Handling.FPListItemToFileLine(listFP_Main(iIndex_Open), True, True), True)
        End If
        ' An empty undo text keeps Undo disabled until Format has been used.
        sUndo = ""

        EnableButtons()
    End Sub

    Private Sub EnableButtons()

        Dim bEnable As Boolean = (Trim(tbEdit.Text) <> "")

        btnAdd.Enabled = bEnable
        btnReplace.Enabled = bEnable
        ' Insert needs an existing position, so it stays disabled while the index is -1.
        btnInsert.Enabled = (bEnable And (iIndex_Open >= 0))
        ' Format is offered only when the text begins with AC#, in any letter case.
        btnFormat.Enabled = tbEdit.Text.StartsWith("AC#", StringComparison.OrdinalIgnoreCase)
        btnUndo.Enabled = (sUndo <> "")
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) _
        Handles btnReplace.Click, btnAdd.Click, btnInsert.Click

        Dim i, iNext, iLen As Integer
        Dim iACAt As Integer
        Dim iLocation As Integer
        Dim iInsert As Integer
        Dim sFileLine As String
        Dim sMsg As String = ""
        Dim li As ListFP.FPListItem

        Dim arLines As New List(Of String)
        li = New ListFP.FPListItem

        ' i is the start of the current piece; iNext becomes the start of the following one.
        i = 0
        iLen = Len(tbEdit.Text)
        Do Until i >= iLen

            'find start of next item, whether AC#, comment or comment line
            iNext = iLen
            ' The search begins at i + 1 so the marker at i is not found again, and adding i + 1
            ' turns the offset back into a position. For example, with "AC#1;x" and i = 0, ";" is
            ' found at 3 in "C#1;x", so iNext = 4 and the next piece is ";x".
            iACAt = tbEdit.Text.Substring(i + 1).IndexOf("AC#", StringComparison.OrdinalIgnoreCase)
            If (iACAt >= 0) And (iACAt < iNext) Then
                iNext = iACAt + i + 1
            End If

            iLocation = tbEdit.Text.Substring(i + 1).IndexOf(";")           'start of comment
            If (iLocation >= 0) And (iLocation < iNext) Then
                iNext = iLocation + i + 1
            End If

            iLocation = tbEdit.Text.Substring(i + 1).IndexOf("//")          'start of comment line
            If (iLocation >= 0) And (iLocation < iNext) Then
                iNext = iLocation + i + 1
            End If

            ' Only a piece beginning with AC# is parsed as a flight plan; comments, comment lines
            ' and any leading text are stored as comment items.
            If tbEdit.Text.Substring(i).StartsWith("AC#", StringComparison.OrdinalIgnoreCase) Then

                sFileLine = MakeTToolsFP(tbEdit.Text.Substring(i, iNext - i))
                If File_Handling.FPListItemFromFileLine(sFileLine, arLines, li, listAC_Main, listAP_Main) Then

                    If ValidateFP(li, listAC_Main, listAP_Main, fTargetFSVer, 0, arLines, Nothing, Nothing, True, True) Then
                        GoTo store
                    End If
                End If

                'error message(s)
                sMsg = ""
                ' arLines holds the messages that parsing and validation added.
                Utilities.AddListToString(arLines, sMsg)

                If li.Valid Then
                    sMsg &= vbCrLf & vbCrLf & "Do you wish to save anyway?"
                End If
                ' The "save anyway" question is appended only when li.Valid. Any answer but Yes
                ' returns, and the remaining pieces are skipped while the ones already stored stay
                ' in the list.
                If MsgBox(sMsg, vbYesNo) <> MsgBoxResult.Yes Then
                    Return
                End If
            Else
                'any text to be saved as comment
                li = New ListFP.FPListItem
                ' Comment items carry ACRefNo -1 and keep the raw text in ACReg.
                li.ACRefNo = -1
                li.ACReg = tbEdit.Text.Substring(i, iNext - i)
            End If

store:
            'valid line or saving anyway
            If sender Is btnAdd Then
                ' Every piece goes through Add, and each time iIndex_Open is left at the newly
                ' stored item, which also enables Insert afterwards.
                iIndex_Open = ListFP.PutFPItemInList(listFP_Main, li, -1, -1, True, True)
            Else
                ' The flag passed is 1 for Insert and 0 for Replace, together with iIndex_Open.
                If sender Is btnInsert Then
                    iInsert = 1
                Else
                    iInsert = 0
                End If
                ListFP.PutFPItemInList(listFP_Main, li, iIndex_Open, iInsert, True, True)
            End If
            i = iNext
        Loop
    End Sub

    Private Sub tbEdit_TextChanged(sender As System.Object, e As System.EventArgs) _
        Handles tbEdit.TextChanged

        EnableButtons()
    End Sub

    ''' <summary>
    ''' Joins the non-blank lines of the text into one comma-separated line after stripping line
    ''' numbers and tabs.
    ''' </summary>
    Private Function MakeTToolsFP(ByRef sText As String) As String

        'input text in fp file format
        Dim ar() As String
        Dim sLine, sFPText As String

        sFPText = ""
        ' Lines end in CRLF, or in LF where a typed Enter gives LF (Mono's TextBox).
        ar = Split(sText.Replace(vbCrLf, vbLf), vbLf)
        For Each sLine In ar

            'strip line number, if any
            If sLine.StartsWith("(") Then
                ' Appending ")" makes sure IndexOf finds one, and the extra " " keeps Substring in
                ' range. "(3) AC#5" gives index 2, so the line becomes "AC#5". "(abc" has no ")",
                ' so Substring(5) of "(abc " is empty and the line is dropped.
                sLine = (sLine & " ").Substring((sLine & ")").IndexOf(")") + 1).TrimStart
            End If
            While sLine.StartsWith(vbTab)
                sLine = sLine.Substring(1)
            End While

            sLine = sLine.Trim
            ' Blank lines are skipped so that no empty fields appear between commas.
            If sLine <> "" Then
                If sFPText <> "" Then
                    sFPText &= ","
                End If
                sFPText &= sLine
            End If
        Next
        Return sFPText
    End Function

    ''' <summary>
    ''' Single-level undo: the text as it was before the last Format.
    ''' </summary>
    Private sUndo As String

    Private Sub btnFormat_Click(sender As System.Object, e As System.EventArgs) Handles btnFormat.Click

        Dim sFPText, sFormatted As String

        sUndo = tbEdit.Text

        sFPText = MakeTToolsFP(tbEdit.Text)
        sFormatted = ListFP.FormatFP_Tabular(sFPText, True)
        tbEdit.Text = sFormatted
    End Sub

    Private Sub btnUndo_Click(sender As System.Object, e As System.EventArgs) Handles btnUndo.Click

        ' Setting the text raises TextChanged, which re-evaluates the buttons. sUndo is kept, so
        ' Undo stays enabled.
        tbEdit.Text = sUndo
    End Sub
End Class

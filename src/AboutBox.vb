''' <summary>The About dialog: the program's name and version, from Common's constants.</summary>
Public Class AboutBox
    Inherits System.Windows.Forms.Form

    Private lblAbout As New Label
    Private WithEvents btnOK As New Button

    Public Sub New()
        lblAbout.Text = AIFP_NAME & vbCrLf & vbCrLf & "Version " & AIFP_THIS_VERSION
        lblAbout.TextAlign = ContentAlignment.MiddleCenter
        lblAbout.SetBounds(10, 10, 280, 80)
        btnOK.Text = "OK"
        btnOK.SetBounds(110, 100, 80, 26)
        Controls.AddRange(New Control() {lblAbout, btnOK})
        ' Pressing Enter fires btnOK's Click handler, which closes the dialog.
        AcceptButton = btnOK
        ClientSize = New Size(300, 140)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ' CenterParent takes effect because Open shows the form with ShowDialog.
        StartPosition = FormStartPosition.CenterParent
        Text = "About " & AIFP_NAME
    End Sub

    Friend Shared Sub Open()
        ' ShowDialog blocks until the form closes, and the Using block then disposes it, because
        ' closing a modal form only hides it.
        Using form As New AboutBox
            form.ShowDialog()
        End Using
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

End Class

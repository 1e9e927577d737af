''' <summary>
''' A small topmost message that does not wait for the user. Only one is up at a time; it closes
''' itself after its duration, or on CloseMsgBox.
''' </summary>
Public Class MessageBox_NonModal
    Inherits System.Windows.Forms.Form

    Private Shared frmMsg As MessageBox_NonModal = Nothing
    Private lblMsg As New Label
    Private WithEvents tmrClose As New Timer

    Public Sub New()
        lblMsg.AutoSize = True
        lblMsg.Padding = New Padding(20)
        Controls.Add(lblMsg)
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        TopMost = True
        Text = AIFP_NAME
    End Sub

    ''' <summary>
    ''' nDurationMs -1 keeps the message up until CloseMsgBox. bForcePaint is set by callers that
    ''' hold the thread next, so the message is painted at once; that is also why the one caller
    ''' that asks for a delay (nDelayMs) gets the message at once.
    ''' </summary>
    Friend Shared Sub MsgBox_NonModal(ByVal sMsg As String, Optional ByVal nDelayMs As Integer = 0, _
                                      Optional ByVal nDurationMs As Integer = 2000, Optional ByVal bForcePaint As Boolean = False)
        CloseMsgBox()
        frmMsg = New MessageBox_NonModal
        frmMsg.lblMsg.Text = sMsg
        If nDurationMs > 0 Then
            frmMsg.tmrClose.Interval = nDurationMs
            frmMsg.tmrClose.Start()
        End If
        frmMsg.Show()
        If bForcePaint Then frmMsg.Refresh()
    End Sub

    Friend Shared Sub CloseMsgBox()
        If frmMsg IsNot Nothing Then
            frmMsg.tmrClose.Stop()
            frmMsg.Close()
            frmMsg.Dispose()
            frmMsg = Nothing
        End If
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        CloseMsgBox()
    End Sub

End Class

''' <summary>
''' Shows a fixed resource text in its label and closes when the OK button is clicked.
''' </summary>
Public Class AboutBox

    Private Sub AboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LBLText.Text = My.Resources.AboutBoxText
    End Sub

    Private Sub BTNOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOK.Click
        Close()
    End Sub
End Class

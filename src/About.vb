Public Class About

    Private Sub backbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backbtn.Click
        Installer.Show()
        ' Hide keeps this form alive; only closing Installer ends the application.
        Me.Hide()
    End Sub
End Class

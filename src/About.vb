''' <summary>
''' Returns the user to the Installer form, hiding this window on the back button and reshowing
''' Installer when it is closed.
''' </summary>
Public Class About

    Private Sub backbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backbtn.Click
        Installer.Show()
        Me.Hide()
    End Sub

    Private Sub About_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Installer.Show()
    End Sub
End Class

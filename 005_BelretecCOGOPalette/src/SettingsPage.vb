''' <summary>
''' A settings page: loading it calls restoreUserSettings, and each paint of it sets
''' Commands.bTraversePageVisible to False, so the traverse page is then counted as not visible.
''' </summary>
Public Class SettingsPage

    Private Sub SettingsPage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Restore user settings
        restoreUserSettings()
    End Sub

    Private Sub SettingsPage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Commands.bTraversePageVisible = False
    End Sub

    Private Sub restoreUserSettings()
    End Sub

End Class

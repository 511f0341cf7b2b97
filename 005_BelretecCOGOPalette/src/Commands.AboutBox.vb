Imports Autodesk.AutoCAD.Runtime

Partial Public Class Commands

    Private Const TIME_LIMITED_TRIAL_RELEASE As Boolean = False

    ''' <summary>   
    ''' Checks to see if COGOPalette functionality is expired
    ''' </summary>
    ''' <returns>Returns True if the functionality is expired</returns>
    Private Shared Function CheckFunctionalityExpired() As Boolean
        ' This always returns False, so COGOPalette never exits here.
        Return False
    End Function

    <CommandMethod("ShowProdPackAboutBox")> _
    Public Sub ShowProdPackAboutBox()
        ' Modal: the command waits until the about box closes.
        Dim aboutBox As New AboutBoxForm
        aboutBox.ShowDialog()
    End Sub

End Class

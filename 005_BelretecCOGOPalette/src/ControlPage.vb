' Lets the user set a traverse's point of beginning (POB) and point of closing (POC), either by
' picking a point in the drawing or by typing a point name that Util.GetLocation resolves. Each
' point shows as three-decimal text, with North taken from Y and East from X, and is written into
' the shared Commands.g_traverse. The closure label is then refreshed from it. While the Closed
' box is checked, the POC follows the POB and its group box is disabled.
Imports System.Resources
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil.DatabaseServices


Public Class ControlPage

    Private Sub PickPOBButton_Click( sender As Object,  e As EventArgs ) Handles PickPOBButton.Click
        Dim pickedPoint As Point3d
        Dim pickedCogoPoint As CogoPoint = Nothing
        Dim labelstring As String = ""
        If Util.SelectPoint(pickedPoint, pickedCogoPoint, labelstring) Then
            ' Setting the name raises POBName_TextChanged, which looks the name up and, if found,
            ' calls UpdatePOB. The name is set first, so that a closed traverse's closing name
            ' follows the new start name and not the previous one.
            POBName.Text = labelstring
            UpdatePOB( pickedPoint )
        End If
    End Sub

    Private Sub POBName_TextChanged( sender As Object,  e As EventArgs ) Handles POBName.TextChanged

        Dim mypoint As Point3d
        If Util.GetLocation(POBName.Text, mypoint) Then 
            UpdatePOB(mypoint)
        End If

    End Sub

        Private Sub UpdatePOB( tpt As Point3d )
        ' For example, X = 1234.5678 and Y = 98.1 give "1234.568, 98.100".
        POBText.Text = String.Format( "{0:f3}, {1:f3}" , tpt.X, tpt.Y )
        POBNorth.Text = String.Format( "{0:f3}" , tpt.Y )
        POBEast.Text = String.Format( "{0:f3}" , tpt.X )

        Commands.g_traverse.POB = tpt

        ' Setting POCName raises POCName_TextChanged, which may look the name up and call
        ' UpdatePOC a second time, so UpdatePage can run several times per change.
        If ClosedCheckBox.Checked Then
            UpdatePOC( tpt)
            POCName.Text = POBName.Text
        End If

        UpdatePage()
    End Sub

    Private Sub ClosedCheckBox_CheckedChanged( sender As Object,  e As EventArgs ) Handles ClosedCheckBox.CheckedChanged

        If ClosedCheckBox.Checked Then
            POCGroupBox.Enabled = False

            ' Copies whatever POB is currently stored, so the POC matches the start without a new
            ' pick.
            UpdatePOC(Commands.g_traverse.POB)

        Else
            POCGroupBox.Enabled = True
        End If
        UpdatePage()
    End Sub

    Private Sub UpdatePOC( tpt As Point3d )
        POCText.Text = String.Format( "{0:f3}, {1:f3}" , tpt.X, tpt.Y )
        POCNorth.Text = String.Format( "{0:f3}" , tpt.Y )
        POCEast.Text = String.Format( "{0:f3}" , tpt.X )

        Commands.g_traverse.POC = tpt
        UpdatePage()
    End Sub

    Private Sub PickPOCButton_Click( sender As Object,  e As EventArgs ) Handles PickPOCButton.Click

        Dim pickedPoint As Point3d
        Dim pickedCogoPoint As CogoPoint = Nothing
        Dim labelstring As String = ""
        If Util.SelectPoint(pickedPoint, pickedCogoPoint, labelstring) Then
            ' The picked point is stored before the name is set; the lookup triggered by the name
            ' may then replace it with the named point's location.
            UpdatePOC( pickedPoint )
            POCName.Text = labelstring
        End If
    End Sub

    Private Sub POCName_TextChanged( sender As Object,  e As EventArgs ) Handles POCName.TextChanged

        Dim mypoint As Point3d
        If Util.GetLocation(POCName.Text, mypoint) Then 
            UpdatePOC(mypoint)
        End If

    End Sub

    Private Sub ClearPOC_Click( sender As Object,  e As EventArgs ) Handles ClearPOC.Click
        POCText.Text = ""
        POCNorth.Text = ""
        POCEast.Text = ""
        POCName.Text = ""
        ' Written after the name is cleared, so it overrides anything that name change stored.
        Commands.g_traverse.POC =  New Point3d( -999.0 , -999.0 , -999.0  )

        UpdatePage()
    End Sub

    ''' <summary>
    ''' Only reads the traverse's closure string; it never changes the traverse.
    ''' </summary>
    Private Sub UpdatePage()

        Dim ClosureString As String  = Commands.g_traverse.ClosureString

        ClosureLabel.Text = ClosureString

        
    End Sub

End Class

' Changes how MText is drawn: WorldDraw draws a clone recolored to color index 7 and then disposes
' it, so the stored entity keeps its own color. For anything that is not MText, the cast gives
' Nothing, the color assignment throws, and the catch draws the original unchanged. The shared id
' lists are filled and emptied through the instance methods.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class MyDrawOverrule
    Inherits DrawableOverrule

    Public Shared _whiteIds As New List(Of ObjectId)()
    Public Shared _greenIds As New List(Of ObjectId)()

    Public Overrides Function WorldDraw(ByVal drawable As Drawable, ByVal wd As WorldDraw) As Boolean
        Dim bRetVal As Boolean
        Try
            Using dbText As MText = TryCast(drawable.Clone(), MText)
                wd.SubEntityTraits.Color = 7
                dbText.ColorIndex = 7
                bRetVal = MyBase.WorldDraw(dbText, wd)
            End Using
        Catch ex As Exception
            bRetVal = MyBase.WorldDraw(drawable, wd)
        End Try
        Return bRetVal
    End Function

    Public Sub AddWhiteId(ByVal oId As ObjectId)
        _whiteIds.Add(oId)
    End Sub

    Public Sub AddGreenId(ByVal oId As ObjectId)
        _greenIds.Add(oId)
    End Sub
    Public Sub Clear()
        _greenIds.Clear()
        _whiteIds.Clear()
    End Sub
End Class

Imports Autodesk.AutoCAD.DatabaseServices

Public Class EntryJobTests
    Friend Shared Function Pt(ByVal s As String) As String
        ' Value throws when StringToPoint gives Nothing; only X and Y are kept, to three decimals.
        Dim p As Point3d = Util.StringToPoint(s).Value
        Return String.Format("{0:f3},{1:f3}", p.X, p.Y)
    End Function

    <Fact>
    Public Sub EnteredRowsComputeEndPointsDirectionsAndTurnedAngles()
        Dim c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=1000,1000"}, {"Line", "1=N 45d E", "3=100"}, {"Line", "1=R90", "3=50"})
                   c = {Pt(Cell(1, 15)), Cell(1, 2), Cell(1, 4), Cell(1, 17).Substring(0, 6), Pt(Cell(2, 15)), Cell(2, 2)}
               End Sub)
        ' From 1000,1000, N 45° E for 100 adds 70.711 to X and Y; R90 turns that to S 45° E,
        ' moving 35.355 east and 35.355 south.
        Assert.Equal({"1070.711,1070.711", "N 45°00'00"" E", "100.000", "2.3561", "1106.066,1035.355", "S 45°00'00"" E"}, c)
    End Sub
End Class

Public Class ArcAndSideShotTests
    <Fact>
    Public Sub ChordArcAndSideShotDoNotMoveTheNextLegsStart()
        Dim c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"}, {"Arc", "1=E", "3=100", "8=100"}, {"Side Shot", "1=N", "3=50"}, {"Line", "1=S", "3=10"})
                   c = {Cell(1, 7), Cell(1, 9), Cell(1, 10), EntryJobTests.Pt(Cell(2, 15)), EntryJobTests.Pt(Cell(3, 15))}
               End Sub)
        ' A chord of 100 with radius 100 gives a delta of 2·asin(0.5) = 60° and a length of
        ' 104.720, and both later rows start from the arc's end, 100,0.
        Assert.Equal({"S 30°00'00"" E", "60°00'00""", "104.720", "100.000,50.000", "100.000,-10.000"}, c)
    End Sub
End Class

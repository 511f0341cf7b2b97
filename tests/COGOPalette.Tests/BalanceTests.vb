''' <summary>
''' Drives the balance tab from rows typed on the entry grid. Traverse clears the job, enters a
''' start point at 0,0 and one line row per "direction distance" leg, refreshes the balance page and
''' types a closing control point. Each test then reads balance-grid cells through BCell. The
''' balance page is taken as the first control of the second tab, so it depends on the entry page
''' coming first.
''' </summary>
Public Class BalanceTests
    Private Shared Function Page() As BalancePage
        Return DirectCast(DirectCast(Ui.Page().Parent.Parent, TabControl).TabPages(1).Controls(0), BalancePage)
    End Function

    ''' <summary>Enters the rows, refreshes the balance page and types the closing control point.</summary>
    Private Shared Sub Traverse(ByVal closing As String, ParamArray legs() As String)
        Ui.Page().NewButton.PerformClick()
        Grid.Rows({"Point", "5=0,0"})
        For Each leg As String In legs
            ' Each leg splits at its single space, so "N 100" puts direction N in column 1 and
            ' distance 100 in column 3; a leg without a space throws on the index.
            Grid.Rows({"Line", "1=" & leg.Split(" "c)(0), "3=" & leg.Split(" "c)(1)})
        Next
        Page().RefreshButton.PerformClick()
        Dim g As DataGridView = Page().TraverseGrid
        ' RowCount - 2 is the final leg's row (row 2 for two legs), which is where the control
        ' point is typed.
        g.CurrentCell = g.Rows(g.RowCount - 2).Cells(BalancePage.cTrvIndex.eControl)
        g.BeginEdit(True)
        g.EditingControl.Text = closing
        g.EndEdit()
    End Sub

    Private Shared Function BCell(ByVal row As Integer, ByVal col As BalancePage.cTrvIndex) As String
        Return CStr(Page().TraverseGrid.Rows(row).Cells(col).Value)
    End Function

    <Fact>
    Public Sub EachMethodBalancesAKnownMisclosure()
        ' Ends at 100,100 where the control point is 100.1,100: each method closes on it and
        ' corrects the first (north) side by its own rule (through bearings to whole seconds).
        Dim results As New List(Of String)
        Ui.Run(Sub()
                   Traverse("100.1,100", "N 100", "E 100")
                   For method As Integer = 1 To 4
                       Page().BalanceDropDown.SelectedIndex = method
                       ' Row 2 is the end of the east leg, and row 1 is the north leg, whose X
                       ' change shows how much of the 0.1 east misclosure each method moved onto
                       ' it.
                       results.Add(EntryJobTests.Pt(BCell(2, BalancePage.cTrvIndex.eXY)) & " " & BCell(1, BalancePage.cTrvIndex.eDeltaX))
                   Next
               End Sub)
        Assert.Equal({"100.100,100.000 0.0499", "100.100,100.000 0.0000", "100.100,100.000 0.0000", "100.100,100.000 0.0500"}, results)
    End Sub

    <Fact>
    Public Sub ClosureSummaryGivesTheMisclosureBearingSouth()
        Dim closure As String = Nothing
        Ui.Run(Sub()
                   Traverse("100,100.1", "N 100", "E 100")
                   Page().BalanceDropDown.SelectedIndex = 0
                   closure = Page().ClosureLabel.Text
               End Sub)
        ' The end 100,100 lies 0.1 south of the control 100,100.1, and 0.1 over the 200 travelled
        ' gives 1 in 2000.
        Assert.StartsWith("Closure Summary: 1 in 2000, 0.100, S, ", closure)
    End Sub

    <Fact>
    Public Sub InteriorAnglesOfAClockwiseTraverse()
        Dim angles As String = Nothing
        Ui.Run(Sub()
                   Traverse("0,0", "N 100", "E 100", "S 100", "W 100")
                   angles = String.Join(" ", {2, 3, 4}.Select(Function(r) BCell(r, BalancePage.cTrvIndex.eTurnedAngle)))
               End Sub)
        ' The 100-unit square N, E, S, W returns to 0,0, so the closure is zero and rows 2 to 4
        ' each turn 90°.
        Assert.Equal("90°00'00.0"" 90°00'00.0"" 90°00'00.0""", angles)
    End Sub

    <Fact>
    Public Sub DeltasOfARadialArcThatIsNotAdjusted()
        Dim deltas As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"}, {"Arc", "7=L90", "8=-50", "9=90"}, {"Line", "1=N", "3=10"})
                   Page().RefreshButton.PerformClick()
                   Dim g As DataGridView = Page().TraverseGrid
                   g.CurrentCell = g.Rows(g.RowCount - 2).Cells(BalancePage.cTrvIndex.eControl)
                   g.BeginEdit(True)
                   ' The control is the end that the entry grid computed in column 15, so there is
                   ' no misclosure and both deltas stay zero.
                   g.EditingControl.Text = Cell(2, 15)
                   g.EndEdit()
                   Page().BalanceDropDown.SelectedIndex = 1
                   deltas = String.Join(" ", {1, 2}.Select(Function(r) BCell(r, BalancePage.cTrvIndex.eDeltaDir) & "/" & BCell(r, BalancePage.cTrvIndex.eDeltaDist)))
               End Sub)
        Assert.Equal("0° 00' 00""/0.000 0° 00' 00""/0.000", deltas)
    End Sub
End Class

''' <summary>What the user types, picks and clicks in the entry grid, as under Mono.</summary>
Public Class GridInputTests
    <Fact>
    Public Sub TypedRadiusAndArcLengthGiveTheDeltaOfRightAndLeftArcs()
        Dim c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Ui.Dialogs.Clear()
                   Ui.Answer("Yes", "Yes")
                   ' The delta is arc length over radius: 78.5398 / 50 and 62.8319 / 40 are both
                   ' about 1.5708 radians, which is 90°.
                   Grid.Rows({"Point", "5=0,0"}, {"Arc", "8=50", "10=78.5398"}, {"Arc", "8=-40", "10=62.8319"})
                   c = {Cell(1, 9), Cell(2, 9), Cell(2, 10)}
               End Sub)
        ' Row 2's arc length stays as typed, so the answers keep radius and length and only the
        ' delta is derived.
        Assert.Equal({"90°00'00""", "90°00'00""", "62.8319"}, c)
        Assert.Equal(2, Ui.Dialogs.Count) ' the hold-radius question, once an arc
    End Sub

    <Fact>
    Public Sub ALeftArcHeldByItsAngleKeepsItsNegativeRadius()
        Dim c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"}, {"Arc", "7=L90", "8=-40", "9=90"})
                   Ui.Answer("No") ' hold the angle
                   ' With the 90° delta held, an arc length of 100 needs radius 100 / (π/2) =
                   ' 63.662, and the row keeps the left arc's minus sign.
                   Type(1, 10, "100")
                   Leave()
                   c = {Cell(1, 8), EntryJobTests.Pt(Cell(1, 15))}
               End Sub)
        ' A quarter arc of radius 63.662 from 0,0 ends 63.662 east and 63.662 north of it.
        Assert.Equal({"-63.662", "63.662,63.662"}, c)
    End Sub

    <Fact>
    Public Sub APointPickedIntoTheNewRowStaysAndACancelledPickAddsNoRow()
        Dim c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"})
                   Dim g As DataGridView = Ui.Page().DataEntryGrid
                   g.CurrentCell = g.Rows(g.NewRowIndex).Cells(5)
                   g.Refresh() ' the picker button shows on the painted cell
                   Ui.Page().PickerButton.PerformClick()
                   g.CurrentCell = g.Rows(g.NewRowIndex).Cells(5)
                   g.Refresh() ' the picker button shows on the painted cell
                   Ui.Page().PickerButton.PerformClick()
                   c = {EntryJobTests.Pt(Cell(1, 5)), CStr(g.Rows.Count)}
               End Sub, "Xyz", "3,4", "ESC")
        ' The three rows are the start point, the picked 3,4 and the grid's new row; Xyz did not
        ' become the location, and the cancelled second pick added nothing.
        Assert.Equal({"3.000,4.000", "3"}, c)
    End Sub

    ''' <summary>Right-click on the first row, Show Columns, a click on each item named, then Apply.</summary>
    Private Shared Sub ShowColumns(ParamArray items() As String)
        Dim page As DataGridPage = Nothing
        Ui.Run(Sub() page = Ui.Page())
        Click(page.DataEntryGrid, page.DataEntryGrid.GetCellDisplayRectangle(2, 0, False), 3)
        Click(page.ContextMenuStripRow, page.ShowColumnMenuItem.Bounds)
        For Each text As String In items.Concat({"Apply"})
            ' Items are found by their text, so renaming a menu item breaks these tests; each
            ' named item is clicked once before Apply.
            Click(page.ContextMenuStripShowColumn, page.ContextMenuStripShowColumn.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = text).Bounds)
        Next
    End Sub

    <Fact>
    Public Sub ShowColumnsHidesTheUntickedAndShowsTheTickedColumns()
        Dim shown As New List(Of Boolean)
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"})
               End Sub)
        ShowColumns("Angle", "Direction")
        Ui.Run(Sub() shown.AddRange({Ui.Page().DataEntryGrid.Columns(1).Visible, Ui.Page().DataEntryGrid.Columns(2).Visible}))
        ShowColumns("Angle")
        Ui.Run(Sub() shown.AddRange({Ui.Page().DataEntryGrid.Columns(1).Visible, Ui.Page().DataEntryGrid.Columns(2).Visible}))
        ShowColumns("Direction")
        ' Each click toggles an item: Angle and Direction start shown and the first call hides
        ' both, the second call shows Angle again, and the last call ticks Direction back.
        Assert.Equal({False, False, True, False}, shown)
    End Sub

    <Fact>
    Public Sub NewAfterAltF4OnTheNewRowsSideLeavesAnEmptyGrid()
        Dim g As DataGridView = Nothing, rows As Integer
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=1000,1000"}, {"Line", "5=1100,1000"})
                   g = Ui.Page().DataEntryGrid
               End Sub)
        ' The first click lands on the side cell of row 2, which is the grid's new row, before
        ' focus moves to the empty area.
        Click(g, g.GetCellDisplayRectangle(0, 2, False))
        Click(g, New System.Drawing.Rectangle(500, 150, 1, 1)) ' the empty grid area
        Xdo("key alt+F4")
        Ui.Answer("Yes")
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   g.Refresh()
                   rows = g.Rows.Count
               End Sub)
        ' One row means New left only the grid's new row behind.
        Assert.Equal(1, rows)
    End Sub
    <Fact>
    Public Sub CommandLineAngleAndDistanceAfterAnAngleTypeKeywordFillTheRow()
        Dim c As New List(Of String)
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"}, {"Line", "1=N", "3=10"}, {"Line"})
                   Dim g As DataGridView = Ui.Page().DataEntryGrid
                   For Each r As Integer In {1, 2}
                       g.ClearSelection()
                       g.Rows(r).Selected = True
                       Ui.Page().TSM_CommandLine.PerformClick()
                       c.AddRange({Cell(r, 1), Cell(r, 3)})
                   Next
               End Sub, "AngleDistance", "45", "20", "AngleDistance", "Deflection", "R90", "50")
        ' Row 1's 45, entered after the first keyword, shows as the bearing N 45° E, while row 2's
        ' R90, entered after Deflection, stays as typed, with distance 50.
        Assert.Equal({"N 45°00'00"" E", "20", "R90", "50"}, c)
    End Sub

    <Fact>
    Public Sub PickAndCommandLineAfterASideShotStartAtTheLegsEnd()
        Dim c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"}, {"Line", "1=N", "3=100"}, {"Side Shot", "1=E", "3=50"}, {"Line"})
                   Dim g As DataGridView = Ui.Page().DataEntryGrid
                   g.ClearSelection()
                   g.Rows(3).Selected = True
                   Ui.Page().PickBearingAndDistanceMenu.PerformClick()
                   c = {Cell(3, 1), Cell(3, 3), Nothing, Nothing}
                   Ui.Page().TSM_CommandLine.PerformClick() ' the command line starts there too
                   c(2) = Cell(3, 1) : c(3) = Cell(3, 3)
               End Sub, "0,200", "100,100")
        ' The pick starts from the leg's end 0,100, not from the side shot's 50,100: 0,200 lies
        ' 100 north of it, and the command line's 100,100 lies 100 east.
        Assert.Equal({"N", "100.000", "E", "100"}, c)
    End Sub

    <Fact>
    Public Sub AnArcFromAPolylineTakesATypedRadius()
        Dim handle As String = DrawingJobTests.LineAndQuarterArc(), c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().CreateFromPolyline.PerformClick()
                   Type(2, 8, "-50")
                   Leave()
                   c = {Cell(2, 8), EntryJobTests.Pt(Cell(2, 15))}
               End Sub, handle)
        ' Only the radius changes: the 90° delta holds, so the chord from 100,0 becomes 50 × √2 =
        ' 70.711 and still runs north.
        Assert.Equal({"-50", "100.000,70.711"}, c)
    End Sub
End Class

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices

''' <summary>
''' Works against the host drawing. LineAndQuarterArc puts a polyline in model space for other tests
''' to import by handle. InDrawing counts entities of one type before and after the page's drawing
''' buttons run.
''' </summary>
Public Class DrawingJobTests
    ''' <summary>The entities of a kind in the drawing's model space.</summary>
    Private Shared Function InDrawing(Of T As Entity)() As List(Of T)
        Dim db As Database = Util.CurrentDoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim ms = DirectCast(tr.GetObject(DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            ' Every model-space object is opened for read and filtered by type; the transaction
            ' ends uncommitted, which is enough for reading.
            Return ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of T).ToList()
        End Using
    End Function

    ''' <summary>Draws a line east, then a counter-clockwise quarter arc (bulge tan(22.5 deg)) north; its handle.</summary>
    Friend Shared Function LineAndQuarterArc() As String
        Dim handle As String = Nothing
        Ui.Run(Sub()
                   Dim pl As New Polyline()
                   pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
                   ' The positive bulge makes the segment from 100,0 to 100,100 turn left about
                   ' 50,50, with radius 70.711 and length 111.073.
                   pl.AddVertexAt(1, New Point2d(100, 0), Math.Tan(Math.PI / 8), 0, 0)
                   pl.AddVertexAt(2, New Point2d(100, 100), 0, 0, 0)
                   Util.CommitEnt(pl)
                   handle = pl.Handle.ToString()
               End Sub)
        Return handle
    End Function

    <Fact>
    Public Sub CreateFromPolylineThenAddPolylineAndCogoPoints()
        Dim handle As String = LineAndQuarterArc()
        Dim rows() As String = Nothing, points As Integer, plines As Integer, numbered As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().CreateFromPolyline.PerformClick()
                   ' Row 2's radial direction N 45° W points from 100,0 to the centre 50,50, and
                   ' the negative radius marks the left turn.
                   rows = {Cell(0, 5), Cell(1, 1) & " " & Cell(1, 3), Cell(2, 7) & " " & Cell(2, 8) & " " & Cell(2, 9), Cell(2, 10), EntryJobTests.Pt(Cell(2, 15))}
                   Grid.Rows({"Line", "1=N"}) ' a row without a computed point
                   points = InDrawing(Of CogoPoint)().Count
                   plines = InDrawing(Of Polyline)().Count
                   Ui.Page().AddPolylineButton.PerformClick()
                   Ui.Page().AddCogoPointsButton.PerformClick()
                   ' The three points come from the start, line-end and arc-end rows; the appended
                   ' N row has no distance, so it adds no point, and the polyline count rises by
                   ' one.
                   points = InDrawing(Of CogoPoint)().Count - points
                   plines = InDrawing(Of Polyline)().Count - plines
                   numbered = Cell(2, 13)
               End Sub, handle)
        Assert.Equal({"0.0000, 0.0000", "E 100.000", "N 45°00'00"" W -70.711 90°00'00""", "111.073", "100.000,100.000"}, rows)
        Assert.Equal(1, plines)
        Assert.Equal(3, points)
        Assert.False(String.IsNullOrEmpty(numbered))
    End Sub

    <Fact>
    Public Sub RowMenuDeletesWithItsCogoPointAndMovesRows()
        Dim c() As String = Nothing, gone As Boolean
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=500,500"}, {"Line", "1=N", "3=10"}, {"Line", "1=E", "3=20"}, {"Line", "1=S", "3=30"})
                   Ui.Page().AddCogoPointsButton.PerformClick()
                   Dim handle As Long = CLng(Cell(1, 14))
                   Dim g As DataGridView = Ui.Page().DataEntryGrid
                   g.ClearSelection() : g.Rows(1).Selected = True
                   Ui.Page().DeleteRowToolStripMenuItem.PerformClick()
                   ' The row's COGO point handle was read from column 14 before the delete, so
                   ' this checks the object that the deleted row owned.
                   gone = Util.CurrentDoc.Database.GetObjectId(False, New Handle(handle), 0).IsErased
                   g.ClearSelection() : g.Rows(2).Selected = True
                   Ui.Page().MoveUpToolStripMenuItem.PerformClick()
                   ' After N 10 is deleted, the rows are E 20 then S 30 from 500,500; moving S 30
                   ' up recomputes them as 500,470 then 520,470.
                   c = {Cell(1, 1), EntryJobTests.Pt(Cell(1, 15)), Cell(2, 1), EntryJobTests.Pt(Cell(2, 15))}
               End Sub)
        Assert.True(gone)
        Assert.Equal({"S", "500.000,470.000", "E", "520.000,470.000"}, c)
    End Sub

    <Fact>
    Public Sub SetLayerAddsTheLayerAndDrawBlockEndsItsTransaction()
        Dim layer As ObjectId, has As Boolean, open As Integer
        Ui.Run(Sub()
                   layer = Util.SetLayer("Traverse")
                   Dim db As Database = Util.CurrentDoc.Database
                   Using tr As Transaction = db.TransactionManager.StartTransaction()
                       has = DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable).Has("Traverse")
                   End Using
                   Assert.ThrowsAny(Of Exception)(Function() Draw.DrawBlock(False)) ' the host has no block without a name
                   open = db.TransactionManager.NumberOfActiveTransactions
               End Sub)
        Assert.True(layer.IsValid)
        Assert.True(has)
        ' Zero active transactions shows that DrawBlock ends its transaction even when it throws.
        Assert.Equal(0, open)
    End Sub
End Class

' Runs a traverse data-entry grid inside an AutoCAD palette, where each grid row is a traverse
' side (Point, Line, Arc or Side Shot). Edits mark the data changed, set which cells the row's
' type allows and redraw the traverse through Draw. Every pick in the drawing sits between
' paletteSetInterimHide and paletteSetStopInterimHide, and bInterimPaletteSetHide makes
' PaletteSet_StateChanged ignore that hide. Data is saved and read as comma-separated .trv2 lines
' in trv2IoCols order, imported from .trvx through TrvxFileImporter or taken from a polyline
' through ImportGraphics. bTraverseChanged drives checkAndPromptDataSave before New, Open,
' Create-from-polyline and a palette close discard the grid. Row 0 is the start point, and the
' insert, delete and move commands refuse to act on it or on the grid's final row.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports System.Drawing
Imports Autodesk.AutoCAD

Friend Class DataGridPage

    ''' <summary>
    ''' Columns 0 through MAX_VISIBLE_COL are the ones the user sees. The visibility map, header
    ''' painting, the show-column menu array and the code strings in enableRowCells all run over
    ''' this range, so each of them needs at least MAX_VISIBLE_COL + 1 entries.
    ''' </summary>
    Private Const MAX_VISIBLE_COL As colIndex = colIndex.ePoint

    ''' <summary>
    ''' Opening offers .trv2 first and .trvx second, while saving offers only .trv2, so only the
    ''' native format is ever written.
    ''' </summary>
    Private Shared ReadOnly FILE_DLG_FILTER_OPEN As String = "TRV2 files (*.trv2)|*.trv2|TRVX files (*.trvx)|*.trvx"
    Private Shared ReadOnly FILE_DLG_FILTER_SAVE As String = "TRV2 files (*.trv2)|*.trv2"
    Private Shared ReadOnly FILE_EXT_TRV2 As String = ".trv2"
    Private Shared ReadOnly FILE_EXT_TRVX As String = ".trvx"
    Private Shared ReadOnly FILE_DLG_DEFAULT_EXT As String = FILE_EXT_TRV2
    ''' <summary>
    ''' Gives the field order of a .trv2 line: writeRow, setRowData and validateInputLine all index
    ''' by position here, with position 0 being the side type. Reordering this array changes the
    ''' file format and misreads files already saved.
    ''' </summary>
    Private Shared ReadOnly trv2IoCols As colIndex() = {colIndex.eSide, colIndex.eAngle, colIndex.eDistance, colIndex.eLocation, colIndex.eReverse, colIndex.eRadialAngle, colIndex.eRadius, colIndex.eDeltaAngle, colIndex.eArcLength, colIndex.eCenter, colIndex.eFlip, colIndex.eControl}

    ' used to determine if when user hits up/down arrow if select is moved
    Dim g_currentCell As DataGridViewCell

    ''' <summary>
    ''' Set by the dirty-state handler when a visible column's cell turns dirty, and read and reset
    ''' by CellValidated, so dependent-cell updates run only after a real edit.
    ''' </summary>
    Dim g_cellChanged As Boolean
    ''' <summary>
    ''' One show/hide flag per visible column, indices 0 to MAX_VISIBLE_COL inclusive. It is copied
    ''' to and from the menu checks by updateUserColumnSelection and applied to the grid by
    ''' updateColumnShow.
    ''' </summary>
    Dim columnUserSelectionMap(MAX_VISIBLE_COL) As Boolean

    ' current traverse data file name
    Dim strCurrentFile As String = ""
    ' flag indicating unsaved data on traverse pages
    Dim bTraverseChanged As Boolean = False
    ' flag set while the palette set is hidden for picking in the drawing
    Dim bInterimPaletteSetHide As Boolean = False


    ''' <summary>
    ''' The kind of value the picker button fetches from the drawing for a column; eNone keeps the
    ''' picker hidden.
    ''' </summary>
    Private Enum PickableValueType As Integer
        eNone
        ePoint
        eDistance
        eAngle
    End Enum

    ''' <summary>
    ''' The state-change handler is attached only if Commands.m_ps already exists when the page is
    ''' built; without it there is no redraw on show and no save prompt on close. All columns start
    ''' marked visible.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not Commands.m_ps Is Nothing Then
            AddHandler Commands.m_ps.StateChanged, AddressOf Me.PaletteSet_StateChanged
        End If
        For i As Integer = 0 To MAX_VISIBLE_COL
            columnUserSelectionMap(i) = True
        Next
    End Sub

    ''' <summary>
    ''' Counts every grid row, including the new-row entry, minus side shots. An empty side cell
    ''' counts as a row.
    ''' </summary>
    Public Function getNonSideShotRowCount() As Integer
        ' For example, rows Point, Line, Side Shot, Line plus the new-row entry give 5 − 1 = 4.
        Dim nonSideShotRowCount As Integer = DataEntryGrid.Rows.Count
        For Each row As DataGridViewRow In DataEntryGrid.Rows
            If "Side Shot".Equals(row.Cells(colIndex.eSide).Value) Then
                nonSideShotRowCount -= 1
            End If
        Next
        Return nonSideShotRowCount
    End Function

    ''' <summary>
    ''' Clears what was drawn, then draws each row against the last non-side-shot row above it, so a
    ''' side starts from the leg it hangs off and a side shot never becomes the start of a later
    ''' row. relocateCOGO is passed on to Draw.DrawRow, reZoom zooms to the traverse extents, and
    ''' the current row is flagged so Draw can mark it.
    ''' </summary>
    Private Sub drawTraverse(Optional ByVal relocateCOGO As Boolean = True, Optional ByVal reZoom As Boolean = True)
        Draw.Clear()

        Dim previousLegRow As DataGridViewRow
        Dim bCurrentRow As Boolean
        For Each row As DataGridViewRow In DataEntryGrid.Rows
            ' Nothing for row 0 and for rows with only side shots above them.
            previousLegRow = getLastNonSideShotRow(row.Index)
            bCurrentRow = row Is DataEntryGrid.CurrentRow
            Draw.DrawRow(row, previousLegRow, relocateCOGO, Draw.eLabel.eMiddle, bCurrentRow)
        Next
        If reZoom Then
            zoomExtents()
        End If
        ' Updates the AutoCAD screen so the new graphics appear while focus stays in the palette.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
    End Sub

    '// cell mouse click input to drawing doc database
    Private Sub DataEntryGrid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataEntryGrid.CellMouseDown
        ' Only a right-click changes the selection, so the context menu acts on the row under the
        ' pointer.
        If (e.Button <> MouseButtons.Right) Then
            Return
        End If

        ' Ignore column/Header clicks
        If (e.RowIndex < 0) Then Return

        ' enhance the traverse side select to new selected row on right button click
        If (DataEntryGrid.Rows(e.RowIndex).Selected) Then
            ' A row that is already selected keeps the current selection, so a multi-row selection
            ' survives for Delete Row.
            Return
        End If

        DataEntryGrid.ClearSelection()
        DataEntryGrid.Rows(e.RowIndex).Selected = True
    End Sub

    Private Sub DataEntryGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataEntryGrid.CellValueChanged
        ' Value changes while the grid holds one row or fewer do not count as unsaved data.
        If DataEntryGrid.RowCount > 1 Then
            bTraverseChanged = True
        End If
    End Sub

    Private Sub DataEntryGrid_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataEntryGrid.RowsAdded
        If (DataEntryGrid.RowCount > 1) Then
            bTraverseChanged = True
        End If

        ' Adding several rows at once skips the default side type and cell enabling below.
        If e.RowCount > 1 Then Return 'new rowCount is 1 when add row


        Dim lastRow As DataGridViewRow = DataEntryGrid.Rows.Item(e.RowIndex)
        Dim sideCell As DataGridViewCell = lastRow.Cells.Item(colIndex.eSide)
        ' An empty side gets "Point" on row 0 and "Line" anywhere else, and the row's editable
        ' cells then follow from that type.
        If sideCell.Value Is Nothing OrElse sideCell.Value.Equals(String.Empty) Then
            sideCell.Value = If(e.RowIndex = 0, "Point", "Line")
        End If
        enableRowCells(lastRow)
    End Sub

    Private Sub DataEntryGrid_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataEntryGrid.RowsRemoved
        bTraverseChanged = True
    End Sub

    Private Sub DataEntryGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataEntryGrid.CellEnter

        ' Current-cell changes made while the grid lacks focus, such as during file loads or
        ' picks, skip the Tab skipping and the redraw below.
        If DataEntryGrid.Focused = False Then Return


        Dim selectedcell As DataGridViewCell = DataEntryGrid.CurrentCell

        ' Tab moves on to the next cell, so these columns are passed through instead of being
        ' edited.
        If selectedcell.ColumnIndex = colIndex.eDirection Or selectedcell.ColumnIndex = colIndex.eLength Then
            ' on entering distance inside cell, skip it and go next cell
            ' like on new line insert.
            SendKeys.Send("{TAB}")
            Return
        End If
        ' Grey means Control.DefaultBackColor, which enableRowCells and enableArcFlip give to
        ' cells they also make read-only, so the color test finds the cells disabled for the row's
        ' type.
        If selectedcell.Style.BackColor = System.Windows.Forms.Control.DefaultBackColor Then
            ' on entering grey cell, skip it and go next cell
            SendKeys.Send("{TAB}")
            Return
        End If

        ' Static across calls. The first arrival at a row's radial-angle cell is skipped with Tab
        ' and the row is remembered, and a second arrival in the same row stops there and clears
        ' the memory. Entering a distance cell also clears it. For example, tabbing into row 3's
        ' radial angle skips it and stores 3; going back into it then accepts the cell and resets
        ' to −1.
        Static skippedRadialRow As Integer = -1
        If selectedcell.ColumnIndex = colIndex.eDistance Then
            skippedRadialRow = -1
        End If
        If selectedcell.ColumnIndex = colIndex.eRadialAngle Then
            If selectedcell.RowIndex = skippedRadialRow Then
                skippedRadialRow = -1
            Else
                skippedRadialRow = selectedcell.RowIndex
                SendKeys.Send("{TAB}")
                Return
            End If
        End If
        ' Redraws without relocating or zooming only when the current row changes, so the
        ' highlighted row in the drawing follows the cursor without a redraw on every move within
        ' a row.
        If g_currentCell Is Nothing OrElse g_currentCell.RowIndex <> selectedcell.RowIndex Then
            drawTraverse(False, False)
        End If
        g_currentCell = selectedcell
    End Sub

    '// New
    Private Sub NewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewButton.Click

        ' Declining the prompt leaves the grid, the drawing and the file name untouched.
        If checkAndPromptDataSave(My.Resources.AECCCGP_STR_CAPTION_CREATE_NEW_TRVERSE) = False Then
            Return
        End If

        Draw.Clear()
        ' Without a current cell no edit is left open: Mono's Clear would keep a row being edited
        ' under a stale index, which its next paint fails on.
        DataEntryGrid.CurrentCell = Nothing
        DataEntryGrid.Rows.Clear()
        ' The picker's cell is gone, so the picker is hidden until a new current cell is painted.
        PickerButton.Hide()
        setCurrentFile("")
        ' Clearing raised RowsRemoved, which set the flag, so an empty new traverse is marked
        ' unchanged here.
        bTraverseChanged = False
    End Sub

    ''' <summary>
    ''' Draws two group headers in the top band of the header row: one runs from the eAngle column
    ''' through eReverse and shows the point/line/chord label, the other runs from eRadialAngle
    ''' through eFlip and shows the arc label. This relies on each start column coming before its
    ''' end column in the loop order.
    ''' </summary>
    Private Sub DataEntryGrid_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataEntryGrid.Paint
        Dim rec As System.Drawing.Rectangle

        For i As Integer = 1 To MAX_VISIBLE_COL
            Dim rect2 As System.Drawing.Rectangle = DataEntryGrid.GetCellDisplayRectangle(i, -1, True)

            'First General cell & direction cell, simply update the rect for coming up cells
            If i = colIndex.eAngle OrElse i = colIndex.eRadialAngle Then
                rec.Location = rect2.Location
                rec.Width = rect2.Width
                rec.Height = 20
            Else
                'Check Display
                If DataEntryGrid.Columns(i).Visible = True Then
                    rec.Width = rec.Width + rect2.Width
                End If
            End If
            'draw the rect and line and string inside
            If i = colIndex.eReverse OrElse i = colIndex.eFlip Then
                ' Moving the band one pixel left and clipping to a copy shifted one pixel right
                ' and down leaves only its right and bottom border lines visible.
                rec.X = rec.X - 1
                Dim rect1 = rec
                rect1.X = rect1.X + 1
                rect1.Y = rect1.Y + 1
                e.Graphics.SetClip(rect1)
                ' Filling with the header back color covers whatever the grid painted in that
                ' band.
                Using backBrush As New SolidBrush(DataEntryGrid.ColumnHeadersDefaultCellStyle.BackColor)
                    e.Graphics.FillRectangle(backBrush, rec)
                End Using
                e.Graphics.DrawRectangle(Pens.Gray, rec)
                Dim strFormater As New System.Drawing.StringFormat
                strFormater.Alignment = StringAlignment.Center
                ' The label sits centered at the bottom of the band.
                strFormater.LineAlignment = StringAlignment.Far

                Dim theColumnName As String = If(colIndex.eReverse = i, My.Resources.AECCCGP_STR_HEADER_POINT_LINE_CHORD, My.Resources.AECCCGP_STR_HEADER_ARC)
                Dim font = DataEntryGrid.ColumnHeadersDefaultCellStyle.Font
                Dim theBrush = New SolidBrush(DataEntryGrid.ColumnHeadersDefaultCellStyle.ForeColor)
                e.Graphics.DrawString(theColumnName, font, theBrush, rec, strFormater)
                theBrush.Dispose()
                strFormater.Dispose()
                ' Clears the clip so later painting on this Graphics is not limited to the band.
                e.Graphics.ResetClip()
            End If
        Next

    End Sub

    ' paint the column headers and position the picker button on the current cell
    Private Sub DataEntryGrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataEntryGrid.CellPainting

        ' Column headers paint their background over the whole cell but their text only in the
        ' lower half, leaving the top half for the group labels from DataEntryGrid_Paint. For
        ' example, a 40-pixel header gets its text in the 20 pixels starting 20 pixels down.
        If e.RowIndex = -1 AndAlso e.ColumnIndex > -1 Then


            e.PaintBackground(e.CellBounds, False)
            Dim newRec As Rectangle = e.CellBounds
            newRec.Y = newRec.Y + CInt(e.CellBounds.Height / 2)
            newRec.Height = CInt(e.CellBounds.Height / 2)
            e.PaintContent(newRec)
            e.Handled = True

        End If


        ' Placing the picker rides on the painting of the current cell. The statics remember the
        ' cell the picker was last placed on, so it is moved only when it was hidden or the
        ' current cell changed.
        Dim theCurrentCell As DataGridViewCell = DataEntryGrid.CurrentCell
        If theCurrentCell Is Nothing Then Return
        If theCurrentCell.RowIndex = e.RowIndex AndAlso theCurrentCell.ColumnIndex = e.ColumnIndex Then
            Static theCurRow As Integer = -1
            Static theCurCoumn As Integer = -1
            Dim bCurCellNotChange As Boolean = (theCurCoumn = e.ColumnIndex AndAlso theCurRow = e.RowIndex)
            Dim bCurCellChanged As Boolean = Not bCurCellNotChange
            '标识可以显示聚焦框
            Dim bShowPicker As Boolean = (PickableValueType.eNone <> getCellPickableValueType(theCurrentCell.ColumnIndex) AndAlso theCurrentCell.Style.BackColor <> System.Windows.Forms.Control.DefaultBackColor)
            If bShowPicker = False AndAlso PickerButton.Visible Then
                PickerButton.Hide()
            ElseIf bShowPicker = True Then
                If (Not PickerButton.Visible OrElse bCurCellChanged) Then
                    ' A 23 by 23 button against the cell's right edge, one pixel above its top.
                    PickerButton.Height = 23
                    PickerButton.Width = 23
                    PickerButton.Top = e.CellBounds.Top - 1
                    PickerButton.Left = e.CellBounds.Right - PickerButton.Width
                    PickerButton.Show()
                    PickerButton.Invalidate()
                    theCurCoumn = e.ColumnIndex
                    theCurRow = e.RowIndex
                End If
            End If

        End If
    End Sub


    Private Sub DataEntryGrid_Enter(sender As Object, ByVal e As System.EventArgs) Handles DataEntryGrid.Enter
        Try
            ' With the grid as parent, the CellBounds used to place the picker are in the right
            ' coordinates; any exception from setting the parent is ignored.
            PickerButton.Parent = sender
        Catch

        End Try
    End Sub

    Private Sub PickBearingAndDistanceMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PickBearingAndDistanceMenu.Click

        ' Needs exactly one selected row, and row 0 has no leg to pick.
        Dim currentRow As DataGridViewRow = getSingleSeletedRow()
        If currentRow Is Nothing Then
            Return
        End If

        If currentRow.Index = 0 Then Return

        ' The leg starts, as drawn, at the last row above that is not a side shot. Its column 15
        ' holds its resolved end point as text, and the pick starts there. An empty cell means that
        ' row is unresolved.
        Dim aboveRow As DataGridViewRow = getLastNonSideShotRow(currentRow.Index)
        Dim ptObj As Object = aboveRow.Cells.Item(colIndex.eLastPoint).Value
        If ptObj Is Nothing Then ' no above row 3d point resolved
            MessageBox.Show(My.Resources.AECCCGP_MSG_ABOVE_ROW_NOT_COMPLETE,
                           My.Resources.AECCCGP_STR_COGO_EDITOR, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' If the end-point text gives no point, the command stops before the palette is hidden.
        Dim aboveRowPt As Point3d? = Util.StringToPoint(ptObj.ToString)
        If aboveRowPt Is Nothing Then Exit Sub
        ' The palette is hidden, or disabled when docked, during the pick, and restored below
        ' whether or not the pick succeeded.
        paletteSetInterimHide()
        Dim theDrawDirInRadian, theDist As Double
        If Util.PickBearingAndDistance(aboveRowPt.Value, theDrawDirInRadian, theDist) Then
            ' EndEdit commits any open edit before the picked values overwrite the cells.
            DataEntryGrid.EndEdit()
            currentRow.Cells.Item(colIndex.eAngle).Value = Util.AngleToBearing(theDrawDirInRadian, 3)
            currentRow.Cells.Item(colIndex.eDistance).Value = Util.DistanceToString(theDist)
            ' The distance cell becomes current and is marked dirty, so the Tab that leaves it
            ' runs CellValidated's angle/distance case, which clears the location, updates Flip
            ' and redraws.
            DataEntryGrid.CurrentCell = currentRow.Cells.Item(colIndex.eDistance)
            DataEntryGrid.RefreshEdit()
            DataEntryGrid.NotifyCurrentCellDirty(True)
            SendKeys.Send("{TAB}")
        End If
        paletteSetStopInterimHide()
    End Sub

    Private Sub InsertBeforeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertBeforeToolStripMenuItem.Click
        ' The new empty row goes through RowsAdded, which gives it side "Line" and enables its
        ' cells.
        Dim currentRow As DataGridViewRow = getSingleSeletedRow()
        If currentRow Is Nothing Then
            Return
        End If

        ' Nothing may go above row 0, so the start point stays first.
        If currentRow.Index = 0 Then
            Return
        End If
        DataEntryGrid.Rows.Insert(currentRow.Index)
    End Sub

    Private Sub InsertAfterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertAfterToolStripMenuItem.Click
        Dim currentRow As DataGridViewRow = getSingleSeletedRow()
        If currentRow Is Nothing Then
            Return
        End If

        Dim theIdx As Integer = currentRow.Index

        Dim lastTraveSegIdx As Integer = DataEntryGrid.Rows.Count - 1

        ' Refuses the grid's last two rows. For example, with 5 rows (indices 0 to 4), selecting
        ' row 3 does nothing, while row 2 inserts a row at index 3.
        If theIdx >= lastTraveSegIdx - 1 Then
            Return
        End If
        DataEntryGrid.Rows.Insert(theIdx + 1)

    End Sub

    Private Sub DeleteRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRowToolStripMenuItem.Click

        Dim rowCol As DataGridViewSelectedRowCollection = DataEntryGrid.SelectedRows
        If rowCol.Count = 0 Then
            Return
        End If

        ' Each selected row goes through deleteSingleRow, which skips row 0 and the grid's final
        ' row; the redraw with relocation and zoom runs once after all removals.
        For Each row As DataGridViewRow In rowCol
            deleteSingleRow(row)
        Next

        drawTraverse(True, True) 'refresh traverse
    End Sub

    '// the traverse node
    Private Sub deleteSingleRow(ByVal row As DataGridViewRow)
        If row.Index = 0 Then
            Return
        End If
        Dim theLastTraveSegIdx As Integer = DataEntryGrid.Rows.Count - 1
        If row.Index = theLastTraveSegIdx Then
            Return
        End If

        ' The row's derived COGO point is removed while the row still exists, because its
        ' identifiers are read from the row's cells.
        cleanDerivedCogoPoint(row)
        DataEntryGrid.Rows.Remove(row)
    End Sub
    Private Sub MoveUpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpToolStripMenuItem.Click

        Dim currentRow As DataGridViewRow = getSingleSeletedRow()
        If currentRow Is Nothing Then
            Return
        End If
        Dim theIdx As Integer = currentRow.Index
        Dim theLastTraveSegIdx = DataEntryGrid.Rows.Count - 1

        ' The grid's final row never moves.
        If theIdx = theLastTraveSegIdx Then
            Return
        End If

        ' Rows 0 and 1 don't move up, so nothing is swapped into row 0; for example, row 2 swaps
        ' with row 1.
        If theIdx < 2 Then 'don't move to row 0 as 0 is special
            Return
        End If
        swapRow(theIdx - 1, theIdx)
        drawTraverse(True, True) 'refresh traverse

    End Sub

    Private Sub MoveDownToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownToolStripMenuItem.Click
        Dim currentRow As DataGridViewRow = getSingleSeletedRow()
        If currentRow Is Nothing Then
            Return
        End If
        Dim theIdx As Integer = currentRow.Index
        If theIdx = 0 Then
            Return 'don't move row 0
        End If
        Dim theLastTraveSegIdx = DataEntryGrid.Rows.Count - 1
        ' Refuses the grid's last two rows: with 6 rows (indices 0 to 5), row 4 stays and row 3
        ' swaps with row 4.
        If theIdx >= theLastTraveSegIdx - 1 Then
            Return
        End If
        swapRow(theIdx, theIdx + 1)
        drawTraverse(True, True) 'refresh traverse
    End Sub

    ''' <summary>
    ''' Needs r1 &lt; r2. Removing r2 first leaves r1's index unchanged, and the two inserts then
    ''' put the rows back exchanged: for r1 = 2 and r2 = 3, remove 3, remove 2, insert the old row 3
    ''' at 2 and the old row 2 at 3. The saved current cell belongs to one of these row objects, so
    ''' restoring it returns the cursor to the cell that moved.
    ''' </summary>
    Private Sub swapRow(ByVal r1 As Integer, ByVal r2 As Integer)

        Dim theCurrentCell As DataGridViewCell = DataEntryGrid.CurrentCell

        Dim rowObj1, rowObj2 As DataGridViewRow
        With DataEntryGrid.Rows
            rowObj1 = .Item(r1)
            rowObj2 = .Item(r2)
            .RemoveAt(r2)
            .RemoveAt(r1)
            .Insert(r1, rowObj2)
            .Insert(r2, rowObj1)
        End With
        DataEntryGrid.CurrentCell = theCurrentCell

    End Sub
    '// single seleted row
    Private Function getSingleSeletedRow() As DataGridViewRow
        Dim rowCol As DataGridViewSelectedRowCollection = DataEntryGrid.SelectedRows
        ' Nothing for no selection or several selected rows, so the row commands act on exactly
        ' one row.
        If (rowCol.Count = 0 OrElse rowCol.Count > 1) Then
            Return Nothing
        End If

        Return rowCol.Item(0)
    End Function

    Private Sub DataEntryGrid_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataEntryGrid.CellValidated
        ' Runs each time a cell is validated but acts only after the dirty handler flagged an
        ' edit.
        If g_cellChanged = False Then Return

        Dim obj As Object = DataEntryGrid.CurrentCell.Value
        Dim theNewVal As String = Nothing

        If Not obj Is Nothing Then
            theNewVal = obj.ToString().Trim
        End If

        ' A non-empty value clears the inputs that conflict with it: angle or distance clears the
        ' location, while location, radial angle, delta angle or arc length clear angle and
        ' distance. An empty value skips all of this but still redraws.
        If Not [String].IsNullOrEmpty(theNewVal) Then

            Select Case e.ColumnIndex
                Case colIndex.eAngle, colIndex.eDistance
                    DataEntryGrid.CurrentRow.Cells(colIndex.eLocation).Value = Nothing
                    enableArcFlip(DataEntryGrid.CurrentRow)
                Case colIndex.eLocation
                    clearAngleDistance(DataEntryGrid.CurrentRow)
                Case colIndex.eRadialAngle
                    clearAngleDistance(DataEntryGrid.CurrentRow)
                    enableArcFlip(DataEntryGrid.CurrentRow)
                Case colIndex.eDeltaAngle
                    ' Whatever GetDeltaAngleFromString parses is written back through
                    ' RadianDeltaAngleToDegreeString, so the cell shows one format however it was
                    ' typed, and an empty radial angle may then be filled from the radius.
                    Dim rad As Double
                    Util.GetDeltaAngleFromString(theNewVal, rad)
                    DataEntryGrid.CurrentCell.Value = Util.RadianDeltaAngleToDegreeString(rad, 3)
                    clearAngleDistance(DataEntryGrid.CurrentRow)
                    enableArcFlip(DataEntryGrid.CurrentRow)
                    autoFillInRadialAngle(DataEntryGrid.CurrentRow)
                Case colIndex.eArcLength
                    clearAngleDistance(DataEntryGrid.CurrentRow)
                    enableArcFlip(DataEntryGrid.CurrentRow)
                    ' An arc length asks the user whether to hold the radius or the angle, and
                    ' recomputes the other value.
                    RecomputeArc(DataEntryGrid.CurrentRow)
            End Select
        End If

        drawTraverse(True, True) 'refresh traverse

        ' Resetting the flag and the dirty state stops the next validation from repeating this
        ' work.
        g_cellChanged = False
        DataEntryGrid.NotifyCurrentCellDirty(False)
    End Sub

    '// Format Reverse[X]
    '   Called on cell Dirty
    Private Sub DataEntryGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataEntryGrid.CurrentCellDirtyStateChanged
        ' Reverse and Flip checkboxes commit at once, so they redraw without the user leaving the
        ' cell; on a grey cell the edit is cancelled, so a disabled checkbox cannot change. The
        ' side type also commits at once and re-enables the row's cells for the new type. Other
        ' visible columns only set g_cellChanged and leave the work to CellValidated.
        If Not DataEntryGrid.IsCurrentCellDirty Then Return

        Dim theCurCell As DataGridViewCell = DataEntryGrid.CurrentCell

        If theCurCell.ColumnIndex = colIndex.eReverse OrElse theCurCell.ColumnIndex = colIndex.eFlip Then
            If theCurCell.Style.BackColor = System.Windows.Forms.Control.DefaultBackColor Then
                DataEntryGrid.CancelEdit()
            Else
                DataEntryGrid.CommitEdit(DataGridViewDataErrorContexts.Commit) 'won't fire 'DataEntryGrid_CellValueChanged event without this
                drawTraverse(True, True) 'refresh traverse
            End If
            Exit Sub
        End If

        If theCurCell.ColumnIndex = colIndex.eSide Then
            DataEntryGrid.CommitEdit(DataGridViewDataErrorContexts.Commit) 'won't fire 'DataEntryGrid_CellValueChanged event without this

            enableRowCells(theCurCell.OwningRow)

            drawTraverse(True, True) 'refresh traverse
            Exit Sub
        End If

        '// Enable Data input
        If DataEntryGrid.Columns(theCurCell.ColumnIndex).Visible Then
            g_cellChanged = True 'flag it before call draw
        End If

        theCurCell = Nothing

        Return
    End Sub
    ''' <summary>
    ''' Each code string has one character per column from 0 to MAX_VISIBLE_COL: a "1" makes column
    ''' i editable with the row's back color, anything else makes it read-only and grey. Point and
    ''' Arc rows have their own strings, and every other side value, including Line, Side Shot and
    ''' empty, uses the last one. Each string must have at least MAX_VISIBLE_COL + 1 characters.
    ''' </summary>
    Private Sub enableRowCells(ByVal row As DataGridViewRow)
        Dim backColor1 As System.Drawing.Color = row.DefaultCellStyle.BackColor
        Dim backColor2 As System.Drawing.Color = System.Windows.Forms.Control.DefaultBackColor
        Dim code As String = Nothing
        ' A missing side value matches neither named case and takes Case Else.
        Select Case CStr(row.Cells.Item(colIndex.eSide).Value)
            Case "Point"
                code = "10000100000000"
            Case "Arc"
                code = "11010001111110"
            Case Else
                code = "11010110000000"
        End Select

        Dim auth As Boolean
        For i As Integer = 0 To MAX_VISIBLE_COL
            auth = (code.Chars(i) = "1"c)
            row.Cells(i).ReadOnly = Not auth
            row.Cells(i).Style.BackColor = If(auth, backColor1, backColor2)
        Next

        ' Row 0's side cell is locked so the start stays a point. Flip is then decided by
        ' enableArcFlip, which overrides whatever the code string gave that column.
        row.Cells(colIndex.eSide).ReadOnly = (row.Index = 0)
        enableArcFlip(row)
    End Sub

    Private Sub TSM_CommandLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_CommandLine.Click
        ' The selected row's direction and distance come from the command line, from the end point
        ' and direction of the last row above that is not a side shot, as drawn.
        Dim currentRow As DataGridViewRow = getSingleSeletedRow()
        If currentRow Is Nothing OrElse currentRow.Index = 0 Then Return
        Dim aboveRow As DataGridViewRow = getLastNonSideShotRow(currentRow.Index)
        Dim abovePt As Point3d? = Util.StringToPoint(CStr(aboveRow.Cells(colIndex.eLastPoint).Value))
        If abovePt Is Nothing Then
            MessageBox.Show(My.Resources.AECCCGP_MSG_ABOVE_ROW_NOT_COMPLETE,
                           My.Resources.AECCCGP_STR_COGO_EDITOR, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The last-angle cell is read with Val, which takes the leading number of its text.
        Dim input As New DataRow With {.lastPoint = abovePt.Value, .lastAngle = Val(aboveRow.Cells(colIndex.eLastAngle).Value)}
        paletteSetInterimHide()
        ' The cells are written only when InputLine succeeds and the last side reported is eLeft.
        If CommandLine.InputLine(input) AndAlso CommandLine.g_lastSide = Side.eLeft Then
            currentRow.Cells(colIndex.eAngle).Value = input.sAngleString
            currentRow.Cells(colIndex.eDistance).Value = input.sDistanceString
            ' The location is cleared because angle with distance and location are alternative
            ' inputs, as in CellValidated; no cell edit ran validation here, so the redraw is
            ' called directly.
            currentRow.Cells(colIndex.eLocation).Value = Nothing
            drawTraverse(True, True)
        End If
        paletteSetStopInterimHide()
    End Sub

    Sub ContextMenuStripRow_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripRow.ItemClicked
        ' Every column whose header text equals the clicked item's text is shown if the item is
        ' unchecked and hidden if it is checked; items matching no header change nothing.
        Dim theClickedItem As System.Windows.Forms.ToolStripMenuItem = e.ClickedItem
        Dim col As DataGridViewColumn
        For Each col In DataEntryGrid.Columns
            If col.HeaderText = theClickedItem.Text Then
                col.Visible = Not theClickedItem.Checked
            End If
        Next
    End Sub
    '// RecomputeArc
    '   @param row   the datagrid row
    Private Sub RecomputeArc(ByVal row As DataGridViewRow)
        '// get distance
        Dim theChordDist As Double = -1
        ' The chord distance stays −1 when the distance cell is empty, which selects the branch
        ' without a chord below.
        Dim theChordDistStr As String = DirectCast(row.Cells(colIndex.eDistance).Value, String)
        If Not [String].IsNullOrEmpty(theChordDistStr) Then Util.GetDistance(theChordDistStr, theChordDist)

        '// check arc length and radius
        Dim theArcLen, theRadius As Double
        Try
            theArcLen = Convert.ToDouble(row.Cells(colIndex.eArcLength).Value)
            theRadius = Convert.ToDouble(row.Cells(colIndex.eRadius).Value)
        Catch
            Return 'data not numeric
        End Try


        Dim theSubAngle, theDelAngle As Double
        ' The delta angle is read from the grid's current row, which is also the row passed in by
        ' CellValidated.
        Dim theSubAngleStr As String = DirectCast(DataEntryGrid.CurrentRow.Cells(colIndex.eDeltaAngle).Value, String)
        Dim theAngleType As AngleType = AngleType.eBearing
        Util.GetAngleFromString(theSubAngleStr, theSubAngle, theAngleType)
        ' Both branches ask the same question: Yes holds the radius and computes Δ from the arc
        ' length, No holds Δ and computes the radius. In each case FormatCell gets True for the
        ' computed cell and False for the two held ones.
        If theChordDist > 0 Then
            If MessageBox.Show(My.Resources.AECCCGP_STR_HOLD_RADIUS_OR_ANGLE,
                 My.Resources.AECCCGP_STR_CAPTION_HOLD_RADIUS,
             MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                ' Holding the radius, Δ = arc length / |radius| in radians (a left arc's radius is
                ' negative). For example, 50 / 100 gives 0.5 rad, about 28.648°.
                theDelAngle = theArcLen / Math.Abs(theRadius)
                row.Cells(colIndex.eDeltaAngle).Value = Util.RadianAngleToDegreeString(theDelAngle, 3)
                Util.FormatCell(row.Cells(colIndex.eDeltaAngle), True, False)
                Util.FormatCell(row.Cells(colIndex.eRadius), False, False)
                Util.FormatCell(row.Cells(colIndex.eArcLength), False, False)
            Else
                ' Holding the angle, the chord is radius × √(2 − 2cos Δ), so the radius is the chord
                ' divided by it. At Δ = 60° the factor is 1, so the radius equals the chord.
                theArcLen = theChordDist / Math.Sqrt(2.0 - 2 * Math.Cos(theSubAngle))
                ' theArcLen holds the computed radius here, and it goes into the radius cell.
                row.Cells(colIndex.eRadius).Value = Util.DistanceToString(theArcLen)
                Util.FormatCell(row.Cells(colIndex.eRadius), True, False)
                Util.FormatCell(row.Cells(colIndex.eDeltaAngle), False, False)
                Util.FormatCell(row.Cells(colIndex.eArcLength), False, False)
            End If
        Else
            If MessageBox.Show(My.Resources.AECCCGP_STR_HOLD_RADIUS_OR_ANGLE,
                 My.Resources.AECCCGP_STR_CAPTION_HOLD_RADIUS,
             MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                ' Same hold-radius computation as when a chord exists: Δ = arc length / |radius|.
                theDelAngle = theArcLen / Math.Abs(theRadius)
                row.Cells(colIndex.eDeltaAngle).Value = Util.RadianAngleToDegreeString(theDelAngle, 3)
                Util.FormatCell(row.Cells(colIndex.eDeltaAngle), True, False)
                Util.FormatCell(row.Cells(colIndex.eRadius), False, False)
                Util.FormatCell(row.Cells(colIndex.eArcLength), False, False)
            Else
                ' Holding the angle, radius = arc length / Δ, on the side the typed radius gives (a
                ' left arc's radius stays negative). For example, 50 / 0.5 rad gives 100.
                ' A zero Δ yields Infinity or NaN as a Double, not an exception.
                theRadius = If(theRadius < 0, -theArcLen, theArcLen) / theSubAngle
                row.Cells(colIndex.eRadius).Value = Util.DistanceToString(theRadius)
                Util.FormatCell(row.Cells(colIndex.eRadius), True, False)
                Util.FormatCell(row.Cells(colIndex.eDeltaAngle), False, False)
                Util.FormatCell(row.Cells(colIndex.eArcLength), False, False)
            End If
        End If
    End Sub

    Private Sub ImportGraphicsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportGraphicsToolStripMenuItem.Click


        ' Imported sides are appended after the existing rows with no save prompt, and no start
        ' point is set; the redraw keeps point positions but zooms.
        paletteSetInterimHide()
        Dim rowsToImport As New Microsoft.VisualBasic.Collection

        Dim ptStart As Point2d

        If ImportGraphics.ImportPolylineData(ptStart, rowsToImport) Then
            populateSidesWithImportedTraverseData(rowsToImport)
            drawTraverse(False)
        End If
        paletteSetStopInterimHide()

    End Sub

    '// cell error
    Private Sub DataEntryGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataEntryGrid.DataError

        ' An empty handler counts as handling the error, so the grid shows no error dialog for bad
        ' cell values.
        Exit Sub
    End Sub

    '// onclick
    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        ' A full redraw, relocating COGO points and zooming to the traverse.
        drawTraverse()
    End Sub

    '// palette paint update
    Private Sub DataGridPage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' A one-shot request: the first paint after the flag is set redraws without relocating and
        ' then clears it.
        If Commands.bTraversePageVisible Then
            drawTraverse(False)
            Commands.bTraversePageVisible = False
        End If
    End Sub

    '// Save data to the last save file, or saveAs a new file
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click

        ' Only a current .trv2 file is rewritten in place; no file, or an opened .trvx, goes
        ' through Save As. The extension test ignores case.
        If strCurrentFile.ToLower().EndsWith(FILE_EXT_TRV2) Then
            doSaveData(strCurrentFile)
        Else
            SaveAsButton_Click(sender, e)
        End If

    End Sub

    '// saveAs
    Private Sub SaveAsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsButton.Click
        Dim dlg As New System.Windows.Forms.SaveFileDialog()
        ' With AddExtension and DefaultExt, a name typed without an extension gets .trv2.
        dlg.AddExtension = True
        dlg.DefaultExt = DataGridPage.FILE_DLG_DEFAULT_EXT
        dlg.Filter = FILE_DLG_FILTER_SAVE
        dlg.FilterIndex = 1

        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim sFilePath As String = dlg.FileName
            doSaveData(sFilePath)
            ' The saved file becomes current, so later Saves write to it directly.
            setCurrentFile(sFilePath)
        End If
    End Sub


    ''<summary> Open file. Initialize Traverse Data Grid,
    ''          make viible, and draw traverse </summary>
    Private Sub OpenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenButton.Click
        If checkAndPromptDataSave(My.Resources.AECCCGP_STR_CAPTION_OPEN_TRAVERSE_FILE) = False Then
            Return
        End If

        Dim dlg As New System.Windows.Forms.OpenFileDialog()
        dlg.AddExtension = True
        dlg.DefaultExt = FILE_DLG_DEFAULT_EXT
        dlg.Filter = FILE_DLG_FILTER_OPEN
        dlg.FilterIndex = 1

        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            ' Clearing the current cell first leaves no open edit when the rows are cleared.
            DataEntryGrid.CurrentCell = Nothing ' no edit left open when the rows are cleared, as in New
            Dim sFilePath As String = dlg.FileName
            Dim fileInfo As New FileInfo(sFilePath)
            Dim extension As String = fileInfo.Extension

            If extension.ToLower() = FILE_EXT_TRVX Then
                importFromTrvx(sFilePath)
            Else
                Using sr As New StreamReader(sFilePath)
                    DataEntryGrid.Rows.Clear()
                    Dim rowValues() As String
                    Dim idx As Integer
                    Dim row As DataGridViewRow

                    While Not sr.EndOfStream
                        ' Each line is split on commas and resized to the trv2IoCols length, so
                        ' missing trailing fields become Nothing and extra fields are dropped;
                        ' lines that fail validateInputLine are skipped.
                        rowValues = Split(sr.ReadLine(), ",")
                        Array.Resize(rowValues, trv2IoCols.Length)
                        If validateInputLine(rowValues) Then
                            If DataEntryGrid.Rows.Count > 0 Then
                                idx = DataEntryGrid.Rows.Add()
                            End If
                            row = DataEntryGrid.Rows.Item(idx)
                            setRowData(row, rowValues)
                            enableRowCells(row)
                        End If

                    End While
                End Using
            End If
            ' The grid's last row gets side "Line", or "Point" if it is row 0, and cells to match.
            fixLastSideType()
            drawTraverse(False)
            setCurrentFile(sFilePath)
            ' Loading raised CellValueChanged and RowsAdded, which set the flag, so the loaded
            ' file is marked unchanged here.
            bTraverseChanged = False

        End If
    End Sub
    ''' <summary>
    ''' Writes the side type and then each remaining trv2IoCols value after a comma. Location,
    ''' center and control text may contain commas, so commas there become tabs, which setRowData
    ''' turns back. Other cells go through Write(Object), so Nothing writes nothing and a Boolean
    ''' writes True or False. For example, a Point row with location "100,200" and nothing else
    ''' writes Point, two empty fields, 100 tab 200, and eight more empty fields.
    ''' </summary>
    Private Sub writeRow(ByVal sw As StreamWriter, ByVal row As DataGridViewRow)

        Dim sideType As String = DirectCast(row.Cells(colIndex.eSide).Value, String)
        sw.Write(sideType)

        Dim colIdx As colIndex
        For i As Integer = 1 To trv2IoCols.GetUpperBound(0)
            sw.Write(",")
            colIdx = trv2IoCols(i)
            Select Case colIdx
                Case colIndex.eLocation, colIndex.eCenter, colIndex.eControl
                    Dim value As String = DirectCast(row.Cells(colIdx).Value, String)
                    If value Is Nothing Then
                        value = [String].Empty
                    End If
                    sw.Write(value.Replace(","c, ControlChars.Tab))

                Case Else
                    sw.Write(row.Cells(colIdx).Value)
            End Select

        Next

        sw.WriteLine()
    End Sub

    ''' <summary>
    ''' Fills the cells by position in trv2IoCols; Nothing from padding passes through, and ?. keeps
    ''' a missing location, center or control as Nothing instead of failing on Replace.
    ''' </summary>
    Private Sub setRowData(ByVal row As DataGridViewRow, ByVal values() As String)
        Dim colIdx As colIndex
        For i As Integer = 0 To trv2IoCols.GetUpperBound(0)

            colIdx = trv2IoCols(i)
            Select Case colIdx
                Case colIndex.eLocation, colIndex.eCenter, colIndex.eControl
                    row.Cells(colIdx).Value = values(i)?.Replace(ControlChars.Tab, ","c)
                Case Else
                    row.Cells(colIdx).Value = values(i)
            End Select

        Next
    End Sub

    ''' <summary>
    ''' Indices follow trv2IoCols. An Arc line needs a radial angle, or else a radius or a delta
    ''' angle; any other line needs an angle, or else a distance or a location. In Visual Basic,
    ''' Nothing = "" is True, so padded fields count as empty. For example, "Line,,12.5" passes on
    ''' its distance and a bare "Line" is dropped.
    ''' </summary>
    Private Function validateInputLine(ByVal values() As String) As Boolean
        Dim rowType As String = values(0)
        If rowType = "Arc" Then
            If values(5) = "" Then
                If values(6) = "" AndAlso values(7) = "" Then
                    Return False
                End If
            End If
            Return True
        End If
        If values(1) = "" Then
            'then test side angle
            If values(2) = "" AndAlso values(3) = "" Then
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub doSaveData(ByVal strFile As String)
        ' The file is rewritten from scratch, with the grid's rows in order.
        Dim sw As New System.IO.StreamWriter(strFile)
        For Each r As DataGridViewRow In DataEntryGrid.Rows
            ' The new-row entry is not written.
            If r.IsNewRow Then
                'ignore new insert row
            Else
                writeRow(sw, r)
            End If
        Next
        sw.Close()
        ' The change flag is cleared only after all rows are written.
        bTraverseChanged = False
    End Sub

    Private Sub importFromTrvx(ByVal sFile As String)
        DataEntryGrid.Rows.Clear()
        Dim importer As New TrvxFileImporter(sFile)
        ' The importer fills the grid directly, and each row's editable cells are then set from
        ' its side type; the new-row entry is skipped.
        importer.ImportTo(DataEntryGrid)
        For Each r As DataGridViewRow In DataEntryGrid.Rows
            If r.IsNewRow Then
                'ignore new insert row
            Else
                enableRowCells(r)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks a value for the current cell according to its column type. On success the grid is
    ''' marked dirty and refreshed, then Tab leaves the cell so CellValidated applies the value's
    ''' side effects and redraws.
    ''' </summary>
    Private Sub PickerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PickerButton.Click
        Dim theCurrentCell As DataGridViewCell = DataEntryGrid.CurrentCell

        Dim aType As PickableValueType = getCellPickableValueType(theCurrentCell.ColumnIndex)
        If aType = PickableValueType.eNone Then Return

        ' Mono keeps no value set in the grid's new row: an edit makes it a row of its own first
        ' (as .NET does once the picked value makes it dirty), taken out again if nothing is picked.
        Dim addedRow As DataGridViewRow = Nothing
        If theCurrentCell.OwningRow.IsNewRow Then
            addedRow = theCurrentCell.OwningRow
            DataEntryGrid.BeginEdit(False)
            DataEntryGrid.EndEdit()
            DataEntryGrid.CurrentCell = addedRow.Cells(theCurrentCell.ColumnIndex)
            theCurrentCell = DataEntryGrid.CurrentCell
        End If
        paletteSetInterimHide()

        Dim refreshWasNeeded As Boolean = False
        Select Case aType
            Case PickableValueType.ePoint
                refreshWasNeeded = pickPointForCell(theCurrentCell)
            Case PickableValueType.eDistance
                refreshWasNeeded = pickDistanceForCell(theCurrentCell)
            Case PickableValueType.eAngle
                refreshWasNeeded = pickAngleForCell(theCurrentCell)
        End Select

        If refreshWasNeeded Then
            DataEntryGrid.NotifyCurrentCellDirty(True)
            DataEntryGrid.RefreshEdit()
            SendKeys.Send("{TAB}")
        ElseIf addedRow IsNot Nothing AndAlso Not addedRow.IsNewRow Then
            DataEntryGrid.Rows.Remove(addedRow)
        End If
        paletteSetStopInterimHide()
    End Sub

    ''' <summary>
    ''' Maps columns to pick kinds; CellPainting uses the same map to decide whether the picker is
    ''' shown.
    ''' </summary>
    Private Function getCellPickableValueType(ByVal col As Integer) As PickableValueType
        Select Case col
            Case colIndex.eAngle, colIndex.eRadialAngle, colIndex.eDeltaAngle
                Return PickableValueType.eAngle
            Case colIndex.eDistance, colIndex.eRadius, colIndex.eArcLength
                Return PickableValueType.eDistance
            Case colIndex.eLocation, colIndex.eCenter
                Return PickableValueType.ePoint
            Case Else
                Return PickableValueType.eNone
        End Select
    End Function
    Private Function pickPointForCell(ByVal cell As DataGridViewCell) As Boolean
        Dim p2BELRETECCogoPoint As Autodesk.Civil.DatabaseServices.CogoPoint = Nothing
        Dim pickPoint As Point3d
        Dim locationInput As String = Nothing

        ' PickPoint may return typed location text, which is stored as given; otherwise the picked
        ' point is stored as formatted text.
        If Util.PickPoint(pickPoint, p2BELRETECCogoPoint, locationInput) Then
            If [String].IsNullOrEmpty(locationInput) Then
                Dim strValue As String = Util.pointToString_formatted(pickPoint)
                cell.Value = strValue
            Else
                cell.Value = locationInput
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Private Function pickDistanceForCell(ByVal cell As DataGridViewCell) As Boolean
        Dim theDist As Double = 0
        Dim success As Boolean = Util.PickDistance(theDist)
        If success Then
            cell.Value = Util.DistanceToString(theDist)
        End If
        Return success
    End Function

    Private Function pickAngleForCell(ByVal cell As DataGridViewCell) As Boolean
        Dim theAngleInRadian As Double = 0
        Dim bResult As Boolean = Util.PickAngle(theAngleInRadian)
        If bResult Then
            ' A delta angle is stored as a degree string, and any other angle column as bearing
            ' text.
            If cell.ColumnIndex = colIndex.eDeltaAngle Then
                cell.Value = Util.RadianAngleToDegreeString(theAngleInRadian, 3)
            Else
                cell.Value = Util.AngleToBearing(theAngleInRadian, 4)
            End If
        End If

        Return bResult
    End Function

    Private Sub PaletteSet_StateChanged(sender As Object, e As Autodesk.AutoCAD.Windows.PaletteSetStateEventArgs)
        ' A hide or show caused by this page's own picking is ignored.
        If bInterimPaletteSetHide Then
            Return
        End If
        ' Nothing more happens when Commands.TrackDockState returns True.
        If (Commands.TrackDockState()) Then
            Return
        End If

        '// 亮显traverse
        If e.NewState = Autodesk.AutoCAD.Windows.StateEventIndex.Show Then
            ' Showing redraws the traverse without relocating points.
            drawTraverse(False)
        ElseIf e.NewState = Autodesk.AutoCAD.Windows.StateEventIndex.Hide Then
            ' A hide while Commands.PaletteVisible is False needs no save prompt.
            If Not Commands.PaletteVisible Then  'forced hide
                Return
            End If

            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If (acDoc Is Nothing) Then
                Return
            End If

            '// 在Cmd中执行close命令  (所捕获非自发事件, e.g 命令close, or toolbar icon click to hide 绕过悬停)
            If checkAndPromptDataSave(My.Resources.AECCCGP_STR_CAPTION_CLOSE) = True Then
                Draw.Clear()
                Commands.g_bShowOnDwgDoc = False
            Else
                acDoc.SendStringToExecute("internalRecallCOGOPalette ", False, False, False) '使contex not juge hide
            End If

        End If
    End Sub


    '// create from existing Polyline
    Private Sub CreateFromPolyline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateFromPolyline.Click
        If checkAndPromptDataSave(My.Resources.AECCCGP_STR_CAPTION_CREATE_FROM_EXISTING_GRAPHICS) = False Then
            Return
        End If
        ' The grid and file name are cleared before the pick, so a cancelled import leaves an
        ' empty grid.
        DataEntryGrid.CurrentCell = Nothing ' no edit left open when the rows are cleared, as in New
        DataEntryGrid.Rows.Clear()
        setCurrentFile("")

        Dim bImportSuccess As Boolean
        Dim ptStart As Point2d
        Dim rowsToImport As New Microsoft.VisualBasic.Collection
        paletteSetInterimHide()

        bImportSuccess = ImportGraphics.ImportPolylineData(ptStart, rowsToImport)

        paletteSetStopInterimHide()
        If Not bImportSuccess Then
            Return
        End If
        ' Row 0 becomes the Point at the polyline's start, and the imported sides follow it.
        With DataEntryGrid.Rows
            .Add()
            setPointSide(.Item(0), ptStart)
        End With
        populateSidesWithImportedTraverseData(rowsToImport)
        fixLastSideType()
        drawTraverse(False)
    End Sub

    Private Sub setPointSide(ByVal row As DataGridViewRow, ByVal pt As Point2d)
        row.Cells(colIndex.eSide).Value = "Point"
        ' The start point is written as formatted text into the location cell.
        row.Cells(colIndex.eLocation).Value = Util.pointToString_formatted(pt)
    End Sub

    Private Sub fixLastSideType()
        ' Needs at least one row in the grid.
        Dim lastIdx As Integer = DataEntryGrid.Rows.Count - 1
        Dim r As DataGridViewRow = DataEntryGrid.Rows.Item(lastIdx)
        r.Cells(colIndex.eSide).Value = If(lastIdx = 0, "Point", "Line")
        enableRowCells(r)
    End Sub

    Private Function getLastNonSideShotRow(ByVal rowIndex As Integer) As DataGridViewRow
        ' Used by drawTraverse and both pick commands to find the leg a row starts from.
        For i As Integer = rowIndex - 1 To 0 Step -1
            Dim row As DataGridViewRow = DataEntryGrid.Rows.Item(i)
            ' Returns Nothing for row 0 and for rows with only side shots above them. An empty side
            ' cell counts as a leg.
            If "Side Shot".Equals(row.Cells.Item(colIndex.eSide).Value) Then
                Continue For
            End If
            Return row
        Next
        Return Nothing
    End Function

    Private Sub setCurrentFile(ByVal file As String)
        strCurrentFile = file
        ' Keeps the field and the label in step; an empty name clears both.
        FilePathLabel.Text = strCurrentFile
    End Sub

    Private Function checkAndPromptDataSave(ByVal msgCaption As String) As Boolean
        ' Continues without asking when nothing is unsaved; otherwise only a Yes continues, and
        ' the caller then discards the grid.
        If Not bTraverseChanged Then Return True

        Dim msg As String = My.Resources.AECCCGP_STR_EXISTING_DATA_LOST & vbNewLine & My.Resources.AECCCGP_STR_DO_YOU_CONTINUE 'Existing data will be lost. Do you want to continue?"
        Return System.Windows.Forms.DialogResult.Yes = MessageBox.Show(msg, msgCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    End Function
    ''' <summary>
    ''' A floating palette is hidden with the flag set, so its state change is ignored; a docked
    ''' palette stays visible but disabled. Focus then goes to the active drawing window for the
    ''' pick prompts, so an active document is required. Every call is paired with
    ''' paletteSetStopInterimHide.
    ''' </summary>
    Private Sub paletteSetInterimHide()
        If (Commands.m_ps.Dock = Autodesk.AutoCAD.Windows.DockSides.None) Then
            bInterimPaletteSetHide = True
            Commands.HidePalette(True)
        Else
            Me.Enabled = False
        End If
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Window.Focus()
    End Sub
    Private Sub paletteSetStopInterimHide()
        If (Commands.m_ps.Dock = Autodesk.AutoCAD.Windows.DockSides.None) Then
            Commands.ShowPalette()
            ' The flag is cleared only after ShowPalette, so the state change that call raises is
            ' still ignored.
            bInterimPaletteSetHide = False
        End If
        ' Re-enabling happens in both the floating and the docked case.
        Me.Enabled = True
        Commands.m_ps.Focus()
    End Sub
    Private Sub AddPolylineButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPolylineButton.Click
        ' No polyline is exported while any point is unresolved.
        If Util.HasUnresolvedPoint Then
            MessageBox.Show(My.Resources.AECCCGP_MSG_UNRESOLVED_POINT,
               My.Resources.AECCCGP_STR_COGO_EDITOR, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ExportGraphics.AddTraverseAsPolyline(DataEntryGrid)
    End Sub

    Private Sub AddCogoPointsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCogoPointsButton.Click

        If Util.HasUnresolvedPoint Then
            MessageBox.Show(My.Resources.AECCCGP_MSG_UNRESOLVED_POINT,
             My.Resources.AECCCGP_STR_COGO_EDITOR, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Points are relocated, without zooming, before the COGO points are added from the grid.
        drawTraverse(True, False)
        ExportGraphics.AddCogoPoints(DataEntryGrid)
    End Sub

    Private Sub populateSidesWithImportedTraverseData(ByVal rowsData As Microsoft.VisualBasic.Collection)
        ' Each imported entry is a string array: index 0 is the side, 1 the angle, 2 the distance,
        ' 3 the radial angle, 4 the radius and 6 the delta angle. Index 5 is not read, and Flip is
        ' set False.
        Dim cellsData As String() = New String(7) {}

        For Each o As Object In rowsData
            cellsData = DirectCast(o, String())
            DataEntryGrid.Rows.Add()
            ' Count − 2 is the row just before the grid's final row.
            With DataEntryGrid.Rows(DataEntryGrid.Rows.Count - 2)
                .Cells(colIndex.eSide).Value = cellsData(0)
                .Cells(colIndex.eAngle).Value = cellsData(1)
                .Cells(colIndex.eDistance).Value = cellsData(2)
                .Cells(colIndex.eRadialAngle).Value = cellsData(3)
                .Cells(colIndex.eRadius).Value = cellsData(4)
                .Cells(colIndex.eFlip).Value = False
                .Cells(colIndex.eDeltaAngle).Value = cellsData(6)
            End With
            ' The row was enabled as a Line when added; its imported type decides its cells.
            enableRowCells(DataEntryGrid.Rows(DataEntryGrid.Rows.Count - 2))
        Next
    End Sub

    Private Sub HelpButton_Click(sender As Object, e As EventArgs) Handles HelpButton.Click
        Util.OpenHelp()
    End Sub

    Private Sub DataEntryGrid_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles DataEntryGrid.ColumnWidthChanged
        ' The picker's position was taken from old cell bounds, so it is hidden; CellPainting
        ' places it again once the current cell repaints.
        If PickerButton.Visible Then
            PickerButton.Hide()
        End If
    End Sub

    Private Sub DataEntryGrid_Scroll(sender As Object, e As ScrollEventArgs) Handles DataEntryGrid.Scroll
        ' Scrolling moves the cells, so the picker is hidden for the same reason.
        If PickerButton.Visible Then
            PickerButton.Hide()
        End If
    End Sub

    Private Sub DataEntryGrid_Resize(sender As Object, e As EventArgs) Handles DataEntryGrid.Resize
        ' Resizing also moves the cells, so the picker is hidden here too.
        If PickerButton.Visible Then
            PickerButton.Hide()
        End If
    End Sub

    Private Sub cleanDerivedCogoPoint(ByVal row As DataGridViewRow)
        ' Both the ePoint and eHandle cells must hold text, and the eHandle text must parse as a
        ' Long, before removeCogoPoint runs; any failure leaves the COGO point in place.
        Dim cogoPtHandleString As String = DirectCast(row.Cells(colIndex.ePoint).Value, String)
        If [String].IsNullOrEmpty(cogoPtHandleString) Then
            Return
        End If

        Dim cogoPtIdString As String = DirectCast(row.Cells(colIndex.eHandle).Value, String)
        If [String].IsNullOrEmpty(cogoPtIdString) Then
            Return
        End If
        Dim pointId As Long = 0
        Try
            pointId = Long.Parse(cogoPtIdString)
        Catch
            Return
        End Try

        Util.removeCogoPoint(pointId)
    End Sub

    Private Shared Function arcRowWithChordAngleAndDistance(ByVal row As DataGridViewRow) As Boolean
        ' True only for Arc rows that have both angle and distance text; enableArcFlip uses this
        ' to allow the Flip checkbox.
        If Not "Arc".Equals(row.Cells(colIndex.eSide).Value) Then
            Return False
        End If
        Dim sideAngle As String = DirectCast(row.Cells(colIndex.eAngle).Value, String)
        Dim distance As String = DirectCast(row.Cells(colIndex.eDistance).Value, String)
        If [String].IsNullOrEmpty(sideAngle) OrElse [String].IsNullOrEmpty(distance) Then
            Return False
        End If
        Return True
    End Function
    Private Shared Sub clearAngleDistance(ByVal row As DataGridViewRow)
        row.Cells(colIndex.eAngle).Value = Nothing
        row.Cells(colIndex.eDistance).Value = Nothing

    End Sub
    Private Sub enableArcFlip(ByVal row As DataGridViewRow)

        Dim backColor1 As System.Drawing.Color = row.DefaultCellStyle.BackColor
        Dim backColor2 As System.Drawing.Color = System.Windows.Forms.Control.DefaultBackColor

        ' A Flip cell that is not allowed turns read-only and grey, and that grey color is what
        ' the dirty handler checks to cancel checkbox edits.
        Dim auth As Boolean = arcRowWithChordAngleAndDistance(row)
        Dim cell As DataGridViewCell = row.Cells.Item(colIndex.eFlip)
        cell.ReadOnly = Not auth
        cell.Style.BackColor = If(auth, backColor1, backColor2)

    End Sub

    Private Sub zoomExtents()

        ' Grids with fewer than three rows are not zoomed, and neither are traverses whose extents
        ' have equal corners, such as a single point.
        If DataEntryGrid.Rows.Count < 3 Then Return
        Dim ext As Autodesk.AutoCAD.DatabaseServices.Extents3d = getTraverseExtents()
        If (ext.MinPoint.Equals(ext.MaxPoint)) Then Return
        Util.zoomWin(ext)

    End Sub

    Private Function getTraverseExtents() As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Dim ext As New Autodesk.AutoCAD.DatabaseServices.Extents3d()
        Dim bFirst As Boolean = True
        For Each row As DataGridViewRow In DataEntryGrid.Rows
            ' Stops at the new-row entry and skips rows whose end-point cell is empty or gives no
            ' point.
            If row.IsNewRow Then Exit For
            Dim pointObject As Object = row.Cells(colIndex.eLastPoint).Value
            If pointObject Is Nothing Then Continue For
            Dim p As Point3d? = Util.StringToPoint(pointObject.ToString)
            If Not p Is Nothing Then
                ' The first point starts the extents; a new Extents3d holds the origin.
                If bFirst Then ext = New Autodesk.AutoCAD.DatabaseServices.Extents3d(p.Value, p.Value) Else ext.AddPoint(p.Value)
                bFirst = False
            End If

        Next
        Return ext
    End Function

    Private Sub ContextMenuStripShowColumn_Opened(sender As Object, e As EventArgs) Handles ContextMenuStripShowColumn.Opened
        ' Opening the menu loads the stored choices into the checks, so toggles that were never
        ' applied are dropped.
        updateUserColumnSelection(False)
    End Sub

    Private Sub ContextMenuStripShowColumn_MouseEnter(sender As Object, e As EventArgs) Handles ContextMenuStripShowColumn.MouseEnter
        ' While the pointer is over the column menu, neither menu auto-closes, so clicking checks
        ' keeps both open.
        ContextMenuStripRow.AutoClose = False
        ContextMenuStripShowColumn.AutoClose = False
    End Sub

    Private Sub ContextMenuStripShowColumn_MouseLeave(sender As Object, e As EventArgs) Handles ContextMenuStripShowColumn.MouseLeave
        ContextMenuStripRow.AutoClose = True
        ContextMenuStripShowColumn.AutoClose = True
    End Sub

    Private Sub ContextMenuStripShowColumn_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles ContextMenuStripShowColumn.Closing
        ' Mono closes the column menu after an item click even with AutoClose off (a Close call
        ' from the item's mouse-up): keep it open then, as .NET does, until Apply.
        If Not ContextMenuStripShowColumn.AutoClose Then e.Cancel = True
    End Sub

    Private Sub ShowColumnMenuItem_Apply_Click(sender As Object, e As EventArgs) Handles ShowColumnMenuItem_Apply.Click
        ' Stores the checks in the map, closes both menus, restores their auto-close and then
        ' applies the column visibility.
        updateUserColumnSelection(True)
        ContextMenuStripShowColumn.AutoClose = True
        ContextMenuStripShowColumn.Close()

        ContextMenuStripRow.Close()
        ContextMenuStripRow.AutoClose = True
        updateColumnShow()
    End Sub
    Private Sub updateUserColumnSelection(ByVal toRetrieve As Boolean)
        ' The array order must match column indices 0 to MAX_VISIBLE_COL. True copies the checks
        ' into the map, and False copies the map into the checks.
        Dim menuItemsArray() As System.Windows.Forms.ToolStripMenuItem =
        {ShowColumnCheckItem_Side,
         ShowColumnCheckItem_Angle,
         ShowColumnCheckItem_Direction,
          ShowColumnCheckItem_Distance,
          ShowColumnCheckItem_Length,
          ShowColumnCheckItem_Location,
          ShowColumnCheckItem_Reverse,
                        ShowColumnCheckItem_RadialAngle,
                ShowColumnCheckItem_Radius,
                ShowColumnCheckItem_DeltaAngle,
                ShowColumnCheckItem_ArcLength,
        ShowColumnCheckItem_Center,
          ShowColumnCheckItem_Flip,
           ShowColumnCheckItem_CogoPoint}

        For i As Integer = 0 To MAX_VISIBLE_COL
            If toRetrieve Then
                columnUserSelectionMap(i) = menuItemsArray(i).Checked
            Else
                menuItemsArray(i).Checked = columnUserSelectionMap(i)
            End If
        Next
    End Sub
    Private Sub updateColumnShow()
        For i As Integer = 0 To MAX_VISIBLE_COL
            DataEntryGrid.Columns(i).Visible = columnUserSelectionMap(i)
        Next
    End Sub

    Public Shared Function getSegmentObject(ByVal row As DataGridViewRow) As Data.TraverseSegment
        ' Creates the row's TraverseSegment on first use and keeps it in the eObject cell, so
        ' later calls for the same row get the same object. The method is Shared and takes only
        ' the row.
        Dim tagObjectCell As DataGridViewCell = row.Cells(colIndex.eObject)
        Dim segObj As Data.TraverseSegment = Nothing
        If tagObjectCell.Value Is Nothing Then
            segObj = New Data.TraverseSegment
            tagObjectCell.Value = segObj
        Else
            segObj = DirectCast(tagObjectCell.Value, Data.TraverseSegment)
        End If

        Return segObj
    End Function

    ''<summary> auto populate radial cell to L90 or R90 when it is empty and the
    ''  neighbouring cell holds a numeric value </summary>
    Private Sub autoFillInRadialAngle(ByVal row As DataGridViewRow)

        Dim theValue As String = DirectCast(row.Cells(colIndex.eRadialAngle).Value, String)
        ' Only an empty or whitespace-only radial angle is filled.
        If Not [String].IsNullOrEmpty(theValue) AndAlso theValue.Trim <> "" Then Return


        Dim theRadius As String = DirectCast(row.Cells(colIndex.eRadius).Value, String)
        If [String].IsNullOrEmpty(theRadius) Then Return

        ' The radius must be numeric. After trimming, a leading minus gives L90: for example,
        ' "-150" gives L90 and "150" gives R90.
        If Not IsNumeric(theRadius) Then Return

        Dim theVal As String = theRadius.Trim
        row.Cells(colIndex.eRadialAngle).Value = If(theVal.StartsWith("-"), "L90", "R90")

    End Sub

End Class

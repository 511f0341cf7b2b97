' Turns the traverse rows of a DataGridView into objects in the active Civil 3D drawing:
' lightweight polylines built from the rows' computed coordinates, or COGO points at those
' coordinates. Each public entry point reads one grid layout (entry-page columns through colIndex,
' balanced-page columns through BalancePage.cTrvIndex). It collects points and per-segment bulges,
' then hands them to shared helpers that open a transaction, append the entities and commit. A
' "Point" row ends the current run of vertices and starts a new polyline, so one grid can yield
' several polylines. COGO points are created only where no existing point shares the same XY, and
' for the entry page the new point numbers and handles are written back into the grid.
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports BelretecCOGOPalette.Data

Public Class ExportGraphics
    ''' <summary>
    ''' Carries one grid point through the COGO export: checkExisting sets createNew, ptNum and
    ''' ptHandle are filled only when tracking is on, and rowIndex ties the item back to its grid
    ''' row.
    ''' </summary>
    Private Class PointItem
        Friend pt As Point3d
        Friend rowIndex As Integer
        Friend createNew As Boolean
        Friend ptNum As UInt32
        Friend ptHandle As Long
        Friend Sub New(ByVal pt As Point3d, ByVal rowIndex As Integer)
            Me.pt = pt
            Me.rowIndex = rowIndex
        End Sub
    End Class

    ''' <summary>
    ''' Each kept row adds its computed point and, at the same index, the bulge of the segment
    ''' arriving at that point, which is the layout createPolyline expects. Grids with fewer than
    ''' three rows, counting the new-row placeholder, produce nothing.
    ''' </summary>
    Public Shared Sub AddTraverseAsPolyline(ByVal grid As DataGridView)
        If grid.Rows.Count < 3 Then Return

        Dim ptList As New List(Of Point2d)()
        Dim bulgeList As New List(Of Double)()
        Dim polylineList As New List(Of Polyline)()
        Dim prevPt As Nullable(Of Point2d) = Nothing
        Dim curPt As Nullable(Of Point2d)
        For Each row As DataGridViewRow In grid.Rows
            If row.IsNewRow Then
                Continue For
            End If
            ' Rows whose computed point is empty or unparsable are skipped and leave prevPt
            ' unchanged.
            curPt = Util.StringToPoint2d(CStr(row.Cells(colIndex.eLastPoint).Value))
            If Not curPt.HasValue Then
                Continue For
            End If
            Dim rowType As String = row.Cells(colIndex.eSide).Value.ToString()
            ' A side shot becomes its own two-vertex polyline; prevPt is not updated, so the next
            ' leg still starts from the traverse point rather than from the shot.
            If rowType = "Side Shot" Then
                Dim plnDirectLine = New Polyline(2)
                ' Both vertices are inserted at index 0, so the polyline runs from the shot point
                ' back to prevPt.
                plnDirectLine.AddVertexAt(0, prevPt.Value, 0, 0, 0)
                plnDirectLine.AddVertexAt(0, curPt.Value, 0, 0, 0)
                polylineList.Add(plnDirectLine)
            Else
                Dim bulge As Double = 0

                If rowType = "Arc" Then
                    Dim strRadius As String = row.Cells(colIndex.eRadius).Value.ToString()
                    Dim radius As Double = Convert.ToDouble(strRadius)

                    Dim theSegment As TraverseSegment = DataGridPage.getSegmentObject(row)
                    If theSegment.ArcType = ArcDefinitionType.eByChord Then
                        Dim strAngle As String = row.Cells(colIndex.eDeltaAngle).Value.ToString()
                        Dim bFlip As Boolean = Util.convertToBoolean(row.Cells(colIndex.eFlip).Value, False)
                        bulge = calcBulgeForArcSegement(strAngle, radius, bFlip)
                    Else
                        ' Arcs not defined by chord are drawn with straight segments only: an
                        ' extra vertex one radius from prevPt along the radial-in angle, then the
                        ' row's point, both with zero bulge.
                        Dim offset As Vector2d = New Vector2d(Math.Abs(radius), 0)
                        offset = offset.RotateBy(theSegment.RadialInAngle)
                        ptList.Add(prevPt.Value + offset)
                        bulgeList.Add(0)
                    End If
                ElseIf rowType = "Point" Then
                    ' A Point row turns the run collected so far into a polyline, then becomes the
                    ' first vertex of the next run.
                    Dim temp As Polyline = createPolyline(ptList, bulgeList)
                    If temp IsNot Nothing Then
                        polylineList.Add(temp)
                    End If
                    ptList.Clear()
                    bulgeList.Clear()
                End If

                ptList.Add(curPt.Value)
                bulgeList.Add(bulge)
                prevPt = curPt
            End If
        Next
        Dim lastpline As Polyline = createPolyline(ptList, bulgeList)
        If lastpline IsNot Nothing Then
            polylineList.Add(lastpline) 'last one
        End If
        If polylineList.Count > 0 Then
            addPolylinesToDwg(polylineList)
            Application.UpdateScreen()
            MessageBox.Show(My.Resources.Resources.AECCCGP_STR_POLYLINE_ADDED_TO_DRAWING, My.Resources.Resources.AECCCGP_STR_COGO_EDITOR, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The last grid row is never read, and only "Chord" rows get a nonzero bulge, taken from the
    ''' arc Draw.ArcByChord builds from the previous point.
    ''' </summary>
    Public Shared Sub AddBalancedTraverseAsPolyline(ByVal grid As DataGridView)
        Dim prevPt As Point2d = Nothing
        If grid.Rows.Count < 3 Then Return

        Dim ptList As New List(Of Point2d)()
        Dim bulgeList As New List(Of Double)()
        Dim polylineList As New List(Of Polyline)()
        Dim curPt As Nullable(Of Point2d)
        For Each row As DataGridViewRow In grid.Rows
            If (row.Index.Equals(grid.Rows.Count - 1)) Then
                Exit For
            End If
            curPt = Util.StringToPoint2d(row.Cells(BalancePage.cTrvIndex.eXY).Value.ToString())
            If Not curPt.HasValue Then
                Continue For
            End If
            Dim rowType As String = row.Cells(BalancePage.cTrvIndex.eSide).Value.ToString()
            Dim bulge As Double = 0
            If (rowType = "Point") Then
                Dim temp As Polyline = createPolyline(ptList, bulgeList)
                If temp IsNot Nothing Then
                    polylineList.Add(temp)
                End If
                ptList.Clear()
                bulgeList.Clear()
            ElseIf (rowType = "Chord") Then
                bulge = calcBulgeForBalancedArcRow(prevPt, row)
            End If

            ptList.Add(curPt.Value)
            bulgeList.Add(bulge)
            prevPt = curPt.Value
        Next
        Dim lastpline As Polyline = createPolyline(ptList, bulgeList)
        If lastpline IsNot Nothing Then
            polylineList.Add(lastpline) 'last one
        End If
        If polylineList.Count > 0 Then
            addPolylinesToDwg(polylineList)
            Application.UpdateScreen()
            MessageBox.Show(My.Resources.Resources.AECCCGP_STR_POLYLINE_ADDED_TO_DRAWING, My.Resources.Resources.AECCCGP_STR_COGO_EDITOR, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' All polylines go into model space in one transaction; the document lock is needed for
    ''' database writes made from a modeless palette rather than from a command.
    ''' </summary>
    Private Shared Sub addPolylinesToDwg(ByVal polylineList As List(Of Polyline))
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Using doc.LockDocument()
            Dim db As Database = doc.Database
            Dim trans As Transaction = db.TransactionManager.StartTransaction()
            Using trans
                Dim blockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

                Dim btr = CType(trans.GetObject(blockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                For Each poly In polylineList
                    btr.AppendEntity(poly)
                    trans.AddNewlyCreatedDBObject(poly, True)
                Next
                trans.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns Nothing for fewer than two points. bulgeList(i) holds the bulge of the segment
    ''' ending at point i, but a vertex needs the bulge of the segment leaving it, hence index + 1.
    ''' Example: points A, B, C with bulges [0, b1, b2] become [0, b1, b2, 0], so A gets b1, B gets
    ''' b2 and C gets 0.
    ''' </summary>
    Private Shared Function createPolyline(ByVal pointList As List(Of Point2d), ByVal bulgeList As List(Of Double)) As Polyline
        If pointList.Count < 2 Then
            Return Nothing
        End If
        ' This keeps index + 1 in range for the last vertex; the caller's list is changed, and
        ' callers clear or discard it right after.
        bulgeList.Add(0) 'for the last pt, bulge info is not used
        Dim rtPline As New Polyline(pointList.Count)
        For index As Integer = 0 To pointList.Count - 1
            rtPline.AddVertexAt(index, pointList(index), bulgeList(index + 1), 0, 0)
        Next
        ' Coincident first and last points, within the default tolerance, make the polyline
        ' closed.
        If pointList.First().IsEqualTo(pointList.Last()) Then
            rtPline.Closed = True
        End If
        Return rtPline
    End Function

    Public Shared Sub AddCogoPoints(ByVal grid As DataGridView)
        Dim ptItemList As New List(Of PointItem)()
        For Each row As DataGridViewRow In grid.Rows
            If row.IsNewRow Then
                Continue For
            End If
            Dim strPt As String = CStr(row.Cells(colIndex.eLastPoint).Value)
            If Util.StringToPoint(strPt) Is Nothing Then Continue For
            Dim pt As Point3d = Util.StringToPoint(strPt).Value
            ptItemList.Add(New PointItem(pt, row.Index))
        Next
        Dim count = ptItemList.Count
        ' On a closed traverse the last point repeats the first, so it is dropped to avoid a
        ' second COGO point at that place.
        If count > 1 AndAlso ptItemList(0).pt.Equals(ptItemList(count - 1).pt) Then
            ptItemList.RemoveAt(count - 1)
        End If

        If ptItemList.Count > 0 Then
            addCogoPointsToDwg(ptItemList, True)
            Application.UpdateScreen()
            updateEntryPageDataGrid(grid, ptItemList)
            MessageBox.Show(My.Resources.Resources.AECCCGP_STR_COGO_POINTS_ADDED_TO_DRAWING, My.Resources.Resources.AECCCGP_STR_COGO_EDITOR, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The first row, the last two rows and "Radial In" rows are skipped; nothing is written back
    ''' to this grid, so tracking is off.
    ''' </summary>
    Public Shared Sub AddBalancedCogoPoints(ByVal grid As DataGridView)
        Dim ptItemList As New List(Of PointItem)()
        For Each row As DataGridViewRow In grid.Rows
            If row.Index.Equals(0) OrElse row.Index >= grid.Rows.Count - 2 Then
                Continue For
            End If
            Dim rowType As String = row.Cells(BalancePage.cTrvIndex.eSide).Value.ToString()
            If rowType = "Radial In" Then
                Continue For
            End If
            Dim strPt As String = row.Cells(BalancePage.cTrvIndex.eXY).Value.ToString()
            Dim pt As Point3d = Util.StringToPoint(strPt).Value
            ptItemList.Add(New PointItem(pt, row.Index))
        Next
        Dim count = ptItemList.Count
        If count > 1 AndAlso ptItemList(0).pt.Equals(ptItemList(count - 1).pt) Then
            ptItemList.RemoveAt(count - 1)
        End If

        If ptItemList.Count > 0 Then
            addCogoPointsToDwg(ptItemList, False)
            Application.UpdateScreen()
            MessageBox.Show(My.Resources.Resources.AECCCGP_STR_COGO_POINTS_ADDED_TO_DRAWING, My.Resources.Resources.AECCCGP_STR_COGO_EDITOR, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Existing locations are read once before any point is added, so two items with the same XY in
    ''' one call are both created. The transaction is committed only when at least one point was
    ''' added, and aborted otherwise.
    ''' </summary>
    Private Shared Sub addCogoPointsToDwg(ByVal ptItemList As List(Of PointItem), ByVal trackPointInfo As Boolean)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Using doc.LockDocument()
            Using trans As Transaction = doc.Database.TransactionManager.StartTransaction()
                Dim cogoPoints = CivilApplication.ActiveDocument.CogoPoints
                Dim existingPointLocations = extractPointLocations(trans, cogoPoints)
                checkExisting(ptItemList, existingPointLocations)

                Dim count As Integer = 0
                For Each item As PointItem In ptItemList
                    If item.createNew Then
                        ' The True argument uses the drawing's next-point-number setting; the
                        ' number it assigns is read back below.
                        Dim ptObjId As ObjectId = cogoPoints.Add(item.pt, True)
                        count += 1

                        If trackPointInfo Then
                            Dim thePt = DirectCast(trans.GetObject(ptObjId, OpenMode.ForRead), CogoPoint)
                            item.ptNum = thePt.PointNumber
                            item.ptHandle = ptObjId.Handle.Value
                        End If
                    End If
                Next
                If count > 0 Then
                    trans.Commit()
                Else
                    trans.Abort()
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Items matching an existing point keep createNew False, so they are neither added nor written
    ''' back to the grid.
    ''' </summary>
    Private Shared Sub checkExisting(ByVal ptItemList As List(Of PointItem), ByVal existingPointLocations As Point3dCollection)
        For Each item As PointItem In ptItemList
            Dim index = searchPointBy2d(existingPointLocations, item.pt)
            If index < 0 Then
                item.createNew = True
            End If
        Next
    End Sub

    Private Shared Function extractPointLocations(ByVal trans As Transaction, ByVal cogoPoints As CogoPointCollection) As Point3dCollection
        Dim ptLocations = New Point3dCollection()
        For Each objId As ObjectId In cogoPoints
            Dim ptObj As CogoPoint = DirectCast(trans.GetObject(objId, OpenMode.ForRead), CogoPoint)
            ptLocations.Add(ptObj.Location)
        Next
        Return ptLocations
    End Function

    ''' <summary>
    ''' Linear search comparing X and Y only, ignoring elevation, with the default tolerance of
    ''' IsEqualTo; returns the first matching index or -1.
    ''' </summary>
    Private Shared Function searchPointBy2d(ByVal points As Point3dCollection, ByVal pt As Point3d) As Integer
        Dim pt2d = Util.convertTo2dXY(pt)
        For i As Integer = 0 To points.Count - 1
            Dim tempPt As Point2d = Util.convertTo2dXY(points(i))
            If tempPt.IsEqualTo(pt2d) Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Bulge is the tangent of a quarter of the included angle, negated for clockwise arcs.
    ''' Example: a 90° delta gives tan(22.5°) ≈ 0.414, or −0.414 when clockwise.
    ''' </summary>
    Private Shared Function calcBulgeForArcSegement(ByVal strAngle As String, ByVal dRadius As Double, ByVal bFlip As Boolean) As Double
        Dim dDeltaAngle As Double = 0
        Util.GetAngleFromString(strAngle, dDeltaAngle, AngleType.eBearing)

        Dim dBulge As Double = Math.Tan(dDeltaAngle / 4)

        If arcIsClockwise(dRadius, bFlip) Then
            dBulge = dBulge * -1
        End If
        Return dBulge
    End Function

    ''' <summary>
    ''' Rebuilds the arc from the previous point, chord direction and length, radius, delta angle
    ''' and flip, and uses its TotalAngle so the bulge matches the geometry Draw.ArcByChord
    ''' produces.
    ''' </summary>
    Private Shared Function calcBulgeForBalancedArcRow(ByVal lastPt As Point2d, ByVal row As DataGridViewRow) As Double
        Dim strAngle As String = row.Cells(BalancePage.cTrvIndex.eDirection).Value.ToString()
        Dim dDirection As Double = 0
        Util.GetAngleFromString(strAngle, dDirection, AngleType.eBearing)
        Dim strDistance As String = row.Cells(BalancePage.cTrvIndex.eDistance).Value.ToString()
        Dim dDistance As Double = 0
        Util.GetDistance(strDistance, dDistance)
        Dim dRadius As Double = Convert.ToDouble(row.Cells(BalancePage.cTrvIndex.eRadius).Value)
        Dim bFlip As Boolean = Util.convertToBoolean(row.Cells(BalancePage.cTrvIndex.eFlip).Value, False)

        Dim dDeltaAngle As Double = BalancePage.retrieveDeltaAngleFromEntryPage(row)
        Dim polylineArc As Autodesk.AutoCAD.DatabaseServices.Arc = Draw.ArcByChord(dDistance, dDirection, dRadius, Util.point2dTo3d(lastPt), dDeltaAngle, bFlip)
        Dim dBulge As Double = Math.Tan(polylineArc.TotalAngle / 4)
        If arcIsClockwise(dRadius, bFlip) Then
            dBulge = dBulge * -1
        End If
        Return dBulge
    End Function

    ''' <summary>
    ''' Positive radius means clockwise and flip reverses it: radius 50 with flip False is
    ''' clockwise; radius 50 with flip True, or −50 with flip False, is counterclockwise.
    ''' </summary>
    Private Shared Function arcIsClockwise(ByVal radius As Double, ByVal flip As Boolean) As Boolean
        Return Not ((radius > 0) = flip)
    End Function

    ''' <summary>
    ''' Writes number and handle only for rows whose points were just created and where either cell
    ''' is still empty, so rows already linked to a point keep their values. The handle is stored as
    ''' the decimal value of the object handle.
    ''' </summary>
    Private Shared Sub updateEntryPageDataGrid(ByVal grid As DataGridView, ByVal ptItemList As List(Of PointItem))
        For Each item As PointItem In ptItemList
            If item.createNew Then
                Dim row = grid.Rows(item.rowIndex)
                Dim strPtNum As String = DirectCast(row.Cells(colIndex.ePoint).Value, String)
                Dim strHandle As String = DirectCast(row.Cells(colIndex.eHandle).Value, String)
                If String.IsNullOrEmpty(strPtNum) OrElse String.IsNullOrEmpty(strHandle) Then
                    row.Cells(colIndex.ePoint).Value = item.ptNum.ToString()
                    row.Cells(colIndex.eHandle).Value = item.ptHandle.ToString()
                    Util.FormatCell(row.Cells(colIndex.ePoint), True, True)
                End If
            End If
        Next
    End Sub
End Class

' Builds a traverse table from the data entry grid, draws its unbalanced figure with closure
' statistics and, when a begin and a close control row are found and an adjustment is picked,
' corrects each side and draws the balanced figure over it. FillRowsFromDataGrid must run first:
' it fills the direction, distance and original-value columns that DrawFigure reads, and it maps
' each row back to its entry row through eOrgSide. UpdateFigure then runs CheckForBalance,
' DrawFigure(False), Balance and DrawFigure(True) in that order, because each step keeps its sums
' and rows in the g_ fields for the next one. The angular balance checkbox rewrites directions
' using the angle misclosure left by the last turned or interior angle pass.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Class BalancePage
#Region "Enums"
    ''' <summary>
    ''' Column positions of TraverseGrid, used as cell indexes throughout. The eOrg columns keep the
    ''' unadjusted values, while eDirection, eDistance and eXY receive the balanced ones, and
    ''' eOrgSide holds the source row index in the data entry grid.
    ''' </summary>
    Public Enum cTrvIndex
        eSide
        eControl
        eDirection
        eDistance
        eLength
        ePoint
        eDescription
        eXY
        eLatitude
        eDepature
        eAzimuth
        eTurnedAngle
        eDeltaX
        eDeltaY
        eDeltaDir
        eDeltaDist
        eDeltaTurnedAngle
        eOrgXY
        eOrgDirection
        eOrgDistance
        eOrgAngle
        eRadius
        eFlip
        eOrgSide
    End Enum
    Public Enum ArcSide

        eChord
        eRadial
    End Enum
#End Region

    ''' <summary>
    ''' Angle misclosure in radians from the last DrawInteriorAngles or DrawTurnedAngles pass;
    ''' divided by g_nAngles it gives the share the angular balance adds to each turned angle.
    ''' </summary>
    Private g_deltaInterior As Double = 0.0
    Private g_nAngles As Double = 0.0
    ''' <summary>
    ''' Last row of TraverseGrid; its side text "Totals" stops the DrawFigure loop, and its cells
    ''' show the length, latitude and departure sums.
    ''' </summary>
    Private g_TotalsRow As DataGridViewRow
    ''' <summary>
    ''' Set by CheckForBalance only when exactly two control rows lead and two follow the
    ''' uncontrolled stretch; it chooses turned over interior angles and gates the angular balance.
    ''' </summary>
    Private g_AugularBalancePossible As Boolean = False
    Private g_BalancePossible As Boolean = False

    ''' <summary>
    ''' The last control row before the first row without a control value; the balanced stretch
    ''' starts at its point.
    ''' </summary>
    Private g_beginRow As DataGridViewRow
    ''' <summary>
    ''' The first control row after the uncontrolled stretch; its point is where the traverse should
    ''' close.
    ''' </summary>
    Private g_closeRow As DataGridViewRow
    ''' <summary>
    ''' Orientation of the figure's computed end points from the most recent draw pass, passed to
    ''' the interior angle drawing.
    ''' </summary>
    Private g_cw As Boolean
    ''' <summary>
    ''' Reload and redraw only on the first paint after Commands.bTraversePageVisible is cleared;
    ''' setting the flag first keeps later repaints from rebuilding the table.
    ''' </summary>
    Private Sub BalancePage_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If Commands.bTraversePageVisible = False Then
            Commands.bTraversePageVisible = True
            FillRowsFromDataGrid()
            UpdateFigure()
        End If
    End Sub
    ''' <summary>
    ''' CheckForBalance must run first because it sets the begin and close rows that CanBalance and
    ''' Balance rely on. The unbalanced pass fills the latitudes, departures and sums that Balance
    ''' consumes, and the balanced pass redraws from the directions and distances Balance wrote.
    ''' </summary>
    Private Sub UpdateFigure()
        CheckForBalance()
        Draw.Clear()
        ' An exception from drawing or balancing is swallowed, leaving whatever was drawn so far,
        ' and the screen is still refreshed.
        Try
            DrawFigure(False)
            If (CanBalance) Then
                Balance()
                DrawFigure(True)
            End If
        Catch ex As Exception
        End Try
        Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
    End Sub
    ''' <summary>
    ''' Sum of every side's straight-line length, including both radial legs and rows outside the
    ''' begin-to-close range; the compass rule divides by it.
    ''' </summary>
    Private g_dTraverseLength As Double = 0
    Private g_dSigmaLatitude As Double = 0.0
    Private g_dSigmaDepture As Double = 0.0
    ''' <summary>
    ''' Sums of absolute departures and latitudes, the denominators of the transit rule.
    ''' </summary>
    Private g_dSigmaAbsDep As Double = 0.0
    Private g_dSigmaAbsLat As Double = 0.0
    ''' <summary>
    ''' Three Crandall sums, with each term divided by the side's straight-line length: index 0
    ''' holds departure times latitude, 1 departure squared and 2 latitude squared.
    ''' </summary>
    Private g_dCrandallSum(2) As Double

    ''' <summary>
    ''' Walks the table from the start point, laying each side off as its distance rotated by its
    ''' direction from the X axis, so each row's point is the previous point plus that vector. The
    ''' unbalanced pass reads the eOrg columns and writes both coordinate columns. The balanced pass
    ''' reads eDirection and eDistance, leaves eOrgXY holding the unbalanced point for UpdateDeltas,
    ''' and rewrites table values only from the row after the begin row through the close row.
    ''' </summary>
    Private Sub DrawFigure(ByVal bBalanced As Boolean)
        Dim Length As Double
        Dim bearing As Double
        Dim distance As Double
        Dim pt As Point3d
        Dim vDelta As Vector3d
        Dim qpoint As Point3d
        Dim l As Line
        Dim curveArc As Arc
        Dim ptArc As Point3d
        Dim ptChord As Point3d
        Dim pointText As String

        ' All sums restart at zero on each pass, so after the balanced pass the transit and
        ' Crandall sums are zero; Balance has already consumed them by then.
        g_dSigmaDepture = 0.0
        g_dSigmaLatitude = 0.0
        g_dSigmaAbsDep = 0.0
        g_dSigmaAbsLat = 0.0
        g_dTraverseLength = 0.0
        Array.Clear(g_dCrandallSum, 0, g_dCrandallSum.Length)

        Dim dTraverseLength As Double = 0.0
        Dim eLabel = Draw.eLabel.eStart
        If bBalanced Then
            eLabel = Draw.eLabel.eEnd
        End If
        Dim col_points As Point3dCollection = New Point3dCollection

        For Each row As DataGridViewRow In TraverseGrid.Rows
            ' Row 0 holds no side, only the control point where the figure starts; its point is
            ' written to both coordinate columns in either pass.
            If row.Index = 0 Then
                GetLocation(row.Cells(cTrvIndex.eControl).Value, pt)
                pointText = pointToString_raw(pt)
                row.Cells(cTrvIndex.eXY).Value = pointText
                row.Cells(cTrvIndex.eOrgXY).Value = pointText
            ElseIf row.Cells(cTrvIndex.eSide).Value.Equals("Totals") Then
                Exit For
            Else
                Dim prow As DataGridViewRow = TraverseGrid.Rows(row.Index - 1) 'get the previouse row

                If bBalanced = True Then
                    Dim value As String = row.Cells(cTrvIndex.eDirection).Value
                    Dim angle As AngleType = AngleType.eBearing
                    GetAngleFromString(value, bearing, angle)
                    GetDistance(row.Cells(cTrvIndex.eDistance).Value, distance)
                Else
                    Dim value As String = row.Cells(cTrvIndex.eOrgDirection).Value
                    Dim angle As AngleType = AngleType.eBearing
                    GetAngleFromString(value, bearing, angle)
                    GetDistance(row.Cells(cTrvIndex.eOrgDistance).Value, distance)
                End If

                ' A distance of 100 with a direction of π/2 gives the vector (0, 100), so
                ' departure is X and latitude is Y.
                vDelta = New Vector3d(distance, 0.0, 0.0)
                vDelta = vDelta.RotateBy(bearing, Vector3d.ZAxis)
                qpoint = pt + vDelta
                l = New Line(pt, qpoint)
                Draw.DrawLine(l, False, True, eLabel, False)
                ' Length keeps the straight side's length for the Crandall terms, while linelength
                ' may become the arc length below for the table and perimeter.
                Dim linelength = l.Length
                Length = linelength
                'draw arcs
                g_dTraverseLength += l.Length

                Select Case row.Cells(cTrvIndex.eSide).Value.ToString
                    Case "Line"
                    Case "Chord"
                        ' A chord side stays a straight vector for coordinates and sums; the arc
                        ' is only drawn over it, and its arc length replaces the length shown and
                        ' added to the perimeter.
                        Dim radius = Convert.ToDouble(row.Cells(cTrvIndex.eRadius).Value)
                        Dim bFlip As Boolean = convertToBoolean(row.Cells(cTrvIndex.eFlip).Value, False)

                        Dim da As Double = retrieveDeltaAngleFromEntryPage(row)

                        'report the correct length in the table
                        curveArc = Draw.ArcByChord(distance, bearing, radius, pt, da, bFlip)
                        Draw.DrawArc(curveArc, False)
                        linelength = curveArc.Length
                    ' The Radial In leg runs from the arc start to the centre. Both points are
                    ' kept in ptArc and ptChord, declared outside the loop, for the Radial Out row
                    ' that FillRowsFromDataGrid inserts right after it; this row's length reads
                    ' zero because the arc length is reported on the Radial Out row.
                    Case "Radial In"
                        ptArc = pt
                        ptChord = qpoint
                        linelength = 0.0
                    ' The Radial Out leg runs from the centre to the arc end. The arc is rebuilt
                    ' about the centre with the radius measured from the Radial In leg, between
                    ' the start-point angle and the end-point angle.
                    Case "Radial Out"
                        Dim ptOut As Point3d = qpoint
                        Dim vRadial As Vector3d = ptArc.GetVectorTo(ptChord)
                        Dim radius = vRadial.Length
                        vRadial = ptChord.GetVectorTo(ptArc)
                        Dim startAng = vRadial.AngleOnPlane(xyz)
                        vRadial = ptChord.GetVectorTo(ptOut)
                        Dim endAng = vRadial.AngleOnPlane(xyz)
                        Dim radius2 = Convert.ToDouble(row.Cells(cTrvIndex.eRadius).Value)
                        Dim da As Double = retrieveDeltaAngleFromEntryPage(row)

                        ' The sign of the stored radius times the entry's delta angle picks the
                        ' turning sense; when negative, the end angles are swapped so the arc is
                        ' built from the other end.
                        If radius2 * da < 0 Then
                            swap(startAng, endAng)
                        End If
                        curveArc = New Arc(ptChord, radius, endAng, startAng)
                        Draw.DrawArc(curveArc, False)
                        linelength = curveArc.Length
                End Select
                pointText = pointToString_raw(qpoint)
                col_points.Add(qpoint)
                row.Cells(cTrvIndex.eXY).Value = pointText
                If Not bBalanced Then
                    row.Cells(cTrvIndex.eOrgXY).Value = pointText
                End If

                ' In the balanced pass, table values and sums change only for the sides Balance
                ' adjusted, from the row after the begin row through the close row; the unbalanced
                ' pass covers every side up to the totals row.
                If Not bBalanced OrElse (row.Index > g_beginRow.Index AndAlso row.Index <= g_closeRow.Index) Then
                    row.Cells(cTrvIndex.eLatitude).Value = String.Format("{0:f3}", vDelta.Y)
                    row.Cells(cTrvIndex.eDepature).Value = String.Format("{0:f3}", vDelta.X)
                    Dim azimuth As Double = vDelta.GetAngleTo(Vector3d.YAxis)
                    row.Cells(cTrvIndex.eAzimuth).Value = VectorToAzmuth(vDelta)

                    row.Cells(cTrvIndex.eLength).Value = DistanceToString(linelength)
                    dTraverseLength += linelength
                    g_dSigmaDepture = g_dSigmaDepture + vDelta.X
                    g_dSigmaLatitude = g_dSigmaLatitude + vDelta.Y
                    ' Transit and Crandall sums come only from the unbalanced sides, which are the
                    ' values Balance corrects.
                    If Not bBalanced Then
                        g_dSigmaAbsDep = g_dSigmaAbsDep + Math.Abs(vDelta.X)
                        g_dSigmaAbsLat = g_dSigmaAbsLat + Math.Abs(vDelta.Y)
                        g_dCrandallSum(0) = g_dCrandallSum(0) + vDelta.X * vDelta.Y / Length
                        g_dCrandallSum(1) = g_dCrandallSum(1) + vDelta.X * vDelta.X / Length
                        g_dCrandallSum(2) = g_dCrandallSum(2) + vDelta.Y * vDelta.Y / Length
                    End If

                    ' Deltas need both the original and the balanced coordinates, so they are
                    ' recorded only in the balanced pass.
                    If bBalanced Then
                        UpdateDeltas(row)
                    End If
                End If
                pt = qpoint
            End If
        Next
        ' Orientation is taken from the side end points only; row 0's start point is not in the
        ' collection.
        g_cw = isClockwise(col_points)
        ' Angle drawing refreshes the turned angle column, g_nAngles and g_deltaInterior on each
        ' pass, so after the balanced pass they describe the balanced figure.
        If g_BalancePossible Then
            If g_AugularBalancePossible Then
                DrawTurnedAngles()
            Else
                DrawInteriorAngles()
            End If
        End If

        g_TotalsRow.Cells(cTrvIndex.eSide).Value = "Totals"
        g_TotalsRow.Cells(cTrvIndex.eLength).Value = DistanceToString(dTraverseLength)
        g_TotalsRow.Cells(cTrvIndex.eLatitude).Value = String.Format("{0:f3}", g_dSigmaLatitude)
        g_TotalsRow.Cells(cTrvIndex.eDepature).Value = String.Format("{0:0.000}", g_dSigmaDepture)

        ' Closure compares the summed traverse vector with the vector between the begin and close
        ' control points, both flattened to Z = 0.
        Dim ptStart As Point3d
        GetLocation(g_beginRow.Cells(cTrvIndex.eControl).Value, ptStart)
        Dim ptEnd As Point3d
        GetLocation(g_closeRow.Cells(cTrvIndex.eControl).Value, ptEnd)
        ptStart = New Point3d(ptStart.X, ptStart.Y, 0.0)
        ptEnd = New Point3d(ptEnd.X, ptEnd.Y, 0.0)
        Dim vChord As Vector3d = ptStart.GetVectorTo(ptEnd)
        Dim vTraverse As Vector3d = New Vector3d(g_dSigmaDepture, g_dSigmaLatitude, 0.0)
        ' Misclosure is traverse minus chord; Balance uses the opposite sign as its correction.
        Dim vClosure As Vector3d = vTraverse - vChord
        Dim denominator As Double

        ' Precision ratio is perimeter over misclosure length: a misclosure of 0.05 over a
        ' perimeter of 500 gives 10000, shown as "1 in 10000". The perimeter is the sum of the
        ' shown lengths, so chord rows count by arc length and a Radial In leg counts as zero.
        denominator = 1.0 / (vClosure.Length / dTraverseLength)
        Dim str_bearing As String = AngleToBearing(vClosure.AngleOnPlane(xyz), 4)
        ' The summary lists the ratio, the misclosure length, its bearing, its northing (Y) and
        ' easting (X) components, and the perimeter.
        Dim str As String = My.Resources.AECCCGP_STR_CLOSURE_SUMMARY & _
               ": 1 in {0:f0}, {1:f3}, {2}, " & My.Resources.AECCCGP_STR_NORTHING & _
               "{3:f4}, " & My.Resources.AECCCGP_STR_EASTING & "{4:f4}, " & My.Resources.AECCCGP_STR_PERIMETER & " {5:F3}."
        ClosureLabel.Text = String.Format(str, denominator, vClosure.Length, str_bearing, _
                                          vClosure.Y, vClosure.X, dTraverseLength)
    End Sub
    ''' <summary>
    ''' Finds the row's source entry row through eOrgSide and parses its delta angle text; being
    ''' shared, it reads the entry grid through Commands.m_DataGridPage rather than a page instance.
    ''' </summary>
    Public Shared Function retrieveDeltaAngleFromEntryPage(row As DataGridViewRow) As Double

        Dim dataGridDataEntry As DataGridView = Commands.m_DataGridPage.DataEntryGrid
        Dim nEntryRowIndex As Integer = CInt(row.Cells(cTrvIndex.eOrgSide).Value())
        Dim entryRow As DataGridViewRow = dataGridDataEntry.Rows(nEntryRowIndex)
        Dim value As String = entryRow.Cells(colIndex.eDeltaAngle).Value.ToString()
        Dim dDeltaAngle As Double
        GetDeltaAngleFromString(value, dDeltaAngle)
        retrieveDeltaAngleFromEntryPage = dDeltaAngle
    End Function
    ''' <summary>
    ''' Balancing needs both end rows found by CheckForBalance and a selected method; index 0 passes
    ''' this check but applies no correction.
    ''' </summary>
    Private ReadOnly Property CanBalance() As Boolean
        Get
            If (g_beginRow Is Nothing OrElse g_closeRow Is Nothing OrElse BalanceDropDown.SelectedIndex < 0) Then
                Return (False)
            End If
            Return (True)
        End Get
    End Property
    ''' <summary>
    ''' Spreads the closure correction over the sides from the row after the begin row through the
    ''' close row. Each side's latitude and departure are read back as the three-decimal text
    ''' written by DrawFigure(False), and the corrected side is written to eDistance and eDirection
    ''' for the balanced pass.
    ''' </summary>
    Private Sub Balance()
        Dim ptStart As Point3d
        GetLocation(g_beginRow.Cells(cTrvIndex.eControl).Value, ptStart)
        Dim ptEnd As Point3d
        GetLocation(g_closeRow.Cells(cTrvIndex.eControl).Value, ptEnd)
        ptStart = New Point3d(ptStart.X, ptStart.Y, 0.0)
        ptEnd = New Point3d(ptEnd.X, ptEnd.Y, 0.0)
        Dim vChord As Vector3d = ptStart.GetVectorTo(ptEnd)
        Dim dLatError As Double
        Dim dDepError As Double
        Dim vTraverse As Vector3d = New Vector3d(g_dSigmaDepture, g_dSigmaLatitude, 0.0)
        ' The correction is chord minus traverse, the vector each rule distributes: a traverse
        ' summing to (100.03, -0.04) against a chord of (100, 0) needs (-0.03, 0.04).
        Dim vClosure As Vector3d = vChord - vTraverse
        Dim dRotateAngle As Double
        Dim dScale As Double

        ' Crandall solves a two-by-two system for latitude and departure coefficients from the
        ' three sums; with a zero determinant both stay zero and no side moves.
        If BalanceDropDown.SelectedIndex = 3 Then 'crandal
            Dim determinate As Double = g_dCrandallSum(1) * g_dCrandallSum(2) - Math.Pow(g_dCrandallSum(0), 2)
            If determinate <> 0.0 Then
                dLatError = (vClosure.X * g_dCrandallSum(0) - vClosure.Y * g_dCrandallSum(1)) / determinate
                dDepError = (vClosure.Y * g_dCrandallSum(0) - vClosure.X * g_dCrandallSum(2)) / determinate
            End If
        End If

        ' Method 4 rotates and scales every side by the amounts that turn the summed traverse
        ' vector into the chord; with a zero-length traverse the scale stays zero.
        If BalanceDropDown.SelectedIndex = 4 Then
            dRotateAngle = vChord.AngleOnPlane(xyz) - vTraverse.AngleOnPlane(xyz)
            If vTraverse.Length <> 0.0 Then
                dScale = vChord.Length / vTraverse.Length
            End If
        End If

        For index = g_beginRow.Index + 1 To g_closeRow.Index
            Dim row As DataGridViewRow = TraverseGrid.Rows(index)
            Dim dLat As Double = Convert.ToDouble(row.Cells(cTrvIndex.eLatitude).Value)
            Dim dDep As Double = Convert.ToDouble(row.Cells(cTrvIndex.eDepature).Value)
            ' Weights use the original distance, not the working eDistance.
            Dim dDist As Double = Convert.ToDouble(row.Cells(cTrvIndex.eOrgDistance).Value)
            Dim dDeltaLat As Double = 0.0
            Dim dDeltaDep As Double = 0.0

            Select Case BalanceDropDown.SelectedIndex
                Case 0 'No Adjustment
                ' Compass: each side takes a share of the correction in proportion to its length;
                ' a side of 100 in a 500 traverse takes 0.2 of (-0.03, 0.04), that is (-0.006,
                ' 0.008).
                Case 1 'compass
                    dDeltaLat = vClosure.Y * (dDist / g_dTraverseLength)
                    dDeltaDep = vClosure.X * (dDist / g_dTraverseLength)
                ' Transit: the latitude and departure corrections are proportioned to the side's
                ' absolute latitude and departure over their totals.
                Case 2 'Transit
                    dDeltaLat = vClosure.Y * Math.Abs(dLat) / g_dSigmaAbsLat
                    dDeltaDep = vClosure.X * Math.Abs(dDep) / g_dSigmaAbsDep
                Case 3 'Crandall
                    dDeltaLat = -(dLatError * dLat * dLat + dDepError * dLat * dDep) / dDist
                    dDeltaDep = -(dLatError * dLat * dDep + dDepError * dDep * dDep) / dDist
                Case 4
                    Dim vDelta As Vector3d = New Vector3d(dDep, dLat, 0.0)
                    Dim vBalancePoint As Vector3d = vDelta.RotateBy(dRotateAngle, Vector3d.ZAxis) * dScale
                    dDeltaDep = (vBalancePoint).X - dDep
                    dDeltaLat = (vBalancePoint).Y - dLat
            End Select

            ' Vector2d.Angle is measured from the X axis, the same convention DrawFigure uses when
            ' it rotates the distance vector back out.
            Dim vBalance As Vector2d = New Vector2d(dDep + dDeltaDep, dLat + dDeltaLat)
            row.Cells(cTrvIndex.eDistance).Value = DistanceToString(vBalance.Length)
            row.Cells(cTrvIndex.eDirection).Value = AngleToBearing(vBalance.Angle, 4)
        Next
    End Sub
    Private Sub CompassRule()
    End Sub
    Private Sub TransitRule()
    End Sub
    Private Sub CrandallRule()
    End Sub
    ''' <summary>
    ''' Scans the control column. Rows with a value before the first empty one count toward graph,
    ''' and the last of them becomes the begin row; after that, rows with a value count toward trav,
    ''' and the first becomes the close row; the scan stops at the next empty row. With control
    ''' values in rows 0, 5 and 6 and empty cells elsewhere, begin is row 0, close is row 5, graph
    ''' is 1 and trav is 2.
    ''' </summary>
    Private Sub CheckForBalance()
        ' With no method selected nothing is scanned, and the previous begin and close rows stay
        ' in place.
        If BalanceDropDown.SelectedIndex < 0 Then
            Return
        End If
        Dim graph As Integer = 0
        Dim trav As Integer = 0
        Dim bIsTraverse As Boolean = False
        For Each row As DataGridViewRow In TraverseGrid.Rows
            Dim value As Object = row.Cells(cTrvIndex.eControl).Value
            If value Is Nothing OrElse value.ToString() = "" Then
                bIsTraverse = True
                If trav > 0 Then
                    Exit For
                End If
            Else
                If bIsTraverse = False Then
                    graph = graph + 1
                    g_beginRow = row
                Else
                    trav = trav + 1
                    If trav = 1 Then
                        g_closeRow = row
                    End If
                End If
            End If
        Next
        ' No control value after the gap means no closure target, so balancing is switched off and
        ' reset to no adjustment.
        If trav > 0 Then
            g_BalancePossible = True
            BalanceDropDown.Enabled = True
            CheckBoxAngularBalance.Enabled = True
            If trav = 2 And graph = 2 Then
                g_AugularBalancePossible = True
            Else
                g_AugularBalancePossible = False
            End If
        Else
            g_BalancePossible = False
            BalanceDropDown.SelectedIndex = 0
            BalanceDropDown.Enabled = False
            CheckBoxAngularBalance.Enabled = False
            CheckBoxAngularBalance.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds TraverseGrid from the entry grid: side shots are dropped, each radial arc becomes a
    ''' Radial In row followed by an inserted Radial Out row, and every row records its entry row
    ''' index in eOrgSide. Direction and distance go into both the working and eOrg columns, so any
    ''' earlier angular balance or adjustment is undone.
    ''' </summary>
    Private Sub FillRowsFromDataGrid()
        Dim entryGrid As DataGridView = Commands.m_DataGridPage.DataEntryGrid
        Dim r1 As Integer = entryGrid.RowCount - 1
        ' The grid is first sized to the count reported by the data page, and the entry rows are
        ' then mapped onto it.
        Dim rowDiff As Integer = Commands.m_DataGridPage.getNonSideShotRowCount - TraverseGrid.Rows.Count
        If rowDiff > 0 Then
            TraverseGrid.Rows.Add(rowDiff)
        ElseIf rowDiff < 0 Then
            For iRow As Integer = 1 To -rowDiff
                TraverseGrid.Rows.RemoveAt(TraverseGrid.Rows.Count - 1)
            Next
        End If
        Dim deltaIndex As Integer = 0
        For iRow As Integer = 0 To r1
            Dim entryRow As DataGridViewRow = entryGrid.Rows(iRow)
            Dim cellData As String = entryRow.Cells(colIndex.eSide).Value

            ' Each skipped side shot pulls later rows up one place, so entry row iRow lands in
            ' traverse row iRow + deltaIndex.
            If cellData = "Side Shot" Then
                deltaIndex -= 1

                Continue For
            End If
            Dim row As DataGridViewRow = TraverseGrid.Rows(iRow + deltaIndex)
            row.Cells(cTrvIndex.eOrgSide).Value = entryRow.Index
            ' The first entry row supplies only the side text and the starting location.
            If iRow = 0 Then
                row.Cells(cTrvIndex.eSide).Value = cellData
                row.Cells(cTrvIndex.eControl).Value = entryRow.Cells(colIndex.eLocation).Value
            Else
                row.Cells(cTrvIndex.eRadius).Value = entryRow.Cells(colIndex.eRadius).Value
                row.Cells(cTrvIndex.eFlip).Value = entryRow.Cells(colIndex.eFlip).Value
                Dim bRadial As Boolean = False
                Dim segment As Data.TraverseSegment = Nothing
                If cellData = "Arc" Then
                    segment = DataGridPage.getSegmentObject(entryRow)
                    If (segment.ArcType = Data.ArcDefinitionType.eByRadial) Then
                        bRadial = True
                        row.Cells(cTrvIndex.eSide).Value = "Radial In"
                    Else
                        row.Cells(cTrvIndex.eSide).Value = "Chord"
                    End If
                Else
                    row.Cells(cTrvIndex.eSide).Value = cellData
                End If

                ' Both radial legs take the radius as a length without its sign, so "-50.00"
                ' becomes "50.00"; the signed value stays in eRadius for the arc direction test in
                ' DrawFigure.
                If bRadial Then
                    Dim sRadius As String
                    sRadius = row.Cells(cTrvIndex.eRadius).Value
                    Dim str As String = sRadius
                    If (sRadius.StartsWith("-")) Then
                        str = sRadius.Substring(1)
                    End If
                    row.Cells(cTrvIndex.eDistance).Value = str
                    row.Cells(cTrvIndex.eOrgDistance).Value = str
                    Dim dBearingIn As String = AngleToBearing(segment.RadialInAngle, 4)
                    row.Cells(cTrvIndex.eDirection).Value = dBearingIn
                    row.Cells(cTrvIndex.eOrgDirection).Value = dBearingIn
                    ' The inserted row pushes every later entry row down one place, so deltaIndex
                    ' goes up.
                    Dim newIndex As Integer = iRow + deltaIndex + 1
                    TraverseGrid.Rows.Insert(newIndex, 1)
                    deltaIndex += 1
                    Dim rowOut As DataGridViewRow = TraverseGrid.Rows(newIndex)
                    rowOut.Cells(cTrvIndex.eSide).Value = "Radial Out"
                    rowOut.Cells(cTrvIndex.eControl).Value = entryRow.Cells(colIndex.eControl).Value
                    Dim bearingAngleOut As String = AngleToBearing(segment.RadialOutAngle, 4)
                    rowOut.Cells(cTrvIndex.eDirection).Value = bearingAngleOut
                    rowOut.Cells(cTrvIndex.eOrgDirection).Value = bearingAngleOut
                    rowOut.Cells(cTrvIndex.eDistance).Value = str
                    rowOut.Cells(cTrvIndex.eOrgDistance).Value = str
                    rowOut.Cells(cTrvIndex.eOrgSide).Value = entryRow.Index

                    rowOut.Cells(cTrvIndex.eRadius).Value = entryRow.Cells(colIndex.eRadius).Value
                Else
                    row.Cells(cTrvIndex.eControl).Value = entryRow.Cells(colIndex.eControl).Value
                    row.Cells(cTrvIndex.eDirection).Value = entryRow.Cells(colIndex.eDirection).Value
                    row.Cells(cTrvIndex.eDistance).Value = entryRow.Cells(colIndex.eLength).Value
                    row.Cells(cTrvIndex.eOrgDirection).Value = entryRow.Cells(colIndex.eDirection).Value
                    row.Cells(cTrvIndex.eOrgDistance).Value = entryRow.Cells(colIndex.eLength).Value
                End If
            End If

        Next

        ' The last grid row becomes the totals row, and its label is written again on each draw.
        g_TotalsRow = TraverseGrid.Rows(TraverseGrid.RowCount - 1)
        g_TotalsRow.Cells(cTrvIndex.eSide).Value = "Totals"
        updateCtrlPointCellEditable()
    End Sub
    ''' <summary>
    ''' Column header cells paint their background at full height but their text only in the lower
    ''' half, leaving the upper half for the group captions drawn by TraverseGrid_Paint.
    ''' </summary>
    Private Sub TraverseGrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles TraverseGrid.CellPainting
        Static ns_eLine As Integer = -1
        Static ns_eChord As Integer = -1

        Try
            If e.RowIndex = -1 AndAlso e.ColumnIndex > -1 Then
                e.PaintBackground(e.CellBounds, False)
                Dim r2 As Rectangle = e.CellBounds
                r2.Y = r2.Y + CInt(e.CellBounds.Height / 2)
                r2.Height = CInt(e.CellBounds.Height / 2)
                e.PaintContent(r2)
                e.Handled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws two group captions across the upper header area: columns 2 through 11 under the side
    ''' caption and 12 through 16 under the adjustment caption. Columns 2 and 12 start a new
    ''' rectangle 20 pixels high from their own header, each later visible column widens it, and
    ''' columns 11 and 16 paint it.
    ''' </summary>
    Private Sub TraverseGrid_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TraverseGrid.Paint
        Dim r1 As New Rectangle()

        For iColumn As Integer = 1 To 19
            Dim r As Rectangle = Me.TraverseGrid.GetCellDisplayRectangle(iColumn, -1, True)
            If iColumn = 2 OrElse iColumn = 12 Then
                r1.Location = r.Location
                r1.Width = r.Width
                r1.Height = 20

            ElseIf Me.TraverseGrid.Columns(iColumn).Visible Then
                r1.Width += r.Width
            End If
            ' The box moves one pixel left and the clip is offset one pixel right and down, so the
            ' gray border's left and top edges are clipped away and only its right and bottom
            ' edges show.
            If iColumn = 11 OrElse iColumn = 16 Then
                r1.X -= 1
                Dim r2 = r1
                r2.X = r2.X + 1
                r2.Y = r2.Y + 1
                e.Graphics.SetClip(r2)
                Using back As New SolidBrush(Me.TraverseGrid.ColumnHeadersDefaultCellStyle.BackColor), _
                      fore As New SolidBrush(Me.TraverseGrid.ColumnHeadersDefaultCellStyle.ForeColor), _
                      sf As New StringFormat()
                    e.Graphics.FillRectangle(back, r1)
                    e.Graphics.DrawRectangle(Pens.Gray, r1)
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Far
                    Dim s As String = If(11 = iColumn, My.Resources.AECCCGP_STR_HEADER_SIDE, My.Resources.AECCCGP_STR_HEADER_ADJUSTMENT)

                    e.Graphics.DrawString(s, _
                                      Me.TraverseGrid.ColumnHeadersDefaultCellStyle.Font, _
                                      fore, r1, sf)
                End Using
                e.Graphics.ResetClip()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds the misclosure share to each turned angle and rebuilds directions from row 1 on. Each
    ''' direction is written to both eDirection and eOrgDirection, so the unbalanced pass starts
    ''' from the angle-balanced sides; unchecking reloads the table to restore the entered
    ''' directions.
    ''' </summary>
    Private Sub CheckBoxAngularBalance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAngularBalance.CheckedChanged
        If CheckBoxAngularBalance.Checked Then
            If g_AugularBalancePossible Then
                Dim angle As Double
                Dim angType As AngleType
                ' Angular balance being possible means DrawTurnedAngles ran last, so the
                ' misclosure is the chord azimuth minus the last side's original azimuth, split
                ' evenly over the g_nAngles turned angles.
                Dim dBalanceAngle As Double = g_deltaInterior / g_nAngles
                For Each row As DataGridViewRow In TraverseGrid.Rows
                    Try
                        ' Row 1's direction seeds the chain. Each later direction is the previous
                        ' one minus its turned angle less π plus the share. It is also the side's
                        ' direction for the unbalanced pass, so Balance adjusts the adjusted sides.
                        If row.Index = 1 Then
                            Dim direction As String = row.Cells(cTrvIndex.eDirection).Value
                            GetAngleFromString(direction, angle, angType)
                        ElseIf row.Index > 1 Then
                            ' The turned angle is the degree text DrawTurnedAngles wrote; a row
                            ' without one is skipped.
                            Dim dTurnedAngle As Double
                            If Not GetAngleFromString(row.Cells(cTrvIndex.eTurnedAngle).Value, dTurnedAngle) Then Continue For
                            dTurnedAngle = dTurnedAngle - Math.PI
                            dTurnedAngle = dTurnedAngle + dBalanceAngle
                            Dim dBalanced As Double = angle - dTurnedAngle
                            row.Cells(cTrvIndex.eDirection).Value = AngleToBearing(dBalanced, 4)
                            row.Cells(cTrvIndex.eOrgDirection).Value = row.Cells(cTrvIndex.eDirection).Value
                            angle = dBalanced
                            ' The wrap removes only one turn above 2π; negative values go to
                            ' AngleToBearing unchanged.
                            If angle > 2 * Math.PI Then
                                angle -= 2 * Math.PI
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        Else
            FillRowsFromDataGrid()
        End If
        UpdateFigure()
    End Sub

    ''' <summary>
    ''' An edit in the control column is copied back to the source entry row found through eOrgSide,
    ''' keeping both pages in step; the row comes from the current cell rather than the event, and
    ''' any validated cell redraws the figure.
    ''' </summary>
    Private Sub TraverseGrid_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TraverseGrid.CellValidated
        If e.ColumnIndex = cTrvIndex.eControl Then
            Dim entryGrid As DataGridView = Commands.m_DataGridPage.DataEntryGrid
            Dim rowTraverse As DataGridViewRow = TraverseGrid.Rows(TraverseGrid.CurrentCell.RowIndex)
            Dim index As Integer = Convert.ToInt32(rowTraverse.Cells(cTrvIndex.eOrgSide).Value())
            Dim entryRow As DataGridViewRow = entryGrid.Rows(index)
            entryRow.Cells(colIndex.eControl).Value = rowTraverse.Cells(cTrvIndex.eControl).Value
        End If
        UpdateFigure()
    End Sub

    ''' <summary>
    ''' Records how far balancing moved the side's end point and how much its distance and direction
    ''' changed.
    ''' </summary>
    Private Sub UpdateDeltas(ByVal row As DataGridViewRow)
        Dim index As Integer = CType(row.Cells(cTrvIndex.eOrgSide).Value(), Integer)
        Dim entryGrid As DataGridView = Commands.m_DataGridPage.DataEntryGrid
        Dim entryRow As DataGridViewRow = entryGrid.Rows(index)
        ' Deltas compare original with balanced coordinates. Original direction and distance are
        ' the row's eOrg columns (for a radial arc its radial legs, not the entry row's chord).
        Dim pt1 As Point3d = StringToPoint(row.Cells(cTrvIndex.eOrgXY).Value).Value
        Dim pt2 As Point3d = StringToPoint(row.Cells(cTrvIndex.eXY).Value).Value
        ' Vector from the unbalanced to the balanced end point, so a point moved 0.01 east shows
        ' DeltaX 0.0100.
        Dim v As Vector3d = pt1.GetVectorTo(pt2)

        Dim originalBearing As Double
        Dim originalAngle As AngleType = AngleType.eBearing
        Dim value As String = row.Cells(cTrvIndex.eOrgDirection).Value

        GetAngleFromString(value, originalBearing, originalAngle)

        value = row.Cells(cTrvIndex.eDirection).Value
        Dim balancedBearing As Double
        Dim balancedAngle As AngleType = AngleType.eBearing
        GetAngleFromString(value, balancedBearing, balancedAngle)
        Dim originlDistance As Double
        GetDistance(row.Cells(cTrvIndex.eOrgDistance).Value, originlDistance)
        Dim balancedDistance As Double
        GetDistance(row.Cells(cTrvIndex.eDistance).Value, balancedDistance)
        row.Cells(cTrvIndex.eDeltaX).Value = String.Format("{0:f4}", v.X)
        row.Cells(cTrvIndex.eDeltaY).Value = String.Format("{0:f4}", v.Y)
        row.Cells(cTrvIndex.eDeltaDist).Value = DistanceToString(balancedDistance - originlDistance)
        ' The direction change is balanced minus original bearing in radians, formatted by
        ' AngleToString without wrapping.
        row.Cells(cTrvIndex.eDeltaDir).Value = String.Format("{0}", AngleToString(balancedBearing - originalBearing))
    End Sub
    ''' <summary>
    ''' For each vertex from row 1 up to the row before the close row, takes the points of the
    ''' previous, current and next rows and draws the angle there, oriented by g_cw. The angle is
    ''' stored in the next row's turned angle column because that row's side leaves the vertex.
    ''' </summary>
    Private Sub DrawInteriorAngles()
        Dim dialAngle As Double
        Dim dTotal As Double = 0.0

        g_nAngles = 0.0
        For Each row As DataGridViewRow In TraverseGrid.Rows
            If row.Index > 0 AndAlso row.Index < g_closeRow.Index Then
                Dim OrgrowP As DataGridViewRow = TraverseGrid.Rows(row.Index - 1)
                Dim arrData() As String = Split(OrgrowP.Cells(cTrvIndex.eXY).Value, ",")
                Dim pt1 As Point3d = New Point3d(Convert.ToDouble(arrData(0)), Convert.ToDouble(arrData(1)), 0.0)

                arrData = Split(row.Cells(cTrvIndex.eXY).Value, ",")
                Dim pt2 As Point3d = New Point3d(Convert.ToDouble(arrData(0)), Convert.ToDouble(arrData(1)), 0.0)


                Dim orgrowN As DataGridViewRow = TraverseGrid.Rows(row.Index + 1)
                arrData = Split(orgrowN.Cells(cTrvIndex.eXY).Value, ",")
                Dim pt3 As Point3d = New Point3d(Convert.ToDouble(arrData(0)), Convert.ToDouble(arrData(1)), 0.0)

                Draw.DrawInteriorAngle(pt1, pt2, pt3, g_cw, dialAngle)
                g_nAngles += 1.0
                dTotal += dialAngle

                orgrowN.Cells(cTrvIndex.eTurnedAngle).Value = RadianAngleToDegreeString(dialAngle, 5)
            End If
        Next

        ' A closed figure of n vertices should total (n - 2)π, so four angles summing to 359.99°
        ' leave a 0.01° misclosure.
        Dim dExpectedTotal As Double = (g_nAngles - 2) * Math.PI
        g_deltaInterior = dExpectedTotal - dTotal
    End Sub
    ''' <summary>
    ''' Uses the same vertex walk as DrawInteriorAngles but with a fixed orientation, writing turned
    ''' angles into the next row. The misclosure compares the azimuth between the control points of
    ''' the last two data rows with the original direction of the last of them.
    ''' </summary>
    Private Sub DrawTurnedAngles()
        Dim dTurnedAngle As Double
        Dim dOriginalBearing As Double
        Dim angType As AngleType
        Dim index As Integer
        Dim ptBegin As Point3d
        Dim ptEnd As Point3d
        Dim iRow As DataGridViewRow

        g_nAngles = 0.0
        For Each iRow In TraverseGrid.Rows
            If iRow.Index > 0 AndAlso iRow.Index < g_closeRow.Index Then
                Dim rowPrev As DataGridViewRow = TraverseGrid.Rows(iRow.Index - 1)
                Dim prevPoint As Point3d = StringToPoint(rowPrev.Cells(cTrvIndex.eXY).Value).Value
                Dim currPoint As Point3d = StringToPoint(iRow.Cells(cTrvIndex.eXY).Value).Value

                Dim rowNext As DataGridViewRow = TraverseGrid.Rows(iRow.Index + 1)
                Dim nextPoint As Point3d = StringToPoint(rowNext.Cells(cTrvIndex.eXY).Value).Value


                Draw.DrawInteriorAngle(prevPoint, currPoint, nextPoint, False, dTurnedAngle)

                rowNext.Cells(cTrvIndex.eTurnedAngle).Value = RadianAngleToDegreeString(dTurnedAngle, 5)
                g_nAngles += 1
            End If
        Next

        ' index is the totals row, so index - 2 and index - 1 are the last two data rows.
        index = TraverseGrid.Rows.Count - 1
        iRow = TraverseGrid.Rows(index - 2)
        GetLocation(iRow.Cells(cTrvIndex.eControl).Value, ptBegin)
        ptBegin = New Point3d(ptBegin.X, ptBegin.Y, 0.0)
        iRow = TraverseGrid.Rows(index - 1)
        GetLocation(iRow.Cells(cTrvIndex.eControl).Value, ptEnd)
        ptEnd = New Point3d(ptEnd.X, ptEnd.Y, 0.0)
        Dim dChordBearing As Double = VectorToAzmuthAngle(ptBegin.GetVectorTo(ptEnd))
        Dim str As String = iRow.Cells(cTrvIndex.eOrgDirection).Value

        GetAngleFromString(str, dOriginalBearing, angType)

        ' The bearing is converted to an azimuth so it can be subtracted from the chord azimuth.
        dOriginalBearing = AngleToAzmuth(dOriginalBearing)

        g_deltaInterior = dChordBearing - dOriginalBearing

    End Sub

    ''' <summary>
    ''' Reloads from the entry page and redraws, picking up edits made there.
    ''' </summary>
    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        FillRowsFromDataGrid()
        UpdateFigure()
    End Sub

    Private Sub TraverseGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TraverseGrid.CellContentClick

    End Sub

    ''' <summary>
    ''' Redraws with the new method first, then enables export only for an adjustment other than no
    ''' adjustment.
    ''' </summary>
    Private Sub BalanceDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BalanceDropDown.SelectedIndexChanged
        UpdateFigure()
        Dim enableButton As Boolean = BalanceDropDown.SelectedIndex > 0
        AddPolylineButton.Enabled = enableButton
        AddCogoPointsButton.Enabled = enableButton
    End Sub

    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpButton.Click
        OpenHelp()
    End Sub
    ''' <summary>
    ''' Starting with no adjustment selected lets CheckForBalance and CanBalance proceed on the
    ''' first draw.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        BalanceDropDown.SelectedIndex = 0
    End Sub

    Private Sub AddPolylineButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPolylineButton.Click
        ExportGraphics.AddBalancedTraverseAsPolyline(TraverseGrid)
    End Sub
    Private Sub AddCogoPointsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCogoPointsButton.Click
        ExportGraphics.AddBalancedCogoPoints(TraverseGrid)
    End Sub

    ''' <summary>
    ''' Locks every control cell, clears the control values of rows 1 up to three rows before the
    ''' end, and unlocks only the last data row, the one just above the totals row. Apart from the
    ''' totals row, this leaves row 0 and that last row as the only rows that can keep a control
    ''' value for CheckForBalance.
    ''' </summary>
    Private Sub updateCtrlPointCellEditable()
        For Each row As DataGridViewRow In Me.TraverseGrid.Rows
            row.Cells(cTrvIndex.eControl).ReadOnly = True
            If row.Index > 0 AndAlso row.Index < Me.TraverseGrid.RowCount - 2 Then
                Dim cell = row.Cells(cTrvIndex.eControl)
                If Not String.IsNullOrEmpty(cell.Value) Then
                    cell.Value = ""
                End If
            End If
        Next
        Dim row1 As Integer = Me.TraverseGrid.RowCount - 2
        If row1 > 0 Then
            Me.TraverseGrid.Rows(row1).Cells(cTrvIndex.eControl).ReadOnly = False
        End If
    End Sub
End Class

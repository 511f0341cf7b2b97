' Computes and previews a traverse of lines and arcs held in DataGridView rows, drawing each
' course as AutoCAD transient graphics rather than database entities. DrawRow reads the end point
' and exit direction that the previous row left in its cells, then hands off to ProcessLine or
' ProcessArc. Those write back the computed direction, length, end point and exit angle, so each
' row depends on the one before it having been drawn first. Every transient created is added to
' the shared g_drawn collection so Clear can erase them together. Label and dimension sizes are
' divided by the CANNOSCALEVALUE system variable so they follow the current annotation scale.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class Draw
    ''' <summary>
    ''' Label placement along a line for DrawLine; eNone gets the same full-size midpoint label as
    ''' eMiddle because DrawLine only tests eStart and eEnd.
    ''' </summary>
    Public Enum eLabel
        eNone = 0
        eMiddle
        eStart
        eEnd
    End Enum

    ''' <summary>
    ''' Holds each Drawable this class adds to the TransientManager; Clear walks it to erase them,
    ''' so a transient not added here would stay on screen after Clear.
    ''' </summary>
    Private Shared g_drawn As New Collection ' stores all items drawn on the screen

    ''' <summary>
    ''' Computes one row from the state left by lastRow, or from Commands.g_traverse.POB with
    ''' direction 0 when lastRow is Nothing, and returns that starting point rather than the row's
    ''' new end point, which is left in its eLastPoint cell.
    ''' </summary>
    Public Shared Function DrawRow(ByRef row As DataGridViewRow, _
                   lastRow As DataGridViewRow, _
                   relocateCOGO As Boolean, _
                   Optional eLabelPos As eLabel = eLabel.eMiddle, _
                   Optional bCurrent As Boolean = False) As Point3d
        Dim lastAngle As Double
        Dim lastPoint As Point3d

        lastPoint = Commands.g_traverse.POB

        Dim sArray() As String
        lastAngle = 0.0
        If Not lastRow Is Nothing Then
            Try
                ' eLastPoint holds "x,y" as written by Util.pointToString_raw; anything that does
                ' not split into exactly two parts falls back to the traverse start with direction
                ' 0. Only AutoCAD runtime exceptions are caught here.
                sArray = Split(CStr(lastRow.Cells.Item(colIndex.eLastPoint).Value), ",")
                If sArray.Length = 2 Then
                    lastPoint = New Point3d(CDbl(sArray(0)), CDbl(sArray(1)), 0.0#)
                    lastAngle = CDbl(lastRow.Cells.Item(colIndex.eLastAngle).Value)
                Else
                    lastPoint = Commands.g_traverse.POB
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        End If

        Try
            Dim sName As String = CStr(row.Cells.Item(colIndex.eSide).Value)
            ' Any eSide value other than "Arc" goes through ProcessLine, including rows located by
            ' coordinates instead of angle and distance.
            If sName = "Arc" Then
                ProcessArc(row, lastPoint, lastAngle, relocateCOGO, bCurrent)
            Else
                ProcessLine(row, lastPoint, lastAngle, relocateCOGO, eLabelPos, bCurrent)
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return lastPoint
    End Function

    ''' <summary>
    ''' Lays out a straight course either from an angle plus distance measured from lastPoint or,
    ''' when either is missing or unparsable, from the absolute coordinates in the eLocation cell.
    ''' Results go back into the row for display and for the next row's DrawRow.
    ''' </summary>
    Public Shared Sub ProcessLine(ByRef row As DataGridViewRow, _
                                  lastPoint As Point3d, _
                                  dLastAngle As Double, _
                                  relocateCOGO As Boolean, _
                                  Optional eLabelPos As eLabel = eLabel.eMiddle, _
                                  Optional bCurrent As Boolean = False)
        Dim sBearing As String
        Dim sDistance As String
        sBearing = Trim(UCase(CStr(row.Cells.Item(colIndex.eAngle).Value)))
        sDistance = UCase(CStr(row.Cells.Item(colIndex.eDistance).Value))

        Dim bDrawn As Boolean
        bDrawn = False
        Dim pname As String
        With row
            pname = CStr(.Cells(colIndex.eSide).Value)
        End With
        ' Only these two side types have the line itself drawn; other rows still get the bearing
        ' and distance label from DrawLine.
        If pname = "Line" OrElse pname = "Side Shot" Then
            bDrawn = True
        End If

        Dim bReverse As Boolean
        bReverse = Util.convertToBoolean(row.Cells(colIndex.eReverse).Value, False)


        Dim dBrngCrsAngl, dDistance As Double
        ' NaN marks that no angle was parsed, so the test below picks the coordinate branch; a
        ' zero distance does the same.
        dBrngCrsAngl = Double.NaN
        dDistance = 0.0#

        Dim eAngleType As AngleType
        eAngleType = AngleType.eBearing
        Util.GetAngleFromString(sBearing, dBrngCrsAngl, eAngleType)
        If sDistance <> "" Then
            Util.GetDistance(sDistance, dDistance)
        End If

        Dim bIllegalAngle As Boolean
        bIllegalAngle = False
        ' Angles beyond ±π are still used, but are flagged so DrawAngle places its dimension on
        ' the opposite side.
        If Math.Abs(dBrngCrsAngl) > Math.PI Then
            bIllegalAngle = True
        End If

        If dDistance <> 0.0# AndAlso Not Double.IsNaN(dBrngCrsAngl) Then

            row.Cells.Item(colIndex.eLength).Value = Util.DistanceToString(dDistance)
            ' Turns relative input into an absolute direction counterclockwise from the X axis.
            ' Course angle: previous direction 0 and entered π/2 give 0 + π − π/2 = π/2.
            ' Deflection: previous 0.5 and entered 0.2 give 0.7. Bearings are used as
            ' GetAngleFromString returns them.
            If eAngleType = AngleType.eCourseAngle Then
                dBrngCrsAngl = dLastAngle + Math.PI - dBrngCrsAngl
            ElseIf eAngleType = AngleType.eDeflectionAngle Then
                dBrngCrsAngl = dLastAngle + dBrngCrsAngl
            End If
            ' Reverse turns the course through π, so the line runs opposite to the entered
            ' direction.
            If bReverse Then
                dBrngCrsAngl += Math.PI
            End If
            row.Cells.Item(colIndex.eDirection).Value = Util.AngleToBearing(dBrngCrsAngl, 3)
            ' The distance along X rotated about Z gives the offset: 10 at π/2 from (0,0) ends at
            ' (0,10).
            Dim vec As New Vector3d(dDistance, 0.0#, 0.0#)
            vec = vec.RotateBy(dBrngCrsAngl, Vector3d.ZAxis)
            Dim pt1 As Point3d = lastPoint + vec
            Dim lnEdge As New Line(lastPoint, pt1)
            If pname = "Side Shot" Then
                lnEdge.ColorIndex = 4
            End If
            DrawLine(lnEdge, bCurrent, bDrawn, eLabelPos)

            ' A start-position label marks a background row, so its angle dimension is drawn
            ' smaller and in contrast mode.
            Dim bDrawAngleBeforeLabel As Boolean = False
            If eLabelPos = eLabel.eStart Then bDrawAngleBeforeLabel = True
            Dim dInteriorAngle As Double
            ' Course angles and bearings are measured from the back-sight, the previous direction
            ' plus π; only deflection angles are measured from the previous direction itself.
            If eAngleType = AngleType.eCourseAngle Then
                dInteriorAngle = Draw.DrawAngle(lnEdge, dLastAngle, False, bCurrent, bDrawAngleBeforeLabel, bIllegalAngle)
            ElseIf eAngleType = AngleType.eDeflectionAngle Then
                dInteriorAngle = Draw.DrawAngle(lnEdge, dLastAngle, True, bCurrent, bDrawAngleBeforeLabel, bIllegalAngle)
            Else
                dInteriorAngle = Draw.DrawAngle(lnEdge, dLastAngle, False, bCurrent, bDrawAngleBeforeLabel, bIllegalAngle)
            End If

            ' Moving the linked COGO point is optional; the preview and row values do not depend
            ' on it.
            If (relocateCOGO) Then
                Draw.MovePoint(row, pt1)
            End If
            ' These two cells are what the next row's DrawRow reads to chain from this one.
            row.Cells.Item(colIndex.eLastPoint).Value = Util.pointToString_raw(pt1)
            row.Cells.Item(colIndex.eLastAngle).Value = dBrngCrsAngl.ToString
            If dLastAngle < 0.0# Then
                dLastAngle = dLastAngle + 2 * Math.PI
            End If
            row.Cells.Item(colIndex.eTurnedAngle).Value = dInteriorAngle
        Else
            ' Coordinate branch: the point comes from eLocation, and if that does not parse the
            ' row is left unchanged.
            Dim sLocation As String
            Dim pt1 As New Point3d
            sLocation = CStr(row.Cells.Item(colIndex.eLocation).Value)
            If Util.GetLocation(sLocation, pt1) Then
                row.Cells.Item(colIndex.eLastPoint).Value = Util.pointToString_raw(pt1)
                ' The first grid row only sets the start position and an exit direction of 0;
                ' later rows pass a line from the previous end point to DrawLine and get their
                ' direction and length measured back from the coordinates.
                If row.Index > 0 Then
                    Dim lnEdge As New Line(lastPoint, pt1)
                    Draw.DrawLine(lnEdge, bCurrent, bDrawn, eLabelPos)
                    Dim angle As Double, dist As Double

                    Util.GetDirectionAndLength2d(lastPoint, pt1, angle, dist)

                    row.Cells.Item(colIndex.eLength).Value = Util.DistanceToString(dist)
                    row.Cells.Item(colIndex.eDirection).Value = Util.AngleToBearing(angle, 3)
                    row.Cells.Item(colIndex.eLastAngle).Value = angle
                Else
                    row.Cells.Item(colIndex.eLastAngle).Value = 0
                End If
                lastPoint = pt1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an arc from the previous end point, either by chord (radius, chord length, chord
    ''' direction) or by radial (radius, delta angle, direction from start toward the centre). It
    ''' returns without drawing when the radius is not numeric, neither definition is given, an
    ''' angle fails to parse or the chord cannot fit the radius.
    ''' </summary>
    Public Shared Sub ProcessArc(ByRef row As DataGridViewRow, _
                                 lastPoint As Point3d, _
                                 dLastAngle As Double, _
                                 relocateCOGO As Boolean, _
                                 Optional bCurrent As Boolean = False)
        Dim sRadius As String = UCase(CStr(row.Cells.Item(colIndex.eRadius).Value))
        If Not IsNumeric(sRadius) Then
            Return
        End If


        Dim sDistance As String
        sDistance = UCase(CStr(row.Cells.Item(colIndex.eDistance).Value))

        Dim sDeltaAngle As String
        sDeltaAngle = UCase(CStr(row.Cells.Item(colIndex.eDeltaAngle).Value))

        Dim eArcType As BelretecCOGOPalette.Data.ArcDefinitionType
        eArcType = resolveArcType(sDistance, sDeltaAngle)

        If eArcType = BelretecCOGOPalette.Data.ArcDefinitionType.eUnknown Then
            Return
        End If

        Dim tsg As BelretecCOGOPalette.Data.TraverseSegment
        tsg = DataGridPage.getSegmentObject(row)
        tsg.ArcType = eArcType

        ' False means the arc turns clockwise with the centre to the right of travel; a flipped
        ' chord or a negative radius switches it to counterclockwise.
        Dim bChangedOrientation As Boolean
        Dim ptCenter, ptEnd As Point3d
        Dim dRadius As Double
        Dim radialStartDirection As Double
        bChangedOrientation = False

        dRadius = CDbl(sRadius)
        If eArcType = BelretecCOGOPalette.Data.ArcDefinitionType.eByChord Then
            Dim dChordLength As Double
            dChordLength = CDbl(sDistance)

            ' Half the chord must be shorter than the radius; equal lengths are rejected as well.
            If dChordLength / 2.0 >= dRadius Then
                MessageBox.Show(My.Resources.AECCCGP_STR_NO_SOLUTION_RADIUS_SMALL)
                Return
            End If

            Dim sChordBearing As String = UCase(CStr(row.Cells.Item(colIndex.eAngle).Value))
            Dim dChordAngle As Double = getDirectionFromString(sChordBearing, dLastAngle)

            If Double.IsNaN(dChordAngle) Then
                Return
            End If

            row.Cells.Item(colIndex.eDirection).Value = Util.AngleToBearing(dChordAngle, 3)
            row.Cells.Item(colIndex.eLength).Value = Util.DistanceToString(dChordLength)
            Dim newVec = New Vector3d(dChordLength, 0.0, 0.0)
            newVec = newVec.RotateBy(dChordAngle, Vector3d.ZAxis)
            ptEnd = lastPoint + newVec
            Dim pt As Point3d
            pt = lastPoint + newVec * 0.5

            ' Pythagoras gives the centre's offset from the chord midpoint: radius 5 and chord 8
            ' give half chord 4 and offset √(25 − 16) = 3.
            Dim dRadSqrd As Double = dRadius ^ 2
            Dim YVec As Double = Math.Sqrt(dRadSqrd - lastPoint.GetVectorTo(pt).LengthSqrd)
            newVec = New Vector3d(YVec, 0.0, 0.0)
            newVec = newVec.RotateBy(dChordAngle, Vector3d.ZAxis)
            ' The quarter turn points the offset to the left of the chord direction, so
            ' subtracting it puts the centre on the right and adding it, when flipped, puts it on
            ' the left.
            newVec = newVec.RotateBy(Math.PI / 2, Vector3d.ZAxis)
            Dim bFlip As Boolean
            bFlip = Util.convertToBoolean(row.Cells(colIndex.eFlip).Value, False)
            If bFlip Then
                ptCenter = pt + newVec
                bChangedOrientation = Not bChangedOrientation
            Else
                ptCenter = pt - newVec
            End If

        Else
            ' A negative radius only sets the turning direction; its magnitude is used for the
            ' geometry below.
            If dRadius < 0.0# Then
                bChangedOrientation = Not bChangedOrientation
            End If

            Dim dDeltaAngle As Double

            Dim eAngleType As AngleType
            eAngleType = AngleType.eBearing
            If Not Util.GetAngleFromString(sDeltaAngle, dDeltaAngle, eAngleType) Then
                Return
            End If

            Dim sDirection As String
            sDirection = UCase(CStr(row.Cells.Item(colIndex.eRadialAngle).Value))
            Dim dDirection As Double = getDirectionFromString(sDirection, dLastAngle)
            If Double.IsNaN(dDirection) Then
                Return
            End If

            ' The radial direction points from the start point to the centre. Example: start
            ' (0,0), radius 10 and direction π/2 give centre (0,10); the centre-to-start vector
            ' (0,−10) turned by −π/2 for a clockwise delta of π/2 gives end point (−10,10).
            Dim offsetVector = New Vector3d(Math.Abs(dRadius), 0.0, 0.0)
            Dim beginVector As Vector3d = offsetVector
            beginVector = beginVector.RotateBy(dDirection, Vector3d.ZAxis)
            ptCenter = lastPoint + beginVector
            Dim rOffsetAngle As Double = dDeltaAngle
            If Not bChangedOrientation Then
                rOffsetAngle = -rOffsetAngle
            End If
            ptEnd = ptCenter + beginVector.Negate().RotateBy(rOffsetAngle, Vector3d.ZAxis)

        End If

        ' Stops on a degenerate result whose end point lands on the centre.
        If ptCenter = ptEnd Then
            Return
        End If

        Dim dBeginAngle As Double
        Dim dEndAngle As Double

        dBeginAngle = Util.PlanarAngleFrom3DPoints(ptCenter, lastPoint)
        dEndAngle = Util.PlanarAngleFrom3DPoints(ptCenter, ptEnd)
        radialStartDirection = Util.PlanarAngleFrom3DPoints(lastPoint, ptCenter)

        Dim arc As Arc
        ' Arc sweeps counterclockwise from its start angle to its end angle, so a clockwise arc is
        ' built from the end angle back to the begin angle.
        If Not bChangedOrientation Then
            arc = New Arc(ptCenter, Math.Abs(dRadius), dEndAngle, dBeginAngle)
        Else
            arc = New Arc(ptCenter, Math.Abs(dRadius), dBeginAngle, dEndAngle)
        End If
        If (relocateCOGO) Then
            MovePoint(row, ptEnd)
        End If
        row.Cells.Item(colIndex.eArcLength).Value = Util.DistanceToString(arc.Length)

        Util.FormatCell(row.Cells(colIndex.eArcLength), True, False)
        row.Cells.Item(colIndex.eLastPoint).Value = Util.pointToString_raw(ptEnd)

        ' The exit tangent is perpendicular to the centre-to-end radius. In the radial example the
        ' end angle is π and the arc is clockwise, so π − π/2 = π/2 and the next course starts
        ' heading along +Y.
        Dim radialEndPointTangentDirection As Double
        If bChangedOrientation Then
            radialEndPointTangentDirection = dEndAngle + Math.PI / 2
            row.Cells.Item(colIndex.eLastAngle).Value = radialEndPointTangentDirection.ToString
        Else
            radialEndPointTangentDirection = dEndAngle - Math.PI / 2
            row.Cells.Item(colIndex.eLastAngle).Value = radialEndPointTangentDirection.ToString
        End If

        ' The chord case draws the arc and fills in the derived radial direction and delta; the
        ' radial case draws the two radii as a start–centre–end polyline and fills in the derived
        ' chord instead.
        If eArcType = BelretecCOGOPalette.Data.ArcDefinitionType.eByChord Then
            DrawArc(arc, bCurrent)
            row.Cells.Item(colIndex.eRadialAngle).Value = Util.AngleToBearing(radialStartDirection, 3)
            row.Cells.Item(colIndex.eDeltaAngle).Value = Util.RadianAngleToDegreeString(arc.TotalAngle, 3)
            Util.FormatCell(row.Cells(colIndex.eRadialAngle), True, False)
            Util.FormatCell(row.Cells(colIndex.eDeltaAngle), True, False)

        Else
            Dim pline As New Autodesk.AutoCAD.DatabaseServices.Polyline(3)
            pline.AddVertexAt(0, Util.convertTo2dXY(lastPoint), 0, 0, 0)
            pline.AddVertexAt(1, Util.convertTo2dXY(ptCenter), 0, 0, 0)
            pline.AddVertexAt(2, Util.convertTo2dXY(ptEnd), 0, 0, 0)

            drawCommonEntity(pline, bCurrent)

            ' RadialInAngle runs from the start point to the centre, while RadialOutAngle runs
            ' from the centre to the end point.
            tsg.RadialInAngle = radialStartDirection
            tsg.RadialOutAngle = dEndAngle

            Dim chordDirection As Double
            Dim chordLength As Double
            Util.GetDirectionAndLength2d(lastPoint, ptEnd, chordDirection, chordLength)

            row.Cells.Item(colIndex.eDirection).Value = Util.AngleToBearing(chordDirection, 3)
            row.Cells.Item(colIndex.eLength).Value = Util.DistanceToString(chordLength)
        End If
    End Sub

    ''' <summary>
    ''' Shows a line and its bearing and length label as transients. The label is always drawn,
    ''' placed and sized by eLablePos; the line only when bDraw is set. bError overrides the
    ''' current-row colour for the line but not for the label.
    ''' </summary>
    Public Shared Sub DrawLine(line As Line, bCurrent As Boolean, bDraw As Boolean, eLablePos As eLabel, Optional bError As Boolean = False)
        Try
            Dim iDrawn As Drawable
            Dim g_dTxtFactor As Double = Convert.ToDouble(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CANNOSCALEVALUE"))
            Dim tm As TransientManager = TransientManager.CurrentTransientManager
            Dim indices As New IntegerCollection()

            Dim ptStart As Point3d
            Dim ptEnd As Point3d
            Dim ptMid As Point3d
            Dim mode As Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode
            ptStart = line.StartPoint
            ptEnd = line.EndPoint
            ' Ordinary rows use Sprite mode; the current row uses Main.
            mode = TransientDrawingMode.Sprite
            If bCurrent Then
                line.ColorIndex = 3
                mode = TransientDrawingMode.Main
            End If
            If bError Then
                line.ColorIndex = 1
                line.LineWeight = LineWeight.LineWeight025
            End If
            If bDraw Then
                If eLablePos = eLabel.eStart Then
                    line.Transparency = New Autodesk.AutoCAD.Colors.Transparency(Convert.ToByte(127))
                End If
                tm.AddTransient(line, mode, 0, indices)
                iDrawn = line
                g_drawn.Add(iDrawn)
                tm.UpdateTransient(iDrawn, indices)
            End If

            ' Label anchor: midpoint by default, one quarter along for eStart and three quarters
            ' along for eEnd.
            ptMid = ptStart + ptStart.GetVectorTo(ptEnd) / 2
            If eLablePos = eLabel.eStart Then
                ptMid = ptStart + ptStart.GetVectorTo(ptEnd) / 4
            ElseIf eLablePos = eLabel.eEnd Then
                ptMid = ptStart + ptStart.GetVectorTo(ptEnd) * 0.75
            End If

            Dim mtext As New MText()
            mtext.Location = ptMid
            ' Dividing by CANNOSCALEVALUE keeps the label at a fixed size relative to the
            ' annotation scale.
            mtext.TextHeight = 0.1 / g_dTxtFactor
            mtext.Contents = Util.AngleToBearing(line.Angle, 3) + ControlChars.CrLf + Util.DistanceToString(line.Length)
            Dim txtEx As Extents3d = mtext.GeometricExtents
            Dim txtW As Double = txtEx.MaxPoint.X - txtEx.MinPoint.X
            Dim maxLnW As Double = line.Length * 0.75
            If txtW > maxLnW Then
                mtext.TextHeight = mtext.TextHeight * (maxLnW / txtW)
            End If

            If eLablePos = eLabel.eStart Then
                mtext.TextHeight = mtext.TextHeight / 4
                mtext.Transparency = New Autodesk.AutoCAD.Colors.Transparency(Convert.ToByte(127))
            ElseIf eLablePos = eLabel.eEnd Then
                mtext.TextHeight = mtext.TextHeight / 2
            End If

            Dim dUprightLimit As Double = 1.9198621771937625
            ' Turns the text by π when the line's angle falls in this window so the label does not
            ' read upside down.
            If line.Angle > dUprightLimit And line.Angle < Math.PI + dUprightLimit Then
                mtext.Rotation = line.Angle + Math.PI
            Else
                mtext.Rotation = line.Angle
            End If
            mtext.Attachment = Autodesk.AutoCAD.DatabaseServices.AttachmentPoint.MiddleCenter

            If bCurrent Then
                mtext.ColorIndex = 3
            Else
                mtext.ColorIndex = 7
            End If
            ' Line and label are both registered in g_drawn once added, so Clear can erase them.
            tm.AddTransient(mtext, mode, 1, indices)
            iDrawn = mtext
            g_drawn.Add(iDrawn)
            tm.UpdateTransient(iDrawn, indices)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Arcs get no label; they take the same colouring, mode choice and registration as other plain
    ''' entities.
    ''' </summary>
    Public Shared Sub DrawArc(arc As Arc, bCurrent As Boolean)
        drawCommonEntity(arc, bCurrent)
    End Sub

    ''' <summary>
    ''' Shared path for unlabelled entities: current-row colouring, Main versus Sprite mode, then
    ''' registration in g_drawn.
    ''' </summary>
    Private Shared Sub drawCommonEntity(entity As Entity, bCurrent As Boolean)
        Dim mode = TransientDrawingMode.Sprite
        If bCurrent Then
            entity.ColorIndex = 3
            mode = TransientDrawingMode.Main
        End If
        Dim indices = New IntegerCollection()
        Dim tm As TransientManager = TransientManager.CurrentTransientManager
        tm.AddTransient(entity, mode, 0, indices)
        g_drawn.Add(entity)
        tm.UpdateTransient(entity, indices)
    End Sub

    ''' <summary>
    ''' Looks up a block record by name in the active drawing's block table inside a read
    ''' transaction and returns its ObjectId.
    ''' </summary>
    Public Shared Function DrawBlock(ByVal bArrow As Boolean) As ObjectId

        Dim sBlock As String
        If bArrow Then
            sBlock = "_ClosedFilled"
        Else
            sBlock = ""
        End If
        ' next receives the ClosedFilled object from the AutoCAD
        'blocks table which corresponds to a closed-filled arrowhead.
        Dim blkRec As BlockTableRecord

        Dim db As Database
        db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim tr As Transaction
        tr = db.TransactionManager.StartTransaction()
        Using tr
            Dim bt As BlockTable
            bt = db.BlockTableId.GetObject(OpenMode.ForRead)

            blkRec = bt(sBlock).GetObject(OpenMode.ForRead)
            Dim idArrow As ObjectId = blkRec.ObjectId
            tr.Commit()
            Return idArrow
        End Using

    End Function

    ''' <summary>
    ''' Draws an angular dimension at the line's start between the incoming direction and the line,
    ''' and returns its measurement, or 0 when the arms cancel or anything throws. bTurned measures
    ''' from the previous direction itself; otherwise from its back-sight.
    ''' </summary>
    Public Shared Function DrawAngle(line As Line, dLastAngle As Double, bTurned As Boolean, bIsCurrent As Boolean, bIsBackground As Boolean, bG180 As Boolean) As Double
        Dim db As Database
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
        doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        db = doc.Database
        Dim dAngle As Double
        Dim g_dTxtFactor As Double = Convert.ToDouble(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CANNOSCALEVALUE"))
        Try
            Dim ids As New IntegerCollection()
            Dim ptCenter As Point3d = line.StartPoint
            Dim pt1, pt2 As Point3d

            ' Arm length is 0.5 per annotation scale, cut to the line's length so the dimension
            ' fits short lines; dDistScale also shrinks the dimension scale later.
            Dim vec As New Vector3d(1.0, 0.0, 0.0)
            vec = vec * (0.5 / g_dTxtFactor)
            ' don't let the dimension overrun the small line
            Dim dDistScale As Double = 1.0
            If vec.Length > line.Length Then
                dDistScale = line.Length / vec.Length
            End If
            vec = vec * dDistScale
            If Not bTurned Then
                dLastAngle += Math.PI
            End If

            ' The two arm tips define the angle and their midpoint sets the bisector for the
            ' dimension arc. Example: previous direction 0, not turned, gives an arm at π and the
            ' line at π/2, so the bisector points toward 3π/4.
            pt1 = ptCenter + vec.RotateBy(dLastAngle, Vector3d.ZAxis)
            pt2 = ptCenter + vec.RotateBy(line.Angle, Vector3d.ZAxis)

            Dim v As Vector3d = pt1.GetVectorTo(pt2)
            Dim pt As Point3d = pt1 + v * 0.5

            Dim vCenter As Vector3d = ptCenter.GetVectorTo(pt)
            ' Arms pointing exactly opposite, as on a straight continuation, leave no bisector, so
            ' nothing is drawn.
            If vCenter.IsZeroLength = True Then
                Return 0.0
            Else
                vCenter /= vCenter.Length
            End If
            ' For flagged angles the arc is placed on the other side by reversing the bisector.
            If bG180 Then
                vCenter = vCenter.Negate()
            End If
            ' Background rows place the arc at half the distance, matching the smaller text and
            ' scale set below.
            If bIsBackground Then
                vCenter = vCenter * (0.25 / g_dTxtFactor)
            Else
                vCenter = vCenter * (0.5 / g_dTxtFactor)
            End If
            vCenter = vCenter * dDistScale
            pt = ptCenter + vCenter


            Dim dimAngle As New Point3AngularDimension(ptCenter, pt1, pt2, pt, "", db.Dimstyle)


            dAngle = dimAngle.Measurement
            dimAngle.Dimaunit = 1   'DegreeAndMinutes
            dimAngle.Dimadec = 4    'Four places to right of decimal
            dimAngle.Dimtxt = 0.1

            dimAngle.Dimscale = 0.5 / g_dTxtFactor

            If bIsCurrent Then
                dimAngle.ColorIndex = 91    'lt green redish
            Else
                dimAngle.ColorIndex = 254   'lt crome
            End If


            Dim mode As TransientDrawingMode = TransientDrawingMode.Sprite
            If bIsBackground Then
                dimAngle.Dimtxt = 0.05
                dimAngle.Dimscale = 0.25 / g_dTxtFactor
                mode = TransientDrawingMode.Contrast
            End If

            dimAngle.Dimscale *= dDistScale

            Dim tm As TransientManager = TransientManager.CurrentTransientManager

            tm.AddTransient(dimAngle, mode, 0, ids)
            Dim iDrawn As Drawable = dimAngle
            g_drawn.Add(iDrawn)
            tm.UpdateTransient(iDrawn, ids)

        Catch
            'Do Nothing

        End Try
        Return dAngle
    End Function

    ''' <summary>
    ''' Draws the angle at cpt between the legs to pt1 and pt3 and returns its measurement through
    ''' dAng, which keeps its incoming value if creation throws.
    ''' </summary>
    Public Shared Sub DrawInteriorAngle(pt1 As Point3d, cpt As Point3d, pt3 As Point3d, isCW As Boolean, ByRef dAng As Double)
        Dim db As Database
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        db = doc.Database

        Dim g_dTxtFactor As Double = Convert.ToDouble(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CANNOSCALEVALUE"))
        Try
            Dim ids As New IntegerCollection()
            Dim vector1 As Vector3d
            Dim dimRadius As Double
            Dim dTextAngle As Double
            Dim vector3 As New Vector3d(1.0, 0.0, 0.0)
            vector1 = pt1.GetVectorTo(cpt)

            dimRadius = 0.5 / g_dTxtFactor  'one half inch
            ' The arc radius never exceeds 40% of either leg, so it stays within both legs.
            dimRadius = Math.Min(dimRadius, pt1.DistanceTo(cpt) * 0.4)
            dimRadius = Math.Min(dimRadius, cpt.DistanceTo(pt3) * 0.4)
            vector1 = vector1.GetNormal() * dimRadius

            dTextAngle = 3.1101767270538954
            If isCW Then
                dTextAngle = -dTextAngle
            End If

            ' The arc's position is the leg toward pt1 turned about cpt by dTextAngle, with the
            ' sense reversed when isCW is set.
            vector1 = vector1.RotateBy(dTextAngle, Vector3d.ZAxis)

            Dim pt As Point3d
            pt = cpt + vector1

            Dim dimAngle As New Point3AngularDimension(cpt, pt1, pt3, pt, "", db.Dimstyle)
            dAng = dimAngle.Measurement

            dimAngle.Dimaunit = 1   'DegreeAndMinutes
            dimAngle.Dimadec = 4    'Four places to right of decimal
            dimAngle.Dimtxt = 0.1

            dimAngle.Dimscale = 0.5 / g_dTxtFactor
            dimAngle.ColorIndex = 254   'lt crome

            Dim mode As TransientDrawingMode = TransientDrawingMode.Sprite

            Dim tm As TransientManager = TransientManager.CurrentTransientManager

            tm.AddTransient(dimAngle, mode, 0, ids)
            Dim iDrawn As Drawable = dimAngle
            g_drawn.Add(iDrawn)
            tm.UpdateTransient(iDrawn, ids)

        Catch
            'Do Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Moves a COGO point linked to the row to pt. A row with no point name is left untouched; a
    ''' missing or non-numeric eHandle, or a failed relocation, clears both link cells so the row is
    ''' no longer treated as linked.
    ''' </summary>
    Public Shared Sub MovePoint(row As DataGridViewRow, pt As Point3d)
        'see if there is a linked point that needs to be moved
        Dim sLocation As String = CStr(row.Cells.Item(colIndex.ePoint).Value)
        If String.IsNullOrEmpty(sLocation) Then Return

        Dim sCogoId As String = CStr(row.Cells.Item(colIndex.eHandle).Value)
        If String.IsNullOrEmpty(sCogoId) Then
            cleanDerivedCogoInfo(row)
            Return
        End If

        Dim nCogoId As Long
        Try
            nCogoId = Long.Parse(sCogoId)
        Catch
            cleanDerivedCogoInfo(row)
            Return
        End Try
        If (Util.relocateCogoPoint(pt, nCogoId, sLocation)) Then
            row.Cells.Item(colIndex.ePoint).Value = sLocation
        Else
            cleanDerivedCogoInfo(row)
        End If
    End Sub

    Private Shared Sub cleanDerivedCogoInfo(row As DataGridViewRow)
        row.Cells.Item(colIndex.ePoint).Value = String.Empty
        row.Cells.Item(colIndex.eHandle).Value = String.Empty
    End Sub

    ''' <summary>
    ''' Resets the preview: clears Commands._do, erases and refreshes each registered transient,
    ''' empties g_drawn and refreshes the screen. Util.HasUnresolvedPoint is reset even when the
    ''' erase throws, though g_drawn then keeps its items.
    ''' </summary>
    Public Shared Sub Clear()


        Try
            Commands._do.Clear()

            Dim tm As TransientManager = TransientManager.CurrentTransientManager
            Dim ids As New IntegerCollection()

            For Each iDrawn As Drawable In g_drawn
                tm.EraseTransient(iDrawn, ids)
                tm.UpdateTransient(iDrawn, ids)
            Next
            g_drawn.Clear()
            Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
        Catch
        End Try

        Util.HasUnresolvedPoint = False
    End Sub

    ''' <summary>
    ''' Builds an arc from a chord with the same midpoint-and-offset geometry as ProcessArc, but
    ''' chooses the centre side from the delta angle's sign and size, inverted by bFlip, and returns
    ''' the Arc without drawing it.
    ''' </summary>
    Public Shared Function ArcByChord(dDist As Double, dDir As Double, dRad As Double, lastPoint As Point3d, dDeltaAngle As Double, bFlip As Boolean) As Arc
        Dim ptCenterArc, ptEnd, ptHalfway As Point3d
        Dim dEndDirection, dStartDirection As Double

        Dim vector3 As New Vector3d(dDist, 0.0, 0.0)
        vector3 = vector3.RotateBy(dDir, Vector3d.ZAxis)
        ptEnd = lastPoint + vector3
        ptHalfway = lastPoint + vector3 * 0.5

        Dim YVec As Double = Math.Sqrt((dRad ^ 2) - (lastPoint.GetVectorTo(ptHalfway).LengthSqrd))
        vector3 = New Vector3d(YVec, 0, 0)
        vector3 = vector3.RotateBy(dDir, Vector3d.ZAxis)
        vector3 = vector3.RotateBy(Math.PI / 2, Vector3d.ZAxis)

        Dim bArcCenterRight As Boolean = centerPtOnRigthSide(dDeltaAngle, bFlip)
        If bArcCenterRight Then
            ptCenterArc = ptHalfway - vector3
        Else
            ptCenterArc = ptHalfway + vector3
        End If

        dStartDirection = Util.PlanarAngleFrom3DPoints(ptCenterArc, lastPoint)
        dEndDirection = Util.PlanarAngleFrom3DPoints(ptCenterArc, ptEnd)
        ' Swapping makes the counterclockwise sweep cover the intended part of the circle. Delta
        ' 0.5 puts the centre right and is under π, so the ends swap; delta −0.5 puts it left and
        ' keeps them; delta 4 puts it left but exceeds π, so they swap.
        If (Math.Abs(dDeltaAngle) > Math.PI) <> bArcCenterRight Then
            Util.swap(dStartDirection, dEndDirection)
        End If
        Return New Arc(ptCenterArc, dRad, dStartDirection, dEndDirection)
    End Function

    ''' <summary>
    ''' True for deltas from 0 to π inclusive and at or below −π, false between −π and 0 and above
    ''' π; flip inverts the result. Delta 0 gives true.
    ''' </summary>
    Private Shared Function centerPtOnRigthSide(deltaAngle As Double, flip As Boolean) As Boolean
        Dim bRes As Boolean = True
        If deltaAngle < 0 AndAlso deltaAngle > -Math.PI Then
            bRes = False
        ElseIf deltaAngle > Math.PI Then
            bRes = False
        End If
        If flip Then
            bRes = Not bRes
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' A numeric distance wins: with both "12.5" and "30" present the arc is by chord. Only a
    ''' non-empty delta without a numeric distance makes it radial.
    ''' </summary>
    Private Shared Function resolveArcType(sDistance As String, sDeltaAngle As String) As BelretecCOGOPalette.Data.ArcDefinitionType
        If IsNumeric(sDistance) Then
            Return BelretecCOGOPalette.Data.ArcDefinitionType.eByChord
        ElseIf sDeltaAngle <> "" Then
            Return BelretecCOGOPalette.Data.ArcDefinitionType.eByRadial
        Else
            Return BelretecCOGOPalette.Data.ArcDefinitionType.eUnknown
        End If
    End Function

    ''' <summary>
    ''' Gives an absolute direction using the same course-angle and deflection rules as ProcessLine,
    ''' or NaN when the text does not parse, which callers use to stop.
    ''' </summary>
    Private Shared Function getDirectionFromString(sDirection As String, dLastAngle As Double) As Double
        Dim dDirection As Double
        Dim eAngleType As AngleType
        If Not Util.GetAngleFromString(sDirection, dDirection, eAngleType) Then
            Return Double.NaN
        End If
        If eAngleType = AngleType.eCourseAngle Then
            dDirection = dLastAngle + Math.PI - dDirection
        ElseIf eAngleType = AngleType.eDeflectionAngle Then
            dDirection = dLastAngle + dDirection
        End If
        Return dDirection
    End Function
End Class

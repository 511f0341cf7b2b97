Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' Data for one traverse row. A new row starts as a line with bearing "N" and distance 100.
''' </summary>
Public Class DataRow
    Public sSide As String = "Line"
    Public sAngleString As String = "N"
    Public dAngle As Double
    Public eAngleType As AngleType = AngleType.eBearing
    Public sDistanceString As String = "100"
    Public dDistance As Double = 100
    Public dLength As Double = 0
    Public dRadius As Double = 0
    Public dDeltaAngle As Double = 0
    ' dLength, dRadius and dDeltaAngle are only used for and by the curve data row 

    ' Left from the line's original start point to its end point in either UCS/cogo coordinates
    Public lastPoint As Point3d  ' lastPoint = LineEndPoint
    ' in radians:
    Public lastAngle As Double
End Class

Public Class CommandLine
    ''' <summary>
    ''' Set to Side.eLeft while a line is being input and Side.eRight while a curve is.
    ''' </summary>
    Public Shared g_lastSide As Integer
    ''' <summary>
    ''' provide DataRow with below param set after this method runs
    ''' sAngleString
    ''' dAngle ?
    ''' eAngleType ?
    ''' sDistanceString
    ''' dDistance
    ''' lastPoint
    ''' lastAngle ?
    ''' </summary>
    ''' <param name="datarow"></param>
    ''' <returns>
    ''' sAngleString
    ''' sDistanceString
    ''' lastPoint
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function InputLine(ByRef datarow As DataRow) As Boolean
        ' Every prompt here needs an active document. With no drawing open, acDoc is Nothing.
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor
        g_lastSide = CInt(Side.eLeft)

        ' Since lastPoint is the LineEndPoint and that same point is the previous LineStartPoint, the angle and
        ' distance won't change even if the set of line data or curve data was edited beforehand. The 
        ' exeption situation is for the first cogo line added to the drawing.
        Dim ptLast As Point3d = datarow.lastPoint

        Dim ptOpt As New PromptPointOptions(vbCr + My.Resources.AECCCGP_STR_PICK_LINE_POINT)
        ' The pick is measured from the row's last point, and the rubber band is drawn from it.
        ptOpt.BasePoint = datarow.lastPoint
        ptOpt.UseBasePoint = True

        ptOpt.Keywords.Add(CommandLine.KeywordsCurve)
        ptOpt.Keywords.Add(CommandLine.KeywordsAngleDistance)
        ptOpt.Keywords.Add(CommandLine.KeywordsReference)
        ptOpt.AppendKeywordsToMessage = True
        ' Pressing Enter returns PromptStatus.None, which ends with False and leaves the row
        ' unchanged.
        ptOpt.AllowNone = True

        Dim ptRes As PromptPointResult
        ptRes = acEd.GetPoint(ptOpt)
        If ptRes.Status = PromptStatus.Keyword Then
            Select Case ptRes.StringResult
                ' The keyword handlers get the same row and return their own result.
                Case CommandLine.KeywordsCurve
                    Return CommandLine.InputCurve(datarow)
                Case CommandLine.KeywordsAngleDistance
                    Return CommandLine.InputLineAngleDistance(datarow)
                Case CommandLine.KeywordsReference
                Case Else
                    Return False
            End Select
        Else
            If ptRes.Status = PromptStatus.OK Then
                ' get direction and distance in 2d world coordinate
                Dim dir As Double
                Dim dist As Double
                ' Direction and length are taken in 2d world coordinates, so the picked Z is
                ' ignored.
                Util.GetDirectionAndLength2d(ptLast, ptRes.Value, dir, dist)
                ' convert direction to a bearing
                datarow.sAngleString = Util.AngleToBearing(dir, 3)
                datarow.dDistance = dist
                datarow.sDistanceString = dist.ToString()
                ' The picked point becomes the start of the next line, so successive picks chain.
                datarow.lastPoint = ptRes.Value
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Select Case compares StringResult against these constants, so the added keywords must be
    ''' exactly these strings.
    ''' </summary>
    Const KeywordsBearing = "Bearing"
    Const KeywordsAngle = "Angle"
    Const KeywordsDeflection = "Deflection"
    Const KeywordsAngleDistance = "AngleDistance"
    Const KeywordsReference = "Reference"
    Const KeywordsCurve = "Curve"
    Const KeywordsLines = "Line"

    Friend Enum CommandJigType
        eLineBearingDistance = 0
        eLineAngleDistance = 1
        eLineDeflectionDistance = 2
        eLineReferenceAngleDistance = 3
        eLineToPoint = 4
        eLineXY = 6
        eArc = 100
    End Enum

    ''' <summary>
    ''' Prompts for an angle in the row's current angle type, then for a distance from the last
    ''' point.
    ''' </summary>
    Private Shared Function InputLineAngleDistance(datarow As DataRow) As Boolean
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor
        g_lastSide = CInt(Side.eLeft)

        Dim ptLast As Point3d = datarow.lastPoint
        Dim dLastDir As Double = datarow.lastAngle

        Dim dDir As Double
        Dim pPtAngOpts As PromptAngleOptions
        pPtAngOpts = New PromptAngleOptions(My.Resources.AECCCGP_STR_ANGLE)
        pPtAngOpts.Keywords.Add(CommandLine.KeywordsCurve)
        ' Each angle type other than the current one is offered as a keyword. The current type
        ' sets the message instead. For example, with eBearing the keywords are Curve, Angle and
        ' Deflection.
        If datarow.eAngleType <> AngleType.eBearing Then
            pPtAngOpts.Keywords.Add(CommandLine.KeywordsBearing)
        Else
            pPtAngOpts.Message = My.Resources.AECCCGP_STR_BEARING
        End If
        If datarow.eAngleType <> AngleType.eCourseAngle Then
            pPtAngOpts.Keywords.Add(CommandLine.KeywordsAngle)
        Else
            pPtAngOpts.Message = My.Resources.AECCCGP_STR_TURNED_ANGLE
        End If
        If datarow.eAngleType <> AngleType.eDeflectionAngle Then
            pPtAngOpts.Keywords.Add(CommandLine.KeywordsDeflection)
        Else
            pPtAngOpts.Message = My.Resources.AECCCGP_STR_DEFLECTION_ANGLE
        End If
        pPtAngOpts.BasePoint = ptLast
        pPtAngOpts.UseBasePoint = True
        ' Typed text that is not a plain angle comes back as PromptStatus.Other instead of being
        ' rejected.
        pPtAngOpts.AllowArbitraryInput = True

        Dim ptAng As PromptDoubleResult
        ptAng = acEd.GetAngle(pPtAngOpts)

        Dim angString As String = ""
        If ptAng.Status = PromptStatus.Keyword Then
            Select Case ptAng.StringResult
                Case CommandLine.KeywordsCurve
                ' Curve changes nothing here, so the prompt repeats with the same angle type.
                Case CommandLine.KeywordsBearing
                    datarow.eAngleType = AngleType.eBearing
                Case CommandLine.KeywordsAngle
                    datarow.eAngleType = AngleType.eCourseAngle
                Case CommandLine.KeywordsDeflection
                    datarow.eAngleType = AngleType.eDeflectionAngle
            End Select
            ' The prompt is rebuilt so the message and keywords match the newly chosen angle type.
            Return InputLineAngleDistance(datarow)
        ElseIf ptAng.Status = PromptStatus.Other Then
            ' The text is parsed according to the row's current angle type.
            If Util.GetAngleFromString(ptAng.StringResult, dDir, datarow.eAngleType) Then
                angString = ptAng.StringResult
            End If
        End If
        ' A typed angle text, or an angle value written as a bearing, goes on to the distance.
        If ptAng.Status = PromptStatus.OK OrElse angString <> "" Then
            If ptAng.Status = PromptStatus.OK Then
                dDir = ptAng.Value
                angString = Util.AngleToBearing(dDir, 3)
            End If

            Dim pPtDisOpts As PromptDistanceOptions
            pPtDisOpts = New PromptDistanceOptions(My.Resources.AECCCGP_STR_DISTANCE)
            ' A picked point gives its distance from the last point.
            pPtDisOpts.BasePoint = ptLast
            pPtDisOpts.UseBasePoint = True

            Dim ptDist As PromptDoubleResult
            ptDist = acEd.GetDistance(pPtDisOpts)
            If ptDist.Status <> PromptStatus.Keyword Then
                If ptDist.Status = PromptStatus.OK Then
                    Dim dDist As Double = ptDist.Value
                    datarow.sAngleString = angString
                    datarow.dDistance = dDist
                    datarow.sDistanceString = dDist.ToString
                    ' The line's end point becomes the start of the next line, as a picked point does.
                    ' A typed course or deflection angle turns from the previous direction, as drawn.
                    If ptAng.Status <> PromptStatus.OK AndAlso datarow.eAngleType = AngleType.eCourseAngle Then
                        dDir = dLastDir + Math.PI - dDir
                    ElseIf ptAng.Status <> PromptStatus.OK AndAlso datarow.eAngleType = AngleType.eDeflectionAngle Then
                        dDir = dLastDir + dDir
                    End If
                    datarow.lastPoint = ptLast + New Vector3d(dDist, 0, 0).RotateBy(dDir, Vector3d.ZAxis)
                Else
                    ' Cancel or Enter at the distance prompt returns False without touching the
                    ' row.
                    Return False
                End If
            End If

            Return True
        Else
            Return False
        End If

        Return False
    End Function

    ''' <summary>
    ''' Prompts for a curve point; the Line keyword switches back to line input
    ''' </summary>
    ''' <param name="lineInfo">the data row that line input fills in</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function InputCurve(ByRef lineInfo As DataRow) As Boolean
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor

        Dim ptOpt As New PromptPointOptions(vbCr + My.Resources.AECCCGP_STR_PICK_ARC_POINT)
        ptOpt.BasePoint = lineInfo.lastPoint
        ptOpt.UseBasePoint = True

        ptOpt.Keywords.Add(CommandLine.KeywordsLines)
        ptOpt.AppendKeywordsToMessage = True
        ptOpt.AllowNone = True

        ' Marks curve input. The Line keyword below resets this to Side.eLeft through InputLine.
        g_lastSide = CInt(Side.eRight)
        Dim ptArc As PromptPointResult
        ptArc = acEd.GetPoint(ptOpt)

        If ptArc.Status = PromptStatus.Keyword Then
            Select Case ptArc.StringResult
                ' The same row goes back to line input, so its last point carries over.
                Case CommandLine.KeywordsLines
                    ' assume "from curve to line"
                    Return CommandLine.InputLine(lineInfo)
            End Select
        ElseIf ptArc.Status = PromptStatus.OK Then
            Return True
        Else
            Return False
        End If

        Return False
    End Function

End Class

' Lets the user pick a lightweight or 2D polyline and turns it into traverse input: the first
' vertex becomes the start point and each segment becomes a string array. ImportPolylineData runs
' the prompt, getPolylineFromSelectedDbObject turns the pick into a Polyline, and
' extractTraverseDataFromPoly reads its segments inside the same transaction.
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class ImportGraphics
    ''' <summary>
    ''' Returns False, leaving pt0 and sidesData untouched, when the pick is cancelled or fails.
    ''' </summary>
    Public Shared Function ImportPolylineData(ByRef pt0 As Point2d, ByRef sidesData As Collection) As Boolean
        Dim options As PromptEntityOptions = setUpPromptEntityOptions()

        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim entityResult As PromptEntityResult = ed.GetEntity(options)
        If Not PromptStatus.OK.Equals(entityResult.Status) Then
            Return False
        End If

        ed.WriteMessage(vbCrLf)
        Dim db As Database = doc.Database
        Dim transMgr As TransactionManager = db.TransactionManager
        Using trans As Transaction = transMgr.StartTransaction()
            Dim obj As DBObject = trans.GetObject(entityResult.ObjectId, OpenMode.ForRead)
            Dim poly As Polyline = getPolylineFromSelectedDbObject(obj)

            pt0 = poly.GetPoint2dAt(0)
            sidesData = extractTraverseDataFromPoly(poly)
            ' Only the in-memory copy made for a Polyline2d is disposed; the picked object stays
            ' with the transaction.
            If poly IsNot obj Then poly.Dispose()

            trans.Commit()
        End Using
        Return True
    End Function

    Private Shared Function getPolylineFromSelectedDbObject(ByVal obj As DBObject) As Polyline
        Dim plEntity As Entity = obj
        Dim thePolyline As Polyline = Nothing
        If TypeOf (plEntity) Is Polyline Then
            thePolyline = DirectCast(plEntity, Polyline)
        Else
            ' A Polyline2d is copied into a new in-memory Polyline that is never added to the
            ' drawing; the picked object keeps its id.
            thePolyline = New Polyline()
            thePolyline.ConvertFrom(plEntity, False)
        End If
        Return thePolyline
    End Function

    Private Shared Function setUpPromptEntityOptions() As PromptEntityOptions
        Dim options As New PromptEntityOptions(vbLf + My.Resources.Resources.AECCCGP_STR_SELECT_A_POLYLINE)
        options.SetRejectMessage(vbCrLf & My.Resources.Resources.AECCCGP_STR_PLEASE_SELECT_A_POLYLINE)
        ' Only these two polyline types can be picked, so the selection reaching the conversion is
        ' a Polyline or a Polyline2d.
        options.AddAllowedClass(GetType(Polyline), False)
        options.AddAllowedClass(GetType(Polyline2d), False)

        Return options
    End Function

    Private Shared Function extractTraverseDataFromPoly(ByVal poly As Polyline) As Collection
        Dim sidesData As New Collection()
        ' One entry per segment between consecutive vertices, so a closed polyline's closing
        ' segment is not included. Lines fill slots 0 to 2 with type, bearing and length; arcs
        ' fill slot 0 and slots 3 to 6 with the bearing from start point to center, signed radius,
        ' a literal "0" and the sweep in degrees; other slots stay Nothing.
        For index As Integer = 0 To poly.NumberOfVertices - 2
            Dim data(7) As String
            If poly.GetBulgeAt(index) = 0 Then
                Dim lineSeg = poly.GetLineSegment2dAt(index)
                data(0) = "Line"
                data(1) = Util.AngleToBearing(lineSeg.Direction.Angle, 3)
                data(2) = Util.DistanceToString(lineSeg.Length)
            Else
                Dim arcSeg As CircularArc2d = poly.GetArcSegment2dAt(index)
                Dim arcRadius = arcSeg.Radius
                Dim arcSweep = arcSeg.EndAngle - arcSeg.StartAngle
                Dim info = Util.RadianAngleToDegreeString(arcSweep, 3)
                Dim startPt = arcSeg.StartPoint
                Dim endPt = arcSeg.EndPoint
                Dim centerPt = arcSeg.Center
                If Not arcSeg.IsClockWise Then
                    ' Counterclockwise arcs get a negative radius, as Draw.ProcessArc reads it.
                    arcRadius = -arcRadius
                End If

                Dim chord As New LineSegment2d(startPt, endPt)
                Dim lineToCenter As New LineSegment2d(startPt, centerPt)
                data(0) = "Arc"
                data(3) = Util.AngleToBearing(lineToCenter.Direction.Angle, 3)
                data(4) = Util.DistanceToString(arcRadius)
                data(5) = "0"
                data(6) = info
            End If

            sidesData.Add(data)
        Next

        Return sidesData
    End Function
End Class

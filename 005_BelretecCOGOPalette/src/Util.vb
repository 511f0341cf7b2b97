' Shared helpers for a COGO editing palette in Civil 3D. They parse typed angles, bearings and
' distances into radians and drawing units, and format angles, bearings, points and distances back
' into text. They also prompt the user to pick distances, directions, locations or COGO points,
' and create, move or delete database objects inside transactions. GetAngleFromString and
' GetDistance are the main parsers: both rewrite "point to point" text with
' unifyPointToPointExpression, resolve point names through GetLocation, and fall back to DMS or an
' expression evaluator. The public letter fields and the HasUnresolvedPoint flag are shared state
' read and set across these methods.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text.RegularExpressions

Partial Friend Class Util
    ''' <summary>
    ''' XY plane through the origin, used wherever a 3D point or vector is projected to 2D
    ''' (convertTo2dXY, point2dTo3d, bearing picks) or a plan angle is measured.
    ''' </summary>
    Public Shared ReadOnly xyz As New Plane(New Point3d(0, 0, 0), Vector3d.ZAxis)
    ''' <summary>
    ''' Backing field for HasUnresolvedPoint; within Util it is only ever set to True, in
    ''' GetCogoPoint when the drawing holds no COGO points.
    ''' </summary>
    Private Shared _HasUnresolvedPoint As Boolean = False
    ''' <summary>
    ''' Direction letters that GetAngleFromString accepts in addition to the literal N, S, E, W, L,
    ''' R and U; they are public and writable, and the parser tests both the literal letter and
    ''' whatever value the field holds.
    ''' </summary>
    Public Shared sLN As String = "N"
    Public Shared sLS As String = "S"
    Public Shared sLE As String = "E"
    Public Shared sLW As String = "W"
    Public Shared sLL As String = "L"
    Public Shared sLR As String = "R"
    Public Shared sLU As String = "U"

    Public Shared Property HasUnresolvedPoint() As Boolean
        Get
            Return _HasUnresolvedPoint
        End Get
        Set(ByVal value As Boolean)
            _HasUnresolvedPoint = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a numeric format string with iPrecision zeros after the decimal point: 3 gives
    ''' "0.000", while 0 or any negative value gives just "0".
    ''' </summary>
    Public Shared Function setPrecision(ByVal iPrecision As Int32) As String
        Dim i As Int32
        Dim sOut As String
        sOut = "0"
        If iPrecision > 0 Then
            sOut &= "."
            For i = 1 To iPrecision
                sOut &= "0"
            Next
        End If
        Return sOut
    End Function

    ''' <summary>
    ''' Parses palette angle text into radians in dblDegrees and reports its kind in eAngle; returns
    ''' False on empty or unparsable text and on a U prefix. Bearings come out in the math
    ''' convention (0 = east, counter-clockwise): "N 45 00 00 E" gives π/2 − π/4 = π/4, and a bare
    ''' "N" gives π/2.
    ''' </summary>
    Public Shared Function GetAngleFromString(ByVal strDegrees As String, _
                                                  ByRef dblDegrees As Double, _
                                                  Optional ByRef eAngle As AngleType = AngleType.eBearing) As Boolean
        ' "strDegrees" can be any of these formats:
        ' Bearing:
        ' N 45d15'15" W, N = North; W = West
        ' N 45°15'15" W, °,',"
        '
        ' Degree:
        ' dblDegrees = 345d25'15"
        ' dblDegrees = 345°25'15"
        ' dblDegrees = 345.42583 ///decimal degree
        If String.IsNullOrEmpty(strDegrees) Then
            ' Empty input returns before eAngle is assigned, so the caller's value is left as
            ' passed.
            Return False
        End If
        ' eAngle starts as bearing and changes only when the text turns out to be a plain number
        ' or carries an L or R prefix.
        eAngle = AngleType.eBearing
        'Decimal degrees is default angle format in AutoCAD
        If Char.IsLetter(strDegrees(0)) Then
            ' Text starting with a letter is first tried as a surveyor bearing by the library
            ' parser; if that throws, parsing continues with the manual rules below instead of
            ' failing.
            Try
                dblDegrees = GetAngleFromBearing(strDegrees)
                Return True
            Catch
                'not bearing format
            End Try
        End If
        Try
            ' Upper-casing here lets the later Like patterns, the "TO" split and the
            ' direction-letter comparisons match lowercase input.
            strDegrees = strDegrees.Trim().ToUpper()
            'L44.325 is course angle (negative direction), L 15 15 32 is DMS angle
            If IsNumeric(strDegrees) Then
                ' A plain number such as "44.325" is a course angle and goes straight to DMS,
                ' which reads it according to the drawing's angle unit and direction format.
                eAngle = AngleType.eCourseAngle
                Return DMS(strDegrees, dblDegrees)
            ElseIf (IsNumeric(strDegrees.Replace(" ", ""))) Then
                ' Space-separated numbers such as "15 15 32" are also course angles, but they
                ' continue through the DMS text handling below.
                eAngle = AngleType.eCourseAngle
            End If

            If strDegrees Like "U*" OrElse strDegrees Like sLU & "*" Then
                Return False
            End If
            If strDegrees Like "L*" Then
                ' L marks a left deflection: the letter is removed and the value stays positive.
                ' Replace removes every L in the text, not only the first.
                strDegrees = strDegrees.Replace("L", "")
                eAngle = AngleType.eDeflectionAngle
            ElseIf strDegrees Like sLL & "*" Then
                strDegrees = strDegrees.Replace(BelretecCOGOPalette.Util.sLL, "")
                eAngle = AngleType.eDeflectionAngle
            ElseIf strDegrees Like "R*" Then
                ' R marks a right deflection: the letter becomes a minus sign and "- " is
                ' collapsed, so "R 15 30 00" becomes "-15 30 00" for DMS.
                strDegrees = strDegrees.Replace("R", "-")
                strDegrees = strDegrees.Replace("- ", "-")
                eAngle = AngleType.eDeflectionAngle
            ElseIf strDegrees Like BelretecCOGOPalette.Util.sLR & "*" Then
                ' The configurable right-deflection letter gets the same minus-sign treatment as a
                ' literal R.
                strDegrees = strDegrees.Replace(BelretecCOGOPalette.Util.sLR, "-")
                eAngle = AngleType.eDeflectionAngle
            End If

            ' A bare direction letter maps straight to an axis angle: N = π/2, E = 0, S = −π/2, W
            ' = π.
            If strDegrees = "N" OrElse strDegrees = BelretecCOGOPalette.Util.sLN Then 'Angle = 90 degree
                dblDegrees = Math.PI / 2
                Return True
            ElseIf strDegrees = "E" OrElse strDegrees = BelretecCOGOPalette.Util.sLE Then
                dblDegrees = 0
                Return True
            ElseIf strDegrees = "S" OrElse strDegrees = BelretecCOGOPalette.Util.sLS Then
                dblDegrees = -Math.PI / 2
                Return True
            ElseIf strDegrees = "W" OrElse strDegrees = BelretecCOGOPalette.Util.sLW Then
                dblDegrees = Math.PI
                Return True
            End If

            ' Rewrites "12 ... 15" or "12 to 15" as "12TO15", so the split below sees one joined
            ' token.
            strDegrees = unifyPointToPointExpression(strDegrees)
            ' Point to point format excpected: "N 86 30 20 E to N 67 30 50 W"
            'just check the to....one
            If strDegrees Like "*TO*" Then
                ' Splits on "TO" and drops empty pieces; only the first and the last piece are
                ' used, so in "A TO B TO C" the ends are A and C.
                Dim toArray() As String = strDegrees.Split(New String() {"TO"}, StringSplitOptions.RemoveEmptyEntries)
                If toArray.Length >= 2 Then
                    Dim sBeforeTo As String = ""
                    Dim sAfterTo As String = ""
                    Dim sToPoint As String
                    Dim sFromPoint As String

                    sBeforeTo = toArray(0)
                    ' Walks back from the end of the left piece while characters are digits, so
                    ' the from-point is the trailing digit run: in "(X+12" it is "12". With no
                    ' trailing digits it is empty.
                    Dim k As Int32 = sBeforeTo.Length - 1
                    While (k >= 0) AndAlso IsNumeric(sBeforeTo(k))
                        k -= 1
                    End While
                    sFromPoint = Microsoft.VisualBasic.Right(sBeforeTo, sBeforeTo.Length - k - 1)

                    sAfterTo = toArray(toArray.Length - 1)
                    ' Likewise the to-point is the leading digit run of the last piece: "15)*2"
                    ' gives "15".
                    k = 0
                    While (k < sAfterTo.Length) AndAlso IsNumeric(sAfterTo(k))
                        k += 1
                    End While
                    sToPoint = Microsoft.VisualBasic.Left(sAfterTo, k)

                    Dim pt1 As New Point3d(), pt2 As New Point3d()
                    ' Both names are resolved to coordinates with GetLocation; the expression is
                    ' evaluated only when both succeed.
                    Dim bPt1 As Boolean = GetLocation(sFromPoint, pt1)
                    Dim bPt2 As Boolean = GetLocation(sToPoint, pt2)
                    If bPt1 Then
                        If bPt2 Then
                            ' The "12TO15" text is replaced by the plan angle of the vector from
                            ' the first point to the second, measured on the XY plane. The rest of
                            ' the expression is kept, so "12TO15+0.1" becomes, e.g., "1.2+0.1".
                            ' The result is already in radians and skips the bearing adjustment
                            ' below.
                            Dim sName As String = strDegrees.Replace(sFromPoint & "TO" & sToPoint, (pt1.GetVectorTo(pt2).AngleOnPlane(BelretecCOGOPalette.Util.xyz)).ToString())
                            If Not (sName Like "(*)") Then
                                sName = "(" & sName & ")"
                            End If
                            ' Wrapping in parentheses above means the evaluator always receives
                            ' one bracketed expression; its value becomes the angle directly.
                            dblDegrees = (New FloatMathApp).EvalNumExpr(sName, 0, 0)
                            Return True
                        End If
                    End If
                    ' An unresolved point returns False at once; the text is not retried as DMS.
                    Return False
                End If
            End If
            'handle DMS format
            strDegrees = strDegrees.Replace("°", " ")
            strDegrees = strDegrees.Replace("""", " ")
            strDegrees = strDegrees.Replace("'", " ")
            ' Two passes collapse runs of up to four spaces into one.
            strDegrees = strDegrees.Replace("  ", " ")
            strDegrees = strDegrees.Replace("  ", " ")
            'convert to decimal degree from ddd mm ss 
            Dim iBearingOrientation As Int32 = 0
            ' Only the first and last characters are examined, so "N 45 15 15 E" yields N and E
            ' whatever lies between.
            Dim sLeft As String = Microsoft.VisualBasic.Left(strDegrees, 1)
            Dim sRight As String = Microsoft.VisualBasic.Right(strDegrees, 1)
            If sLeft = "N" OrElse sLeft = BelretecCOGOPalette.Util.sLN Then
                If sRight = "E" OrElse sRight = BelretecCOGOPalette.Util.sLE Then
                    iBearingOrientation = 1
                    GoTo Continuing
                End If
            End If
            If sLeft = "S" OrElse sLeft = BelretecCOGOPalette.Util.sLS Then
                If sRight = "E" OrElse sRight = BelretecCOGOPalette.Util.sLE Then
                    iBearingOrientation = 2
                    GoTo Continuing
                End If
            End If
            If sLeft = "S" OrElse sLeft = BelretecCOGOPalette.Util.sLS Then
                If sRight = "W" OrElse sRight = BelretecCOGOPalette.Util.sLW Then
                    iBearingOrientation = 3
                    GoTo Continuing
                End If
            End If
            If sLeft = "N" OrElse sLeft = BelretecCOGOPalette.Util.sLN Then
                If sRight = "W" OrElse sRight = BelretecCOGOPalette.Util.sLW Then
                    iBearingOrientation = 4
                    GoTo Continuing
                End If
            End If
            If sLeft = "N" OrElse sLeft = BelretecCOGOPalette.Util.sLN Then
                iBearingOrientation = 5
            ElseIf sLeft = "S" OrElse sLeft = BelretecCOGOPalette.Util.sLS Then
                iBearingOrientation = 6
            End If
Continuing:
            If iBearingOrientation > 0 AndAlso iBearingOrientation < 5 Then
                ' Codes 1 to 4 drop both the leading and the trailing letter, while codes 5 and 6
                ' drop only the leading one: "N 45 15 15 E" becomes "45 15 15".
                strDegrees = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Mid(strDegrees, 2, Len(strDegrees) - 2))
            ElseIf iBearingOrientation > 4 Then
                strDegrees = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Mid(strDegrees, 2, Len(strDegrees) - 1))
            End If

            ' A digit followed by ".." at the start overrides the orientation: "2..45 15 15" sets
            ' code 2 (S…E) and leaves "45 15 15". A non-digit there throws, which ends in the
            ' error message below.
            If Mid(strDegrees, 2, 2) = ".." Then
                iBearingOrientation = CInt(Microsoft.VisualBasic.Left(strDegrees, 1))
                strDegrees = Microsoft.VisualBasic.Right(strDegrees, Len(strDegrees) - 3)
            End If

            ' DMS converts the remaining text to radians; for a bearing this is the quadrant angle
            ' off the north or south axis.
            If Not DMS(strDegrees, dblDegrees) Then
                Return False
            End If

            ' Worked values for 30°, which is π/6: code 1 gives π/2 − π/6 = π/3; code 2 gives 3π/2
            ' + π/6 = 5π/3; code 3 gives 3π/2 − π/6 = 4π/3; code 4 gives π/2 + π/6 = 2π/3. Code 0
            ' leaves the DMS value unchanged.
            Select Case iBearingOrientation
                Case 1, 5 'N...E or N
                    dblDegrees = Math.PI / 2 - dblDegrees
                Case 2 'S...E
                    dblDegrees = Math.PI / 2 * 3 + dblDegrees
                Case 3 'S...W
                    dblDegrees = Math.PI / 2 * 3 - dblDegrees
                Case 4 'N...W
                    dblDegrees = Math.PI / 2 + dblDegrees
                Case 6 'S...
                    dblDegrees = Math.PI / 2 * 3 - dblDegrees
            End Select
            Return True
        Catch
            ' Any exception in the manual parse shows a message box and returns False.
            PrintError(My.Resources.Resources.AECCCGP_STR_ERROR_ANGLE_FROM_STRING)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Parses through GetAngleFromString and, when the trimmed text starts with "-", subtracts a
    ''' full turn (2π) from the result. Null text already fails inside GetAngleFromString, so Trim
    ''' is never reached on it.
    ''' </summary>
    Public Shared Function GetDeltaAngleFromString(ByVal strAngle As String, ByRef dAngle As Double) As Boolean
        GetDeltaAngleFromString = GetAngleFromString(strAngle, dAngle)
        If GetDeltaAngleFromString Then
            If strAngle.Trim.StartsWith("-") Then
                dAngle -= (2 * Math.PI)
            End If
        End If
        Return GetDeltaAngleFromString
    End Function
    ''' <summary>
    ''' Formats radians as DMS text with the Civil converter, passing indx as its precision. "d"
    ''' becomes "°", and single-digit minute or second fields get a leading zero: "45d5'3"" becomes
    ''' "45°05'03"". Any exception, and an empty converter result, yield "".
    ''' </summary>
    Public Shared Function RadianAngleToDegreeString(ByVal dRadians As Double, ByVal indx As Integer) As String
        Try
            Dim sDeg As String
            sDeg = Converter.AngleToString(dRadians, AngularUnitFormat.DegreesMinutesSeconds, indx)
            If String.IsNullOrEmpty(sDeg) Then
                Return ""
            End If
            sDeg = sDeg.Replace("d", "°")
            If sDeg Like "*°#'*" Then
                sDeg = sDeg.Replace("°", "°0")
            End If
            ' Seconds are padded when one digit stands before either the decimal point or the
            ' closing quote, so "3.5" becomes "03.5" and "3" becomes "03".
            If sDeg Like "*'#.*" Or sDeg Like "*'#""*" Then
                sDeg = sDeg.Replace("'", "'0")
            End If
            Return sDeg
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Formats the magnitude and puts "-" in front for negative input, so the sign never passes
    ''' through the converter.
    ''' </summary>
    Public Shared Function RadianDeltaAngleToDegreeString(ByVal dAngle As Double, ByVal indx As Integer) As String
        Dim stRet As String
        stRet = RadianAngleToDegreeString(Math.Abs(dAngle), indx)
        If dAngle < 0.0 Then
            stRet = "-" & stRet
        End If
        Return stRet
    End Function
    ''' <summary>
    ''' Formats a math angle as surveyor bearing text with the converter (indx as precision), then
    ''' pads its fields through ClearBearingFormat; any exception yields "".
    ''' </summary>
    Public Shared Function AngleToBearing(ByVal a As Double, ByVal indx As Integer) As String
        Try
            Dim trValue As String
            trValue = Converter.AngleToString(a, AngularUnitFormat.SurveyorUnits, indx)
            trValue = ClearBearingFormat(trValue)
            Return trValue
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Normalises bearing text: "d" becomes "°" and single-digit degree, minute and second fields
    ''' get a leading zero. Example: "N 5d3'7" E" becomes "N 5°03'7" E", then "N 05°03'7" E", then
    ''' "N 05°03'07" E". Two-digit degrees do not match the "? #°*" pattern and stay as they are.
    ''' </summary>
    Public Shared Function ClearBearingFormat(ByVal a As String) As String
        Try
            'trValue 'will return "N 45d15'""
            If String.IsNullOrEmpty(a) Then
                Return ""
            End If
            Dim trValue As String
            trValue = a.Replace("d", "°")
            If trValue Like "*°#'*" Then
                trValue = trValue.Replace("°", "°0")
            End If
            If trValue Like "? #°*" Then
                trValue = Microsoft.VisualBasic.Left(trValue, 2) & "0" & Microsoft.VisualBasic.Mid(trValue, 3)
            End If
            If trValue Like "*'#.*" Or trValue Like "*'#""*" Then
                trValue = trValue.Replace("'", "'0")
            End If
            Return trValue
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Turns "°" back into "d" and parses with the library's surveyor-units format; exceptions
    ''' propagate, and GetAngleFromString takes them to mean "not a bearing".
    ''' </summary>
    Private Shared Function GetAngleFromBearing(ByVal sBearing As String) As Double
        sBearing = sBearing.Replace("°", "d")
        Return Converter.StringToAngle(sBearing, AngularUnitFormat.SurveyorUnits)
    End Function

    ''' <summary>
    ''' Reports whether text looks like spaced degrees-minutes-seconds: a single number, or two or
    ''' three numeric fields, optionally with one leading and one trailing non-digit such as bearing
    ''' letters. "N 45 15 20 E" strips to "45 15 20" and returns True. The result is False whenever
    ''' the drawing's angle unit is grads or radians.
    ''' </summary>
    Public Shared Function IsSpacedDMS(ByVal a As String) As Boolean
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        If (doc.Settings.DrawingSettings.AmbientSettings.Angle.Unit.Value = AngleUnitType.Grad) OrElse (doc.Settings.DrawingSettings.AmbientSettings.Angle.Unit.Value = AngleUnitType.Radian) Then
            Return False
        End If

        Dim trValue As String
        trValue = a.Trim()
        trValue = trValue.Replace("  ", " ")
        trValue = trValue.Replace("  ", " ")

        Dim sLeft As String = Microsoft.VisualBasic.Left(trValue, 1)
        Dim sRight As String = Microsoft.VisualBasic.Right(trValue, 1)
        ' Both ends must be non-numeric for the strip; "N 45 15 20" has no closing letter, keeps
        ' its N, splits into four fields and returns False.
        If Not IsNumeric(sLeft) AndAlso Not IsNumeric(sRight) Then 'strBearing or m/d/y
            trValue = Microsoft.VisualBasic.Mid(trValue, 2, trValue.Length - 2)
            trValue = trValue.Trim()
        End If

        If IsNumeric(trValue) Then
            Return True
        Else
            Dim str() As String = Split(Microsoft.VisualBasic.Trim(trValue), " ")
            If UBound(str) = 2 Then
                Dim val1 As String = str(0).Trim()
                Dim val2 As String = str(1).Trim()
                Dim val3 As String = str(2).Trim()
                If IsNumeric(val1) AndAlso IsNumeric(val2) AndAlso IsNumeric(val3) Then
                    Return True
                End If
            ElseIf UBound(str) = 1 Then
                Dim val1 As String = str(0).Trim()
                Dim val2 As String = str(1).Trim()
                If IsNumeric(val1) AndAlso IsNumeric(val2) Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Looks up a COGO point by name (case-insensitive) or, for numeric text, by point number, and
    ''' returns its location. With no points in the drawing it shows a warning, sets
    ''' HasUnresolvedPoint and returns False. The read-only transaction is committed in Finally
    ''' whether or not a match is found.
    ''' </summary>
    Private Shared Function GetCogoPoint(ByVal name As String, ByRef pt As Point3d) As Boolean
        'get the cogo point form name/number.
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        Dim allIds As ObjectIdCollection = doc.GetAllPointIds()
        If allIds.Count = 0 Then
            MessageBox.Show(My.Resources.Resources.AECCCGP_STR_ERROR_NO_POINTS_IN_DWG, _
                          My.Resources.Resources.AECCCGP_STR_COGO_EDITOR, _
                          MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            BelretecCOGOPalette.Util.HasUnresolvedPoint = True
            Return False
        End If
        Dim acadDoc As Document = Application.DocumentManager.MdiActiveDocument
        Using tr As Transaction = acadDoc.TransactionManager.StartTransaction()
            Try
                Dim pnt As CogoPoint = Nothing
                For Each ptid As ObjectId In allIds
                    pnt = TryCast(tr.GetObject(ptid, OpenMode.ForRead), CogoPoint)
                    ' A name match is tested first. A point with a different name still matches
                    ' when the text is numeric and equals its number, so "12" finds point number
                    ' 12 even if that point has a name.
                    If Not String.IsNullOrEmpty(pnt.PointName) AndAlso UCase(pnt.PointName) = UCase(name) Then
                        Exit For
                    ElseIf IsNumeric(name) AndAlso (pnt.PointNumber = CInt(name)) Then
                        Exit For
                    Else
                        ' Resetting here makes pnt Nothing after a full pass without a match;
                        ' without it the last point scanned would be returned.
                        pnt = Nothing
                    End If
                Next
                If pnt Is Nothing Then
                    Return False
                Else
                    pt = pnt.Location
                    Return True
                End If
            Catch
                ' Any exception during the scan returns False, leaving pt unchanged.
                Return False
            Finally
                tr.Commit()
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Converts text to radians. Spaced text becomes D, M, S fields: a third field longer than two
    ''' digits and without a decimal point gets one after its second digit, so "25 15 301255"
    ''' becomes 25°15'30.1255". Any exception returns False and leaves dDegrees unchanged.
    ''' </summary>
    Public Shared Function DMS(ByVal strDegrees As String, ByRef dDegrees As Double) As Boolean

        Try
            Dim doc As CivilDocument = CivilApplication.ActiveDocument

            Dim strD As String = ""
            Dim MMhh() As String

            If strDegrees Like "* *" Then
                Dim str() As String = Split(Microsoft.VisualBasic.Trim(strDegrees), " ") 'as "23 30 20"
                ' Fields map by count: "25" gives "25d", "25 15" gives "25d15'", three fields give
                ' "25d15'30"". Spaced text is always parsed as degrees-minutes-seconds, whatever
                ' the drawing's angle unit.
                Select Case UBound(str)
                    Case 0 'only Deg like "25"
                        strD &= str(0) & "d"
                    Case 1 'just Deg and Min like "25 15"
                        strD &= str(0) & "d" & str(1) & "'"
                    Case 2 '"25 15 30" or "25 15 30.1255"
                        If Len(str(2)) > 2 AndAlso Not str(2).Contains(".") Then
                            str(2) = Microsoft.VisualBasic.Left(str(2), 2) & "." & Microsoft.VisualBasic.Right(str(2), Len(str(2)) - 2) 'if second has decimal degrees, change it to 25 15 30.1255
                        End If
                        strD &= str(0) & "d" & str(1) & "'" + str(2) & """" '25d15'30"
                End Select
                dDegrees = Converter.StringToAngle(strD, AngularUnitFormat.DegreesMinutesSeconds)
            Else
                ' Without spaces, the drawing's direction format decides the meaning. In the
                ' DDD.MMSS format, the digits after the point are two for minutes, two for seconds
                ' and the rest for fractional seconds: "45.153025" becomes "45d15'30.25"" and
                ' "45.15" becomes "45d15'0"".
                If doc.Settings.DrawingSettings.AmbientSettings.Direction.Format.Value = _
                    AngleFormatType.DecimalDegreeMinuteSecond Then
                    MMhh = Split(strDegrees, ".")
                    strDegrees = MMhh(0) & "d"
                    If UBound(MMhh) > 0 Then
                        Dim sMMhh As String = MMhh(1)
                        If sMMhh.Length >= 2 Then
                            strDegrees = strDegrees & Microsoft.VisualBasic.Left(MMhh(1), 2) & "'"
                        End If
                        If sMMhh.Length >= 4 Then
                            strDegrees = strDegrees & Microsoft.VisualBasic.Mid(sMMhh, 3, 2) & "."
                        End If
                        If sMMhh.Length > 4 Then
                            strDegrees = strDegrees & Microsoft.VisualBasic.Right(sMMhh, sMMhh.Length - 4) & """"
                        Else
                            strDegrees &= "0"""
                        End If
                    End If
                    dDegrees = Converter.StringToAngle(strDegrees, AngularUnitFormat.DegreesMinutesSeconds)
                Else
                    ' In any other format, the plain number is read in the drawing's angle unit:
                    ' gradians, radians, or degrees for every other unit.
                    If doc.Settings.DrawingSettings.AmbientSettings.Angle.Unit.Value = _
                        AngleUnitType.Grad Then
                        dDegrees = Converter.StringToAngle(strDegrees, AngularUnitFormat.Gradians)
                    ElseIf doc.Settings.DrawingSettings.AmbientSettings.Angle.Unit.Value = _
                        AngleUnitType.Radian Then
                        dDegrees = Converter.StringToAngle(strDegrees, AngularUnitFormat.Radians)
                    Else
                        dDegrees = Converter.StringToAngle(strDegrees, AngularUnitFormat.Degrees)
                    End If
                End If
            End If
            Return True
        Catch
            Return False
        End Try

    End Function

    '''''''-------------------------------------------------
    '''''''-- Picks the distance from drawing window
    '''''''-- Outputs: distance
    '''''''-- Returns: true for successful
    '''''''-------------------------------------------------
    Public Shared Function PickDistance(ByRef distance As Double) As Boolean
        ' Prompts for a distance in the active editor, limited to 2D so a two-point pick measures
        ' plan distance; any status other than OK returns False and leaves distance unchanged.
        Dim userPointOptions As New PromptDistanceOptions(vbLf & My.Resources.Resources.AECCCGP_STR_SPECIFY_DISTANCE)
        userPointOptions.Only2d = True

        Dim usrEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim userDis As PromptDoubleResult = usrEd.GetDistance(userPointOptions)
        If userDis.Status = PromptStatus.OK Then
            usrEd.WriteMessage(vbCrLf)
            distance = userDis.Value
            Return True
        Else
            Return False
        End If
    End Function

    '''''''-------------------------------------------------
    '''''''-- Picks the angle from drawing window
    '''''''-- Outputs: the angle
    '''''''-- Returns: true for successful
    '''''''-------------------------------------------------
    Public Shared Function PickAngle(ByRef angle As Double) As Boolean
        Dim userAngleOptions As New PromptAngleOptions(vbLf & My.Resources.Resources.AECCCGP_STR_SPECIFY_DIRECTION)
        Dim usrEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' GetAngle returns the angle in radians; on cancel or any other non-OK status, angle stays
        ' as passed.
        Dim result As PromptDoubleResult = usrEd.GetAngle(userAngleOptions)
        If result.Status = PromptStatus.OK Then
            usrEd.WriteMessage(vbCrLf)
            angle = result.Value
            Return True
        Else
            Return False
        End If
    End Function
    '''''''-------------------------------------------------
    '''''''-- Picks the distance and angle from drawing window
    '''''''-- Inputs: lastPt as Point3d - for base point
    '''''''-- Outputs: the angle and distance
    '''''''-- Returns: true for successful
    '''''''-------------------------------------------------
    Public Shared Function PickBearingAndDistance(ByVal lastPt As Point3d, ByRef dAng As Double, ByRef dDist As Double) As Boolean
        Dim userPointOptions As New PromptPointOptions(vbCrLf & My.Resources.Resources.AECCCGP_STR_PICK_BEARING_DISTANCE)
        ' With a base point set, the cursor rubber-bands from lastPt while the user picks the
        ' second point.
        userPointOptions.BasePoint = lastPt
        userPointOptions.UseBasePoint = True
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim usrEd As Editor = doc.Editor

        Dim usrPt As PromptPointResult = usrEd.GetPoint(userPointOptions)
        If usrPt.Status <> PromptStatus.OK Then
            Return False
        Else
            usrEd.WriteMessage(vbCrLf)
            Dim newPt As Point3d = usrPt.Value
            ' The vector is projected onto the XY plane, so angle and length ignore elevation:
            ' from (0,0,0) to (3,4,10) gives length 5 and angle atan2(4,3) ≈ 0.927 rad. Picking
            ' lastPt itself gives a zero vector and returns False.
            Dim vec2d As Vector2d = lastPt.GetVectorTo(newPt).Convert2d(BelretecCOGOPalette.Util.xyz)
            If vec2d.IsZeroLength Then
                Return False
            Else
                dAng = vec2d.Angle
                dDist = vec2d.Length
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Point selection starts at the coordinate prompt, from which the user can switch to
    ''' COGO-point picking.
    ''' </summary>
    Public Shared Function SelectPoint(ByRef loc As Point3d, ByRef cgPt As Autodesk.Civil.DatabaseServices.CogoPoint, ByRef sName As String) As Boolean
        Return PickLocation(loc, cgPt, sName)
    End Function
    ''' <summary>
    ''' Prompts for a coordinate with a "Cogo" keyword. Choosing the keyword hands over to
    ''' PickPoint, whose "Xyz" keyword hands back, so the user can toggle between the two prompts
    ''' until one succeeds or is cancelled. A picked coordinate sets only loc; cgPt and sName keep
    ''' their incoming values.
    ''' </summary>
    Public Shared Function PickLocation(ByRef loc As Point3d, ByRef cgPt As Autodesk.Civil.DatabaseServices.CogoPoint, ByRef sName As String) As Boolean
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            doc.Window.Focus()
            Dim opt As New PromptPointOptions(vbCrLf & My.Resources.Resources.AECCCGP_STR_SELECT_LOCATION)
            Dim strKeywords As String
            Dim res As PromptPointResult
            opt.Keywords.Add("Cogo")
            strKeywords = opt.Keywords.GetDisplayString(True)
            opt.AppendKeywordsToMessage = True
            res = ed.GetPoint(opt)
            If res.Status = PromptStatus.Keyword Then
                If res.StringResult = "Cogo" Then
                    Return PickPoint(loc, cgPt, sName)
                Else
                    Return False
                End If
            ElseIf res.Status = PromptStatus.OK Then
                ed.WriteMessage(vbCrLf)
                loc = res.Value
            Else
                ' Cancel or any other status writes an error line to the command line and returns
                ' False.
                ed.WriteMessage(vbCr & My.Resources.Resources.AECCCGP_STR_ERROR & vbCr)
                Return False
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
        Return True
    End Function
    ''''''---------------------------------------------------------
    ''''''-- Selects the point from drawing window. The geometry must be cogo and autocad point
    ''''''-- Outputs: the location of the point, the point, and name of the point
    ''''''-- Returns: true for successful
    ''''''---------------------------------------------------------
    Public Shared Function PickPoint(ByRef loc As Point3d, ByRef cgPt As Autodesk.Civil.DatabaseServices.CogoPoint, ByRef sName As String) As Boolean
        Dim res As PromptEntityResult
        Dim opt As PromptEntityOptions
        Dim doc As Document
        Dim ed As Editor
        Try
            doc = Application.DocumentManager.MdiActiveDocument
            ed = doc.Editor
            doc.Window.Focus()
            opt = New PromptEntityOptions(vbCrLf + My.Resources.Resources.AECCCGP_STR_SELECT_COGO_POINT)
            opt.SetRejectMessage(vbCrLf & My.Resources.Resources.AECCCGP_STR_COGO_ONLY)
            ' Only CogoPoint entities are accepted by the prompt; any other entity gets the reject
            ' message and the prompt repeats.
            opt.AddAllowedClass(GetType(CogoPoint), True)
            opt.Keywords.Add("Xyz")
            opt.AppendKeywordsToMessage = True
            res = ed.GetEntity(opt)
            If res.Status = PromptStatus.Keyword Then
                If res.StringResult = "Xyz" Then
                    Return PickLocation(loc, cgPt, sName)
                Else
                    Return False
                End If
            ElseIf res.Status = PromptStatus.OK Then
                ed.WriteMessage(vbCrLf)
                Dim db As Database = doc.Database
                Using Tr As Transaction = db.TransactionManager.StartTransaction()
                    Try
                        cgPt = TryCast(Tr.GetObject(res.ObjectId, OpenMode.ForRead), CogoPoint)
                        loc = cgPt.Location
                        ' A point without a name is identified by its number, so on success sName
                        ' is not empty: an unnamed point number 17 gives "17".
                        If cgPt.PointName = "" Then
                            sName = (cgPt.PointNumber).ToString()
                        Else
                            sName = cgPt.PointName
                        End If
                        Return True
                    Catch
                        Return False
                    Finally
                        ' Commit runs in Finally on both success and failure; the transaction only
                        ' reads the point.
                        Tr.Commit()
                    End Try
                End Using
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Splits text such as "12.5 chains" into value "12.5" and unit "chains". Spaces are removed,
    ''' the leading run of digits, "-" and "." becomes the value, and the rest must be exactly CHAIN
    ''' or CHAINS in any case. "12.5 ft chains" leaves "ftchains" and returns False.
    ''' </summary>
    Public Shared Function GetValueUnitsForChains(ByVal strIn As String, ByRef strValue As String, ByRef strUnit As String) As Boolean
        strIn = strIn.Trim()
        If UCase(strIn) Like "*CHAINS" OrElse UCase(strIn) Like "*CHAIN" Then
            Dim strTotal As String = strIn
            strTotal = strTotal.Replace(" ", "")
            Dim carray() As Char = strTotal.ToCharArray()
            Dim strVal As String = ""
            For Each xx As Char In carray
                If xx <> "0" AndAlso xx <> "1" AndAlso xx <> "2" _
                AndAlso xx <> "3" AndAlso xx <> "4" AndAlso xx <> "5" _
                AndAlso xx <> "6" AndAlso xx <> "7" AndAlso xx <> "8" _
                AndAlso xx <> "9" AndAlso xx <> "-" AndAlso xx <> "." Then
                    Exit For
                End If
                strVal &= xx
            Next
            If IsNumeric(strVal) Then
                strValue = strVal
                strUnit = strTotal.Replace(strVal, "")
                If UCase(strUnit) = "CHAINS" OrElse UCase(strUnit) = "CHAIN" Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Parses distance text into drawing units, trying in turn: a plain number; a number ending in
    ''' "m" or "'", converted from meters or feet; chains at 66 feet each; a "12 to 15"
    ''' point-to-point expression; and finally a general arithmetic expression. Any exception
    ''' returns False.
    ''' </summary>
    Public Shared Function GetDistance(ByVal strCurDistance As String, ByRef dblDistance As Double) As Boolean
        Try
            strCurDistance = strCurDistance.Trim()
            If IsNumeric(strCurDistance) Then
                ' A bare number is taken as already being in drawing units, with no conversion.
                dblDistance = strCurDistance
                Return True
            End If
            'strCurDistance is string including unit
            Dim doc As CivilDocument
            Dim ambientDis As SettingsAmbient
            Dim unitZone As SettingsUnitZone
            ' Only the final character is read as the unit, so "100m" is meters and "328'" is
            ' feet; any other suffix skips this block.
            If UCase(strCurDistance) Like "*M" OrElse strCurDistance Like "*'" Then
                'meter and feet and inch foot.
                Dim dis As String = strCurDistance
                doc = CivilApplication.ActiveDocument
                ambientDis = doc.Settings.DrawingSettings.AmbientSettings
                unitZone = doc.Settings.DrawingSettings.UnitZoneSettings
                Dim xx As Integer = dis.Length
                Dim strUnit As String = dis.Substring(xx - 1)
                Dim rawDis As String = dis.Substring(0, xx - 1)
                If IsNumeric(rawDis) Then
                    Dim dValue As Double = CDbl(rawDis)
                    ' The target is the drawing's ambient distance unit mapped to an AutoCAD
                    ' UnitsValue; "100m" in a foot drawing becomes 100 times the meter-to-foot
                    ' factor.
                    Dim uValue As UnitsValue = GetUnitsValueFromLinearUnitType(ambientDis.Distance.Unit.Value)
                    If UCase(strUnit) = "M" Then
                        Dim iconvertFactor As Double = UnitsConverter.GetConversionFactor(Autodesk.AutoCAD.DatabaseServices.UnitsValue.Meters, uValue)
                        ' In a foot drawing whose unit zone uses US survey feet, a fixed factor
                        ' replaces the library's meter-to-foot factor.
                        If unitZone.ImperialToMetricConversion = ImperialToMetricConversionType.UsSurveyFoot AndAlso uValue = UnitsValue.Feet Then
                            iconvertFactor = 3.2808333333333333
                        End If
                        ' Meter input is returned unrounded, unlike foot and chain input, which is
                        ' rounded to three decimals.
                        dblDistance = dValue * iconvertFactor
                        Return True
                    ElseIf strUnit = "'" Then
                        Dim iconvertFactor As Double = UnitsConverter.GetConversionFactor(Autodesk.AutoCAD.DatabaseServices.UnitsValue.Feet, uValue)
                        ' The mirror case: a fixed factor replaces the library's foot-to-meter
                        ' factor for a meter drawing in US survey feet.
                        If unitZone.ImperialToMetricConversion = ImperialToMetricConversionType.UsSurveyFoot AndAlso uValue = UnitsValue.Meters Then
                            iconvertFactor = 0.3048006096012192
                        End If
                        Dim R1 As Double = dValue * iconvertFactor
                        'Here, We try to conver any units to internal units, display the units according to Format Units in 3 digits
                        dblDistance = Math.Round(R1, 3)
                        Return True
                    End If
                End If
            End If
            If UCase(strCurDistance) Like "*CHAINS" OrElse UCase(strCurDistance) Like "*CHAIN" Then
                Dim strTotal As String = strCurDistance
                doc = CivilApplication.ActiveDocument
                ambientDis = doc.Settings.DrawingSettings.AmbientSettings
                unitZone = doc.Settings.DrawingSettings.UnitZoneSettings
                Dim strVal As String = ""
                Dim strUnit As String = ""
                ' The chain text is split again and checked by GetValueUnitsForChains; anything
                ' other than a number plus CHAIN or CHAINS returns False.
                If Not GetValueUnitsForChains(strTotal, strVal, strUnit) Then
                    Return False
                End If
                Dim m As Double = CDbl(strVal)
                Dim uValue As UnitsValue = GetUnitsValueFromLinearUnitType(ambientDis.Distance.Unit.Value)
                ' One chain is 66 feet, so the foot-to-target factor is multiplied by 66: 2 chains
                ' in a foot drawing gives 132.000. For a meter drawing in US survey feet, a fixed
                ' per-chain factor replaces it.
                Dim factor As Double = UnitsConverter.GetConversionFactor(Autodesk.AutoCAD.DatabaseServices.UnitsValue.Feet, uValue) * 66.0
                If unitZone.ImperialToMetricConversion = ImperialToMetricConversionType.UsSurveyFoot AndAlso uValue = UnitsValue.Meters Then
                    factor = 20.116840233680467
                End If
                Dim R As Double = m * factor
                'Here, We try to conver any units to internal units, display the units according to Format Units in 3 digits
                dblDistance = Math.Round(R, 3)
                Return True
            End If
            ' The same rewrite as in the angle parser: "12 ... 15" or "12 to 15" becomes "12TO15".
            strCurDistance = unifyPointToPointExpression(strCurDistance)
            ' Point to point format excpected: "N 86 30 20 E to 30 10'"
            If strCurDistance Like "*TO*" Then
                Dim toArray() As String = strCurDistance.Split(New String() {"TO"}, StringSplitOptions.RemoveEmptyEntries)
                If toArray.Length < 2 Then
                    GoTo _False_
                End If

                Dim sBeforeTo As String = ""
                Dim sAfterTo As String = ""
                Dim sToPoint As String
                Dim sFromPoint As String

                ' As in GetAngleFromString, the from-point is the trailing digit run of the first
                ' piece and the to-point is the leading digit run of the last piece.
                sBeforeTo = toArray(0)
                Dim k As Int32 = sBeforeTo.Length - 1
                While (k >= 0) AndAlso IsNumeric(sBeforeTo(k))
                    k -= 1
                End While
                sFromPoint = Microsoft.VisualBasic.Right(sBeforeTo, sBeforeTo.Length - k - 1)

                sAfterTo = toArray(toArray.Length - 1)
                k = 0
                While (k < sAfterTo.Length) AndAlso IsNumeric(sAfterTo(k))
                    k += 1
                End While
                sToPoint = Microsoft.VisualBasic.Left(sAfterTo, k)

                Dim pt1 As New Point3d(), pt2 As New Point3d()
                Dim bPt1 As Boolean = GetLocation(sFromPoint, pt1)
                Dim bPt2 As Boolean = GetLocation(sToPoint, pt2)
                If bPt1 Then
                    If bPt2 Then
                        ' Both points are flattened onto XY, so the substituted value is the plan
                        ' distance: (0,0,0) to (3,4,9) gives 5. The surrounding expression is kept
                        ' and evaluated.
                        Dim p1 As Point2d = pt1.Convert2d(BelretecCOGOPalette.Util.xyz)
                        Dim p2 As Point2d = pt2.Convert2d(BelretecCOGOPalette.Util.xyz)
                        Dim sName As String = strCurDistance.Replace(sFromPoint & "TO" & sToPoint, (p1.GetDistanceTo(p2)).ToString())
                        If Not (sName Like "(*)") Then
                            sName = "(" & sName & ")"
                        End If
                        dblDistance = (New FloatMathApp).EvalNumExpr(sName, 0, 0)
                        Return True
                    End If
                End If
                GoTo _False_
            Else
                ' Any other text is wrapped in parentheses and handed to the expression evaluator,
                ' so "10+5" and "(2*3.5)" both work; an evaluator exception lands in the Catch and
                ' returns False.
                If Not (strCurDistance Like "(*)") Then
                    strCurDistance = "(" & strCurDistance & ")"
                End If
                dblDistance = (New FloatMathApp).EvalNumExpr(strCurDistance, 0, 0)
                Return True
            End If
_False_:
            Return False

        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of the named layer, adding a new layer record with default properties when it
    ''' is absent. The layer table is opened for write either way, and the transaction commits in
    ''' both cases. Any exception returns a null ObjectId.
    ''' </summary>
    Public Shared Function SetLayer(ByVal sLayer As String) As ObjectId
        Dim objout As New ObjectId
        Try
            Dim docMng As DocumentCollection = Application.DocumentManager
            Dim ed As Editor = docMng.MdiActiveDocument.Editor
            Dim db As Database = docMng.MdiActiveDocument.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim lt = TryCast(tr.GetObject(db.LayerTableId, OpenMode.ForWrite, False), LayerTable)

                Dim oids As New ObjectIdCollection()
                ' Has guards the indexer, so a missing name yields ObjectId.Null; that fails
                ' IsValid and triggers creation.
                Dim oid As ObjectId = If(lt.Has(sLayer), lt(sLayer), ObjectId.Null)

                If Not oid.IsValid Then
                    Dim ltr As New LayerTableRecord()
                    ltr.Name = sLayer
                    oid = lt.Add(ltr)
                    tr.AddNewlyCreatedDBObject(ltr, True)
                End If
                tr.Commit()

                Return oid
            End Using
        Catch
        End Try
        Return objout
    End Function

    ''' <summary>
    ''' Maps a Civil linear unit type to the AutoCAD UnitsValue that UnitsConverter expects; any
    ''' type not listed falls back to feet.
    ''' </summary>
    Public Shared Function GetUnitsValueFromLinearUnitType(ByVal uFrom As LinearUnitType) As UnitsValue
        Dim toReturn As UnitsValue = UnitsValue.Feet
        Select Case uFrom
            Case LinearUnitType.Centimeter
                toReturn = UnitsValue.Centimeters
            Case LinearUnitType.Decimeter
                toReturn = UnitsValue.Decimeters
            Case LinearUnitType.Foot
                toReturn = UnitsValue.Feet
            Case LinearUnitType.Inch
                toReturn = UnitsValue.Inches
            Case LinearUnitType.Kilometer
                toReturn = UnitsValue.Kilometers
            Case LinearUnitType.Meter
                toReturn = UnitsValue.Meters
            Case LinearUnitType.Mile
                toReturn = UnitsValue.Miles
            Case LinearUnitType.Millimeter
                toReturn = UnitsValue.Millimeters
            Case LinearUnitType.Yard
                toReturn = UnitsValue.Yards
        End Select
        Return toReturn
    End Function

    ''' <summary>
    ''' Drops Z from both points, then returns the math-convention angle from +X and the plan
    ''' length: (0,0) to (0,2) gives π/2 and 2.
    ''' </summary>
    Public Shared Sub GetDirectionAndLength2d(ByVal pt1 As Point3d, _
                                              ByVal pt2 As Point3d, _
                                              ByRef dAng As Double, _
                                              ByRef dDist As Double _
                                              )
        Dim pt2d1 As New Point2d(pt1.X, pt1.Y)
        Dim pt2d2 As New Point2d(pt2.X, pt2.Y)
        Dim vec2d As Vector2d = pt2d1.GetVectorTo(pt2d2)
        dAng = vec2d.Angle
        dDist = vec2d.Length
    End Sub

    ''' <summary>
    ''' Plan angle from pt1 to pt2 after projecting both points onto the shared XY plane.
    ''' </summary>
    Public Shared Function PlanarAngleFrom3DPoints(ByVal pt1 As Point3d, _
                                                      ByVal pt2 As Point3d _
                                                      ) As Double
        Dim p1 As Point2d = convertTo2dXY(pt1)
        Dim p2 As Point2d = convertTo2dXY(pt2)
        Return p1.GetVectorTo(p2).Angle

    End Function

    ' Description: Uses MessageBox to display the passed string
    ' Parameters: 1
    ' 1-string to be displayed
    Public Shared Sub PrintError(ByVal err As String)
        MessageBox.Show(err)
    End Sub

    ' Description: Gets the document lock. Opens and closes an autocad transaction
    ' 1-entity to be added to transaction
    Public Shared Sub CommitEnt(ByVal ent As Object)
        Dim blkId As Object
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        blkId = db.BlockTableId
        ' The document lock is taken before the transaction starts and is released last in
        ' Finally, after the transaction has been disposed.
        Dim lock As DocumentLock = doc.LockDocument()
        Dim bt As BlockTableRecord
        Dim ms As ObjectId
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = doc.TransactionManager
        Dim tr As Transaction = doc.TransactionManager.StartTransaction()

        Try
            Dim table As BlockTable
            table = tm.GetObject(db.BlockTableId, OpenMode.ForRead, True)

            ' The entity is appended to model space, opened for write; ent must not already belong
            ' to a database.
            bt = tm.GetObject(table(BlockTableRecord.ModelSpace), OpenMode.ForWrite, True)
            ms = bt.AppendEntity(ent)
            tm.AddNewlyCreatedDBObject(ent, True)
            tr.Commit()

        Catch
            ' On failure the transaction is aborted and the exception rethrown to the caller;
            ' Finally still releases the transaction and the lock.
            tr.Abort()
            Throw
        Finally
            tr.Dispose()
            lock.Dispose()
        End Try
    End Sub
    Public Shared Sub OpenHelp()
        Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(String.Empty, "IDH_BELRETEC_COGO_EDITOR_DLG")
    End Sub
    ''' <summary>
    ''' Grey text marks read-only cells and black marks editable ones; italic marks calculated
    ''' values and regular marks typed ones. A new Font is created on every call.
    ''' </summary>
    Public Shared Sub FormatCell(ByVal cell As DataGridViewCell, ByVal bCalculated As Boolean, ByVal bReadOnly As Boolean)
        If bReadOnly Then
            cell.Style.ForeColor = Color.Gray
        Else
            cell.Style.ForeColor = Color.Black
        End If
        If bCalculated Then
            cell.Style.Font = New Font(Control.DefaultFont, FontStyle.Italic)
        Else
            cell.Style.Font = New Font(Control.DefaultFont, FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Converts a math angle (0 = east, counter-clockwise) to an azimuth (0 = north, clockwise):
    ''' π/4 stays π/4, while π gives −π/2 and then 3π/2 after wrapping. At most one full turn is
    ''' added or removed.
    ''' </summary>
    Public Shared Function AngleToAzmuth(ByVal dAng As Double) As Double
        Dim dRet As Double = Math.PI / 2 - dAng 'the azmuth angle: clockwise and 0 is at north
        If dRet < 0 Then
            dRet += (2 * Math.PI)
        ElseIf dRet > 2 * Math.PI Then
            dRet -= (2 * Math.PI)
        End If
        Return dRet
    End Function

    ''' <summary>
    ''' GetAngleTo returns an unsigned angle from +Y between 0 and π; for vectors pointing west (X
    ''' &lt; 0) it becomes 2π minus that, making it clockwise. (−1,0,0) gives π/2, then 3π/2.
    ''' </summary>
    Public Shared Function VectorToAzmuthAngle(ByVal vec As Vector3d) As Double
        Dim dRet As Double = vec.GetAngleTo(Vector3d.YAxis)
        If vec.X < 0 Then
            dRet = 2 * Math.PI - dRet
        End If
        Return dRet
    End Function

    ' Converts a line vector to an azimuth string like 45° 15' 20"
    Public Shared Function VectorToAzmuth(ByVal vec As Vector3d) As String
        'get the angles of the line from the northing axis 
        Dim dVal As Double = vec.GetAngleTo(Vector3d.YAxis)
        ' The same azimuth rule in degrees: (−1,1,0) lies 45° from north and is mirrored to 315°.
        dVal = dVal / Math.PI * 180
        If vec.X < 0 Then
            dVal = 360 - dVal
        End If

        Dim i As Integer
        Dim dMinute, dSec As Double
        ' Rounded to whole seconds first, so 59.5 seconds or more carries into the minutes.
        Dim lSeconds As Long = CLng(Math.Round(dVal * 3600, MidpointRounding.AwayFromZero))
        ' Integer division splits the total seconds: 45.2556° is 162920 s, which gives 45 degrees,
        ' 15 minutes and 20 seconds. Minutes and seconds print as two digits; degrees print
        ' unpadded.
        i = lSeconds \ 3600
        dMinute = (lSeconds \ 60) Mod 60
        dSec = lSeconds Mod 60

        Dim angleString As String = String.Format("{0}° {1:00}' {2:00}""", i, Fix(dMinute), dSec)
        Return angleString
    End Function
    ' Converts an angle in radians to a string like 45° 15' 20"
    Public Shared Function AngleToString(ByVal dAng As Double) As String
        If dAng < 0 Then 'mirror trasformation. The angles under xline always negative.
            Return "-" & AngleToString(-dAng)
        End If
        ' Negative input was turned into "-" plus the magnitude above, so −π/4 gives "-45° 00'
        ' 00""; the same whole-second rounding as VectorToAzmuth applies.
        Dim dVal As Double = dAng / Math.PI * 180

        Dim i As Integer
        Dim dMinute, dSec As Double
        ' Rounded to whole seconds first, so 59.5 seconds or more carries into the minutes.
        Dim lSeconds As Long = CLng(Math.Round(dVal * 3600, MidpointRounding.AwayFromZero))
        i = lSeconds \ 3600
        dMinute = (lSeconds \ 60) Mod 60
        dSec = lSeconds Mod 60

        Dim angleString As String = String.Format("{0}° {1:00}' {2:00}""", i, Fix(dMinute), dSec)
        Return angleString
    End Function

    ' This function finds out that the 3d point array is clockwise or anticlocklyse. If it is clockwise, return true, if not, return false.
    Public Shared Function isClockwise(ByVal pts As Point3dCollection) As Boolean
        ' Shoelace sum over the closed ring, using X and Y only; the last point wraps to the first
        ' through Mod. A positive sum means counter-clockwise: (0,0),(1,0),(1,1) sums to 1 and
        ' returns False. A zero sum, which an empty collection gives, reports clockwise.
        Dim sum As Double = 0

        For j As Int32 = 0 To pts.Count - 1
            Dim pt1 As Point3d = pts(j)
            Dim pt2 As Point3d = pts((j + 1) Mod pts.Count)

            sum += pt1.X * pt2.Y - pt2.X * pt1.Y
        Next

        If sum > 0 Then
            Return False
        End If
        Return True
    End Function

    'covert string to point3d 45,210
    Public Shared Function StringToPoint(ByVal spoint As String) As Point3d?
        Dim ss() As String = Split(spoint, ",")
        If ss.Length = 2 Then
            Dim pt As New Point3d(Convert.ToDouble(ss(0)), Convert.ToDouble(ss(1)), 0.0)
            Return pt
        ElseIf ss.Length = 3 Then
            Dim pt As New Point3d(Convert.ToDouble(ss(0)), Convert.ToDouble(ss(1)), Convert.ToDouble(ss(2)))
            Return pt
        End If
        Return Nothing
    End Function

    'covert string to point2d 45,210
    Public Shared Function StringToPoint2d(ByVal spoint As String) As Point2d?
        ' Uses the first two fields and ignores the rest, so "1,2,3" gives (1,2); fewer than two
        ' fields returns Nothing.
        Dim ss() As String = Split(spoint, ",")
        If ss.Length >= 2 Then
            Dim pt As New Point2d(Convert.ToDouble(ss(0)), Convert.ToDouble(ss(1)))
            Return pt
        End If
        Return Nothing
    End Function
    Public Shared Function pointToString_formatted(ByVal pt As Point3d) As String
        ' 3D points are projected onto XY first, so Z is left out of the text.
        Return pointToString_formatted(convertTo2dXY(pt))
    End Function
    Public Shared Function pointToString_formatted(ByVal pt As Point2d) As String
        ' Four fixed decimals joined by a comma and a space: (1.5, 2) gives "1.5000, 2.0000".
        Return String.Format("{0:f4}, {1:f4}", pt.X, pt.Y)
    End Function
    Public Shared Function pointToString_raw(ByVal pt As Point3d) As String
        Return pointToString_raw(convertTo2dXY(pt))
    End Function
    Public Shared Function pointToString_raw(ByVal pt As Point2d) As String
        ' Unformatted X and Y joined by a comma with no space, using the default Double-to-text
        ' conversion.
        Return pt.X & "," & pt.Y
    End Function

    Public Shared Function DistanceToString(ByVal distance As Double) As String
        ' Three fixed decimals, the same precision GetDistance rounds foot and chain input to.
        Return String.Format("{0:f3}", distance)
    End Function

    Friend Shared Function IsExpired() As Boolean
        ' Compares the current UTC time with a fixed UTC cutoff; it returns True from that instant
        ' on.
        Dim expirationDate As New DateTime(2015, 8, 1, 0, 0, 0, DateTimeKind.Utc)
        Return DateTime.Now.ToUniversalTime >= expirationDate
    End Function

    ''' <summary>
    ''' Any value Convert.ToBoolean rejects, such as text other than "True" or "False", yields
    ''' defaultVal instead of throwing.
    ''' </summary>
    Public Shared Function convertToBoolean(ByVal val As Object, Optional ByVal defaultVal As Boolean = False) As Boolean
        Try
            Return Convert.ToBoolean(val)
        Catch ex As System.Exception
            Return defaultVal
        End Try
    End Function

    Public Shared Function convertTo2dXY(ByVal pt3d As Point3d) As Point2d
        ' Projects onto the shared XY plane through the origin, which amounts to dropping Z.
        Return pt3d.Convert2d(Util.xyz)
    End Function

    Public Shared Function point2dTo3d(ByVal pt2d As Point2d) As Point3d
        ' Places the 2D point on the shared XY plane, giving Z = 0.
        Dim ptRet As New Point3d(Util.xyz, pt2d)
        Return ptRet
    End Function

    ''' <summary>
    ''' Moves the COGO point with the given handle to pt's X and Y, leaving its elevation untouched;
    ''' on success name receives the point name, or its number when unnamed. A handle that does not
    ''' resolve, or does not belong to a COGO point, returns False. The Using blocks dispose the
    ''' transaction and the lock on every exit, and an uncommitted transaction is rolled back.
    ''' </summary>
    Public Shared Function relocateCogoPoint(ByVal pt As Point3d, ByVal handleValue As Long, ByRef name As String) As Boolean
        Dim cogoPt As CogoPoint
        Dim doc As Document = CurrentDoc
        Using doc.LockDocument()
            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                'get the object id
                Dim id As ObjectId
                Try
                    ' GetObjectId throws for a handle that is not in the database; that becomes a
                    ' False result.
                    id = doc.Database.GetObjectId(False, New Handle(handleValue), 0)
                Catch
                    Return False
                End Try

                If id.IsNull OrElse Not id.IsValid Then
                    Return False  'Invalid Handle
                End If

                ' TryCast yields Nothing when the handle belongs to some other object type, which
                ' returns False before anything is written.
                cogoPt = TryCast(tr.GetObject(id, OpenMode.ForWrite), CogoPoint)
                If cogoPt Is Nothing Then
                    Return False
                End If
                cogoPt.Northing = pt.Y
                cogoPt.Easting = pt.X
                Dim sName1 As String = cogoPt.PointName
                If String.IsNullOrEmpty(sName1) Then
                    sName1 = cogoPt.PointNumber.ToString
                End If
                name = sName1
                tr.Commit()
            End Using
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Deletes the COGO point with the given handle through the Civil point collection, under a
    ''' document lock. A missing or invalid handle, or one of another class, ends the call without
    ''' any change or error.
    ''' </summary>
    Public Shared Sub removeCogoPoint(ByVal handleVal As Long)
        Dim doc As Document = CurrentDoc
        Using doc.LockDocument()
            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                'get the object id
                Dim id As ObjectId
                Try
                    id = doc.Database.GetObjectId(False, New Handle(handleVal), 0)
                Catch
                    Exit Sub
                End Try

                If id.IsNull OrElse Not id.IsValid Then
                    Exit Sub 'Invalid Handle
                End If
                ' The class is checked from the id alone, without opening the object.
                If id.ObjectClass IsNot RXObject.GetClass(GetType(Autodesk.Civil.DatabaseServices.CogoPoint)) Then
                    Exit Sub ' not cogo point
                End If
                CivilApplication.ActiveDocument.CogoPoints.Remove(id)
                tr.Commit()
            End Using
        End Using
    End Sub
    Public Shared ReadOnly Property CurrentDoc() As Document
        Get
            ' Read on every access, so it follows whichever drawing is active at that moment.
            Return Application.DocumentManager.MdiActiveDocument
        End Get
    End Property
    ''' <summary>
    ''' Centres the view on the middle of the extents' plan rectangle and makes it 25% larger in
    ''' both directions: extents (0,0)–(100,40) give centre (50,20), width 125 and height 50.
    ''' </summary>
    Public Shared Sub zoomWin(ByVal extents As Extents3d)
        'zoom windows function which is same as autocad zoom windows
        Dim pt1 As Point2d = convertTo2dXY(extents.MinPoint)
        Dim pt2 As Point2d = convertTo2dXY(extents.MaxPoint)
        Dim vec As Vector2d = pt1.GetVectorTo(pt2)
        Dim view As New ViewTableRecord()
        view.CenterPoint = pt1 + vec / 2.0
        view.Width = vec.X * 1.25
        view.Height = vec.Y * 1.25
        CurrentDoc.Editor.SetCurrentView(view)
    End Sub
    Private Shared Function unifyPointToPointExpression(ByVal dist As String) As String
        ' Matches digits, optional spaces, "..." or "to" in any case, optional spaces and more
        ' digits, then rewrites each match with an upper-case TO and no spaces: "12 to 15" becomes
        ' "12TO15" and "3...4" becomes "3TO4".
        Dim p2pexpr As New Regex("(\d+) *(\.\.\.|TO) *(\d+)", RegexOptions.IgnoreCase)
        Return p2pexpr.Replace(dist, "$1TO$3")
    End Function

    Public Shared Sub swap(Of T)(ByRef x As T, ByRef y As T)
        Dim tmp As T = x
        x = y
        y = tmp
    End Sub
End Class

' Reads a TRVX text file and appends what it describes to a DataGridView. ImportTo follows the
' file's fixed order: a header line, a first point line, a second point line, scale and rotation
' entries ending with the value after "Rotation", then side records. The first point becomes a
' leading Point row and the second a trailing Point row, with one row per recognised side record
' between them. All values stay text, and the string helpers at the end handle their signs.
Imports System.IO

Friend Class TrvxFileImporter

    Private sFile As String

    Public Sub New(ByVal sFile As String)
        Me.sFile = sFile
    End Sub

    ''' <summary>
    ''' Rows are only added, so existing rows stay; if a read throws part way, the rows added so far
    ''' also stay, while Using still closes the file.
    ''' </summary>
    Public Sub ImportTo(ByVal dataGrid As DataGridView)
        Dim rows As DataGridViewRowCollection = dataGrid.Rows

        Using sr As New StreamReader(sFile)
            assertHeader(sr)
            Dim ptPOB As String = readPoint(sr)

            addPointSide(rows, ptPOB)


            Dim ptPOC As String = readPoint(sr)
            skipScaleAndRotation(sr)

            importSides(sr, rows)

            addPointSide(rows, ptPOC)
        End Using

    End Sub

    Private Sub assertHeader(ByVal sr As StreamReader)
        ' An empty file makes ReadLine return Nothing, which Trim turns into "", so the header check
        ' reports it.
        Dim sLine As String = Trim(sr.ReadLine())
        If (sLine <> "Traverse Data") Then
            Throw New Exception("Invalid TRVX header.")
        End If
    End Sub

    Private Function readPoint(ByVal sr As StreamReader) As String
        Dim sLine As String = sr.ReadLine()
        ' A file that ends before its point lines is reported as a bad file, as a bad header is.
        If sLine Is Nothing Then Throw New Exception("Invalid TRVX file.")
        Return sLine.Trim()
    End Function

    Private Sub addPointSide(ByVal rows As DataGridViewRowCollection, ByVal point As String)
        ' An empty point line adds no row, so the grid then has no Point row at that end.
        If String.IsNullOrEmpty(point) Then
            Return
        End If

        Dim sPoint As String
        ' With a comma the point must have exactly two parts, each trimmed: " 100 , 200" becomes
        ' "100,200", while "1,2,3" adds no row; text without a comma is used as read.
        If (point.Contains(",")) Then
            Dim tokens As String() = point.Split(","c)
            If (tokens.Length <> 2) Then
                Return
            End If

            tokens(0) = tokens(0).Trim()
            tokens(1) = tokens(1).Trim()
            sPoint = tokens(0) & "," & tokens(1)
        Else
            sPoint = point
        End If
        ' rows.Add() returns the new row's index, which is used to fetch that row and fill its
        ' cells.
        Dim row As DataGridViewRow = rows(rows.Add())
        row.Cells(TrvxColIndex.eSide).Value = "Point"
        row.Cells(TrvxColIndex.ePointDiscription).Value = sPoint
        row.Cells(colIndex.eControl).Value = sPoint
    End Sub

    Private Sub skipScaleAndRotation(ByVal sr As StreamReader)
        ' A line matching a label whole makes the next line its value and is consumed with it;
        ' other lines are dropped one at a time. Reading stops right after the value following
        ' "Rotation", so side records start on the next line; a file with no "Rotation" label is
        ' read to its end here and yields no side rows.
        While (sr.EndOfStream = False)
            Dim sLine As String = sr.ReadLine()
            Select Case sLine
                Case "Use Scale Factor"
                    sr.ReadLine()

                Case "Scale Factor"
                    sr.ReadLine()

                Case "rotation 1"
                    sr.ReadLine()

                Case "rotation 2"
                    sr.ReadLine()

                Case "Rotation"
                    sr.ReadLine()
                    'the rest of the stream should have side information
                    Exit While

            End Select
        End While

    End Sub

    Private Sub importSides(ByVal sr As StreamReader, ByVal rows As DataGridViewRowCollection)
        ' Only lines that split into exactly seven fields are used, so blank or short lines are
        ' skipped; a seven-field line with an unknown first field adds no row, since each row is
        ' added inside its case.
        While (sr.EndOfStream = False)
            Dim sLine As String = sr.ReadLine()
            Dim tokens As String() = sLine.Split(","c)
            If tokens.Length = 7 Then
                Dim sRecType As String = tokens(0)  'this should be a letter: ('L' for line, 'T' for tangent curve, etc)
                Dim row As DataGridViewRow
                Select Case sRecType
                    'Line
                    Case "L"
                        row = rows(rows.Add())
                        importLine(tokens, row)

                        'Tangent Curve
                    Case "T"
                        row = rows(rows.Add())
                        importTangentCurve(tokens, row)

                        'Chord curve 
                    Case "C"
                        row = rows(rows.Add())
                        importChordCurve(tokens, row)

                        'Radial curve 
                    Case "R"
                        row = rows(rows.Add())
                        importRadialCurve(tokens, row)

                        'Side Shot
                    Case "S"
                        row = rows(rows.Add())
                        importSideShot(tokens, row)
                End Select
            End If
        End While
    End Sub

    Private Sub importLine(ByVal tokens As String(), ByVal row As DataGridViewRow)
        row.Cells(TrvxColIndex.eSide).Value = "Line"
        Dim sVal As String = tokens(1)
        ' An empty angle field is stored as "0", while an empty distance is copied as it is.
        row.Cells(TrvxColIndex.eAngle).Value = If(sVal = String.Empty, "0", sVal)
        row.Cells(colIndex.eDistance).Value = tokens(2)
    End Sub


    Private Sub importTangentCurve(ByVal tokens As String(), ByVal row As DataGridViewRow)
        row.Cells(TrvxColIndex.eSide).Value = "Arc"
        Dim sVal As String = tokens(3)
        ' tokens(3) = "-50", tokens(4) = "12" gives R90, 50, 12. "50", "12" gives L90, -50, 12: a
        ' left (counter-clockwise) arc has a negative radius, as Draw.ProcessArc reads it.
        Dim bLeft As Boolean = isNegativeValueInString(sVal)
        Dim sDirection As String = If(bLeft, "R90", "L90")
        row.Cells(colIndex.eRadius).Value = negateValueInString(sVal)
        row.Cells(colIndex.eRadialAngle).Value = sDirection

        sVal = tokens(4)
        row.Cells(colIndex.eDeltaAngle).Value = sVal
    End Sub

    Private Sub importChordCurve(ByVal tokens As String(), ByVal row As DataGridViewRow)
        row.Cells(TrvxColIndex.eSide).Value = "Arc"

        ' A chord curve keeps fields 1 and 2 as angle and distance, as a line does; field 3 gives
        ' radius and direction: "-30" stores radius "30" with flip False, and "30" stores "30"
        ' with flip True.
        row.Cells(TrvxColIndex.eAngle).Value = tokens(1)
        row.Cells(colIndex.eDistance).Value = tokens(2)

        Dim sVal As String = tokens(3)
        row.Cells(colIndex.eRadius).Value = absoluteValueInString(sVal)
        row.Cells(colIndex.eFlip).Value = Not isNegativeValueInString(sVal) 'clockwise rotation
    End Sub

    Private Sub importRadialCurve(ByVal tokens As String(), ByVal row As DataGridViewRow)
        row.Cells(TrvxColIndex.eSide).Value = "Arc"
        ' Here field 1 is the radial angle rather than a line angle, and field 2 is not read.
        row.Cells(colIndex.eRadialAngle).Value = tokens(1)
        Dim sVal As String = tokens(3)
        ' The sign of tokens(3) is flipped for radial curves: a left (counter-clockwise) arc,
        ' positive here, has a negative radius as Draw.ProcessArc reads it.
        row.Cells(colIndex.eRadius).Value = negateValueInString(sVal)
        sVal = tokens(4)
        row.Cells(colIndex.eDeltaAngle).Value = sVal
    End Sub

    Private Sub importSideShot(ByVal tokens As String(), ByVal row As DataGridViewRow)
        importLine(tokens, row)
        row.Cells(TrvxColIndex.eSide).Value = "Side Shot"
    End Sub

    ''' <summary>
    ''' "5" gives "-5", "-5" gives "5" once the doubled "--" is cut off, and an empty string gives
    ''' "-".
    ''' </summary>
    Private Shared Function negateValueInString(ByVal val As String) As String
        Dim sRet As String = "-" & val
        If (sRet.StartsWith("--")) Then
            sRet = sRet.Substring(2)
        End If
        Return sRet
    End Function

    Private Shared Function absoluteValueInString(ByVal val As String) As String
        If (isNegativeValueInString(val)) Then
            Return val.Substring(1)
        End If
        Return val
    End Function

    ''' <summary>
    ''' Only the first character counts, so an untrimmed field such as " -5" is taken as positive,
    ''' as is an empty string.
    ''' </summary>
    Private Shared Function isNegativeValueInString(ByVal val As String) As Boolean
        Return val.StartsWith("-")
    End Function

    ''' <summary>
    ''' Only columns 0 to 6 are named here. The other cells are addressed by colIndex.
    ''' </summary>
    Private Enum TrvxColIndex As Integer
        eSide = 0
        eAngle = 1
        eDistance = 2
        eRadius = 3
        eIncludedAngle = 4
        ePointDiscription = 5
        eHold = 6
    End Enum

    End Class

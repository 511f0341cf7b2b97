Imports System.IO

Public Class FileJobTests
    Private Shared Function Inputs() As String
        Dim s As String = ""
        For Each r As DataGridViewRow In Ui.Page().DataEntryGrid.Rows
            ' Only input columns are joined (side, angle, distance, location, radial angle,
            ' radius, delta, arc length, control), so computed values play no part in the
            ' comparison.
            If Not r.IsNewRow Then s &= String.Join("|", {0, 1, 3, 5, 7, 8, 9, 10, 18}.Select(Function(i) CStr(r.Cells(i).Value))) & vbLf
        Next
        Return s
    End Function

    <Fact>
    Public Sub TrvxImportThenTrv2SaveAndOpenGiveTheSameTraverse()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "cogo-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' Upper-case extension; a left tangent curve, then a left radial curve (centre west), each
        ' of radius 50 turning 90 degrees.
        File.WriteAllLines(Path.Combine(dir, "T.TRVX"), {"Traverse Data", "1000,1000", "1100,1000", "Rotation", "0", "L,E,100,,,,", "T,,,50,90,,", "R,W,,50,90,,"})
        Dim imported As String = Nothing, reopened As String = Nothing, arcEnd As String = Nothing
        Ui.Run(Sub()
                   Ui.Answer(Path.Combine(dir, "T.TRVX"))
                   Ui.Page().OpenButton.PerformClick()
                   imported = Inputs()
                   arcEnd = Cell(2, 15) & " " & EntryJobTests.Pt(Cell(3, 15))
                   Ui.Answer(Path.Combine(dir, "T.trv2"))
                   Ui.Page().SaveAsButton.PerformClick()
                   Ui.Page().NewButton.PerformClick()
                   Ui.Answer(Path.Combine(dir, "T.trv2"))
                   Ui.Page().OpenButton.PerformClick()
                   reopened = Inputs()
               End Sub)
        ' The T line becomes a left arc with radial L90 and radius -50, and both arcs get length
        ' 50 × π/2 = 78.540; the end coordinate becomes a closing point row that carries it as
        ' control.
        Assert.Equal("Point|||1000,1000|||||1000,1000" & vbLf & "Line|E|100||||||" & vbLf & "Arc||||L90|-50|90|78.540|" & vbLf & "Arc||||W|-50|90|78.540|" & vbLf & "Point|||1100,1000|||||1100,1000" & vbLf, imported)
        ' Heading east from 1100,1000, the left turn about 1100,1050 ends at 1150,1050, and the
        ' west-centred arc about 1100,1050 then ends at 1100,1100.
        Assert.Equal("1150,1050 1100.000,1100.000", arcEnd)
        ' Saving to trv2 and reopening must give back exactly the imported inputs, row for row.
        Assert.Equal(imported, reopened)
    End Sub
    <Fact>
    Public Sub Trv2LinesWithFewerFieldsOpen()
        Dim file As String = Path.Combine(Path.GetTempPath(), "cogo-" & Guid.NewGuid().ToString("N") & ".trv2")
        ' The tab in the location field is read as the coordinate separator, giving 500,500, and
        ' the line row ends after its distance.
        System.IO.File.WriteAllLines(file, {"Point,,,500" & vbTab & "500", "Line,N,100"})
        Dim c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Answer(file)
                   Ui.Page().OpenButton.PerformClick()
                   c = {Cell(0, 5), Cell(1, 1), Cell(1, 3), EntryJobTests.Pt(Cell(1, 15))}
               End Sub)
        Assert.Equal({"500,500", "N", "100", "500.000,600.000"}, c)
    End Sub
End Class

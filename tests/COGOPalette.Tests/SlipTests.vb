Imports System.Reflection

Public Class SlipTests
    <Fact>
    Public Sub FeetAndChainsKeepTheirValue()
        Dim feet, chains As Double
        Ui.Run(Sub()
                   Util.GetDistance("10.5'", feet)
                   Util.GetDistance("2 chains", chains)
               End Sub)
        ' A chain is 66 feet, so "2 chains" reads as 132 feet, while "10.5'" stays 10.5.
        Assert.Equal({10.5, 132.0}, {feet, chains})
    End Sub

    <Fact>
    Public Sub HoldingTheAngleGivesTheRadiusOfTheChord()
        Dim radius As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"}, {"Arc", "8=100", "9=90"})
                   Dim row As DataGridViewRow = Ui.Page().DataEntryGrid.Rows(1)
                   Ui.Page().DataEntryGrid.CurrentCell = row.Cells(10)
                   row.Cells(3).Value = "100"
                   row.Cells(10).Value = "157.080"
                   ' Earlier dialogs are cleared so that Single() below sees only the question
                   ' RecomputeArc asks.
                   Ui.Dialogs.Clear()
                   ' Answering No to "Hold Radius" keeps the angle, so the radius is what gets
                   ' recomputed.
                   Ui.Answer("No")
                   ' RecomputeArc is private and is reached through reflection.
                   GetType(DataGridPage).GetMethod("RecomputeArc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ui.Page(), {row})
                   radius = Cell(1, 8)
               End Sub)
        ' A chord of 100 over 90° gives R = 100 / (2·sin 45°) = 70.711.
        Assert.Equal("70.711", radius)
        Assert.Equal("Hold Radius: ", Ui.Dialogs.Single()) ' the caption; the question is its text
    End Sub

    <Fact>
    Public Sub CommandLineEntersTheSelectedRowsDirectionAndDistance()
        Dim c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"}, {"Line"})
                   Dim g As DataGridView = Ui.Page().DataEntryGrid
                   g.ClearSelection()
                   g.Rows(1).Selected = True
                   Ui.Page().TSM_CommandLine.PerformClick()
                   c = {Cell(1, 1), Cell(1, 3).Substring(0, 7), EntryJobTests.Pt(Cell(1, 15))}
               End Sub, "100,100")
        ' From 0,0 to 100,100 the leg runs N 45° E for 100·√2 = 141.421.
        Assert.Equal({"N 45°00'00"" E", "141.421", "100.000,100.000"}, c)
    End Sub

    <Fact>
    Public Sub ATurnedAngleWithDecimalSecondsGivesTheLeg()
        Dim c() As String = Nothing
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"}, {"Line", "1=N", "3=100"}, {"Line", "1=90 00 00", "3=100"}, {"Line", "1=90 00 00.0", "3=100"})
                   c = {EntryJobTests.Pt(Cell(2, 15)), EntryJobTests.Pt(Cell(3, 15))}
               End Sub)
        ' North 100 ends at 0,100. A 90° turn then goes to -100,100, and a further turn goes to
        ' -100,0, so "90 00 00.0" turns just as "90 00 00" does.
        Assert.Equal({"-100.000,100.000", "-100.000,0.000"}, c)
    End Sub
End Class

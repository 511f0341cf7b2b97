Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Public Class PaletteTests
    <Fact>
    Public Sub COGOPaletteShowsTheEntryAndBalancePages()
        Dim pages As String = Nothing
        Ui.Run(Sub()
                   Dim tabs As TabControl = DirectCast(Ui.Page().Parent.Parent, TabControl)
                   ' The tab texts follow the order in which the pages are added to the palette
                   ' set, entry before balance.
                   pages = String.Join(",", tabs.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
               End Sub)
        Assert.Equal("Entry,Balance", pages)
        ' PaletteVisible reads the palette set that COGOPalette creates, so that command must
        ' already have run.
        Assert.True(Commands.PaletteVisible)
    End Sub

    <Fact>
    Public Sub ClosingThePaletteAsksToSaveAndNoBringsItBack()
        Dim states As New List(Of Boolean)
        Ui.Run(Sub()
                   Ui.Page().NewButton.PerformClick()
                   Grid.Rows({"Point", "5=0,0"}, {"Line", "1=N", "3=10"})
                   Dim palette As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).First(Function(f) f.Text = "COGO Editor")
                   Ui.Dialogs.Clear()
                   Ui.Answer("No")
                   palette.Close()
                   ' Answering No to the save question still closes the palette, and
                   ' PaletteVisible reports False.
                   states.Add(Commands.PaletteVisible)
                   ' The next command runs what the page sent: internalRecallCOGOPalette.
                   Autodesk.AutoCAD.ApplicationServices.HostSession.Run("ShowProdPackAboutBox")
                   states.Add(Commands.PaletteVisible)
               End Sub)
        ' True after the next command shows that internalRecallCOGOPalette called ShowPalette,
        ' which it does only while the palette is hidden.
        Assert.Equal({False, True}, states)
        Assert.Equal("Close COGO Editor: ", Ui.Dialogs.First())
    End Sub
End Class


Public Class UtilTests
    <Fact>
    Public Sub GetLocationReadsCoordinatesAndCogoPoints()
        Dim pt As Point3d, byName As Point3d, byNumber As Point3d
        Dim ok(3) As Boolean, number As String = Nothing
        Ui.Run(Sub()
                   Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Util.CurrentDoc
                   Using tr As Transaction = doc.TransactionManager.StartTransaction()
                       Dim id As ObjectId = CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(7, 8, 9), True)
                       Dim cogo = DirectCast(tr.GetObject(id, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.CogoPoint)
                       cogo.PointName = "CP1"
                       number = cogo.PointNumber.ToString()
                       tr.Commit()
                   End Using
                   ok(0) = Util.GetLocation("10, 20", pt)
                   ' A comma makes the text coordinates, so "10, 20" gives 10,20 with Z 0; text
                   ' without a comma is looked up as a COGO point, and here "cp1" matches the name
                   ' CP1.
                   ok(1) = Util.GetLocation("cp1", byName)
                   ok(2) = Util.GetLocation(number, byNumber)
                   ' No comma and no such point make GetLocation return False; the Point3d passed
                   ' in only receives the result.
                   ok(3) = Util.GetLocation("no such point", New Point3d())
               End Sub)
        Assert.Equal({True, True, True, False}, ok)
        Assert.Equal(New Point3d(10, 20, 0), pt)
        Assert.Equal(New Point3d(7, 8, 9), byName)
        Assert.Equal(byName, byNumber)
    End Sub

    <Fact>
    Public Sub FloatMathAppEvaluatesAndRejects()
        ' The parentheses are evaluated first: (2+3)*4 is 20, and dividing by 8 gives 2.5.
        Assert.Equal(2.5, New FloatMathApp().EvalNumExpr("(2 + 3) * 4 / 8", 0, 0))
        Assert.Equal(-1.5, New FloatMathApp().EvalNumExpr("-(0.5+1)", 0, 0))
        ' "(2+)" fails because a number is needed where ")" stands.
        Assert.Throws(Of FormatException)(Sub() Call New FloatMathApp().EvalNumExpr("(2+)", 0, 0))
    End Sub
End Class

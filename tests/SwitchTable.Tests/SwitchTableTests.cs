/*
 * Drives the switch-table plug-in through its dialogs and host commands on the drawing that Host
 * opens for each test. DrawingTables checks the table made in each of the dialog's three selection
 * modes and the settings stored in its XData. Reactions erases or moves objects after drawing and
 * checks how existing tables are rebuilt. PresetsAndStorage edits the catalogue file through the
 * preset editor and calls helper functions directly. Tables are read back from the current space
 * and their columns looked up by header; Host's idle handler answers and counts message boxes,
 * which several tests check through Messages.
 */
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using c3d_switchtable;
using Xunit;
using Application = System.Windows.Forms.Application;

namespace SwitchTable.Tests
{
    public class DrawingTables : Host
    {
        [Fact]
        public void AllTurnouts_SortedByStation_WithSettingsInXData()
        {
            // The empty fill keeps the dialog defaults, and "10,200" answers the insertion prompt,
            // becoming the table position checked below.
            RunDialog(f => { }, "10,200");

            Table t = Tables().Single();
            // Rows follow the station, not the name: W4 at 100 comes before W1 at 1,050.
            Assert.Equal(new[] { "W4", "W1", "W2", "W3" }, Column(t, "Name"));
            Assert.Equal(new[] { "100.000", "1,050.000", "1,220.000", "1,400.000" }, Column(t, "Station"));
            Assert.Equal(new[] { "60.000", "80.000", "120.000", "120.000" }, Column(t, "V"));
            Assert.Equal(new Point3d(10, 200, 0), t.Position);
            Assert.Equal("Standard", XData(t, "SWTABLE_PRESET"));
            // This mode stores type 1; the alignment and picked modes below store 2 and 3.
            Assert.Equal(1, XData(t, "SWTABLE_TYPE"));
            Assert.Equal(2.5, XData(t, "SWTABLE_TEXTHEIGHT"));
        }

        [Fact]
        public void TurnoutsOfOneAlignment()
        {
            RunDialog(f =>
            {
                Find<ComboBox>(f, "comboBoxAlignment").SelectedItem = "Branch";
                // Only W4 lies on Branch, and the alignment name is kept in SWTABLE_MYAX.
                Find<RadioButton>(f, "radioAlignment").Checked = true;
            }, "0,0");

            Table t = Tables().Single();
            Assert.Equal(new[] { "W4" }, Column(t, "Name"));
            Assert.Equal("Branch", XData(t, "SWTABLE_MYAX"));
            Assert.Equal(2, XData(t, "SWTABLE_TYPE"));
        }

        [Fact]
        public void PickedTurnouts_KeepTheirHandles()
        {
            // The first two answers go to the picking prompts that btnPick opens, and the last
            // places the table; W1 and W2 are caught.
            RunDialog(f => Find<Button>(f, "btnPick").PerformClick(), "0,-5", "300,5", "0,0");

            Table t = Tables().Single();
            Assert.Equal(new[] { "W1", "W2" }, Column(t, "Name"));
            // Ids are joined with semicolons; erasing 31 later removes W1, so the order here does
            // not follow the rows.
            Assert.Equal("30;31", XData(t, "SWTABLE_IDS"));
            Assert.Equal(3, XData(t, "SWTABLE_TYPE"));
        }

        [Fact]
        public void CancelledInsertionPoint_DrawsNoTable()
        {
            // ESC at the insertion prompt, after the dialog closed, leaves the drawing without a
            // table.
            RunDialog(f => { }, "ESC");

            Assert.Empty(Tables());
        }

        [Theory]
        [InlineData("Color 45", 45)]
        [InlineData("Blue", 5)]
        [InlineData("By Block", 0)]
        public void ColourNames(string colour, short index)
        {
            var none = new ObjectIdCollection();
            // DrawTable is called directly, bypassing the dialog, with an empty id collection
            // passed by ref.
            Functions.DrawTable("Standard", 5, 2.5, colour, 1, "", ref none, new Point3d(0, 0, 0));
            Assert.Equal(index, Tables().Single().Color.ColorIndex);
        }
    }

    public class Reactions : Host
    {
        [Fact]
        public void ErasedTurnout_RebuildsTableInPlace()
        {
            RunDialog(f => { }, "10,200");
            // ERASE takes handle 31 and an empty answer to end the selection; W1 drops out.
            HostSession.Run("ERASE", "31", "");

            Table t = Tables().Single();
            Assert.Equal(new[] { "W4", "W2", "W3" }, Column(t, "Name"));
            // The rebuilt table stays at the old insertion point.
            Assert.Equal(new Point3d(10, 200, 0), t.Position);
        }

        [Fact]
        public void ErasedPickedTurnout_DropsOutOfPickedTable_EachTableOnce()
        {
            RunDialog(f => { }, "10,200");
            RunDialog(f => Find<Button>(f, "btnPick").PerformClick(), "0,-5", "300,5", "0,0");
            // Erasing W1 must update both the full table and the picked one.
            HostSession.Run("ERASE", "31", "");

            Table[] t = Tables();
            // Still two tables, so each was rebuilt once and not duplicated.
            Assert.Equal(2, t.Length);
            Assert.Equal(new[] { "W2" }, Column(t.Single(x => (int)XData(x, "SWTABLE_TYPE") == 3), "Name"));
            // The picked table's stored ids shrink to the remaining handle.
            Assert.Equal("30", XData(t.Single(x => (int)XData(x, "SWTABLE_TYPE") == 3), "SWTABLE_IDS"));
        }

        [Fact]
        public void MovedAlignment_NativeCompanionRestationsTurnouts()
        {
            RunDialog(f => { }, "0,0");
            // MOVE takes handle 20, ends the selection, then uses "10,0" as the displacement
            // because the second point is left empty; only the three later stations drop by 10.
            HostSession.Run("MOVE", "20", "", "10,0", "");

            Assert.Equal(new[] { "100.000", "1,040.000", "1,210.000", "1,390.000" }, Column(Tables().Single(), "Station"));
        }

        [Fact]
        public void VersionGuidChange_MutesUntilTheCommandEnds()
        {
            RunDialog(f => { }, "0,0");
            // After the VERSIONGUID change the next ERASE leaves the table untouched, with four
            // rows.
            Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("VERSIONGUID", "{0}");
            HostSession.Run("ERASE", "31", "");
            Assert.Equal(4, Column(Tables().Single(), "Name").Length);

            HostSession.Run("ERASE", "30", "");
            // The next command is handled again, and the rebuild drops both W1 and W2 (handle 30).
            Assert.Equal(new[] { "W4", "W3" }, Column(Tables().Single(), "Name"));
        }

        [Fact]
        public void PresetGoneFromCatalogue_OtherTablesRedrawnOnce()
        {
            // AddYardPreset returns the catalogue without Yard; writing that back after drawing
            // leaves the Yard table's preset missing.
            string standard = AddYardPreset();
            RunDialog(f => { }, "10,200");
            RunDialog(f => Find<ComboBox>(f, "comboBoxPreset").SelectedItem = "Yard", "0,0");
            File.WriteAllText(Functions.tt_catalog, standard);
            HostSession.Run("ERASE", "31", "");

            Table[] t = Tables();
            Assert.Equal(2, t.Length);
            // Only the Standard table is checked for rows; the Yard table is still one of the two.
            Assert.Equal(new[] { "W4", "W2", "W3" }, Column(t.Single(x => (string)XData(x, "SWTABLE_PRESET") == "Standard"), "Name"));
        }

        [Fact]
        public void ClosedDocuments_AreNoLongerWatched()
        {
            Database db = Doc.Database;
            // The same file is opened a second time, and Quit closes both documents.
            Database second = HostSession.Open(db.Filename).Database;
            HostSession.Quit();

            foreach (Database d in new[] { db, second })
                using (Transaction tr = d.TransactionManager.StartTransaction())
                {
                    // Handle 0x31 is the turnout erased in the other tests.
                    d.GetObjectId(false, new Handle(0x31), 0).GetObject(OpenMode.ForWrite).Erase();
                    tr.Commit(); // a handler still attached would look for the closed drawing and throw
                }
        }
    }

    public class PresetsAndStorage : Host
    {
        [Fact]
        public void PresetSavedAndDeleted_ButNeverStandard()
        {
            using (var f = new EditTable())
            {
                f.Show();
                var list = Find<ComboBox>(f, "comboBoxList");
                var all = Find<ListBox>(f, "listBoxAll");
                list.Text = "Short";
                Find<ListBox>(f, "listBoxSel").SelectedIndex = 0;
                Find<Button>(f, "btnMoveLeft").PerformClick();
                all.SelectedIndex = 3;
                Find<Button>(f, "btnMoveRight").PerformClick();
                // Saving under the typed name Short writes the current column list as a new
                // element under Root.
                Find<Button>(f, "btnSave").PerformClick();

                var doc = new XmlDocument();
                doc.Load(Functions.tt_catalog);
                Assert.Equal(new[] { "Name", "Station", "Main axis", "Ins pt", "Rail type", "Axis speed value", "A" },
                    doc.SelectNodes("/Root/Short/*").Cast<XmlElement>().Select(e => e.GetAttribute("name")));

                // Deleting Short works; deleting Standard is refused, so Standard is the only
                // preset left.
                Find<Button>(f, "btnDel").PerformClick();
                list.SelectedItem = "Standard";
                Find<Button>(f, "btnDel").PerformClick();
                doc.Load(Functions.tt_catalog);
                Assert.Equal(new[] { "Standard" }, doc.DocumentElement.ChildNodes.Cast<XmlNode>().Select(n => n.Name));
            }
        }

        [Fact]
        public void EmptiedPreset_KeptBySaveAndByOk()
        {
            AddYardPreset();
            using (var f = new EditTable())
            {
                f.Show();
                Find<ListBox>(f, "listBoxSel").SelectedIndex = 0;
                // Seven moves empty Standard's column list, Save keeps it empty, and then OK keeps
                // an emptied Yard as well.
                for (int i = 0; i < 7; i++) Find<Button>(f, "btnMoveLeft").PerformClick();
                Find<Button>(f, "btnSave").PerformClick();
                Find<ComboBox>(f, "comboBoxList").SelectedItem = "Yard";
                Find<ListBox>(f, "listBoxSel").SelectedIndex = 0;
                Find<Button>(f, "btnMoveLeft").PerformClick();
                Find<Button>(f, "btnOK").PerformClick();
            }

            var doc = new XmlDocument();
            doc.Load(Functions.tt_catalog);
            Assert.Equal(new[] { "Standard:0", "Yard:0" }, doc.DocumentElement.ChildNodes.Cast<XmlNode>().Select(n => n.Name + ":" + n.ChildNodes.Count));
            Assert.Equal(1, Messages); // the replaced table
        }

        [Theory]
        [InlineData("btnSave", "Main/Branch")]
        [InlineData("btnOK", "Yard 2")]
        [InlineData("btnOK", "Main/Branch")]
        public void InvalidPresetName_IsRefused(string button, string name)
        {
            // The catalogue text before the click is compared with the text after, so any rewrite,
            // even one with the same content, fails the test.
            string before = File.ReadAllText(Functions.tt_catalog);
            using (var f = new EditTable())
            {
                f.Show();
                Find<ComboBox>(f, "comboBoxList").Text = name;
                Find<Button>(f, button).PerformClick();
            }

            Assert.Equal(before, File.ReadAllText(Functions.tt_catalog));
            // The refusal shows exactly one message box.
            Assert.Equal(1, Messages);
        }

        [Fact]
        public void MalformedCatalogue_IsNotOverwrittenBySave()
        {
            using (var f = new EditTable())
            {
                f.Show();
                string slip = File.ReadAllText(Functions.tt_catalog).Replace("?>", ">"); // a slip in the first line
                File.WriteAllText(Functions.tt_catalog, slip);
                Find<ComboBox>(f, "comboBoxList").Text = "Short";
                Find<Button>(f, "btnSave").PerformClick();

                // The malformed file is left as written, and one message reports the failure.
                Assert.Equal(slip, File.ReadAllText(Functions.tt_catalog));
                Assert.Equal(1, Messages);
            }
        }

        [Fact]
        public void CancelInPresetEditor_KeepsTheChosenPreset()
        {
            AddYardPreset();
            System.EventHandler cancel = null;
            // The handler removes itself when it first sees the editor, so it presses button6 only
            // once.
            cancel = (s, e) =>
            {
                EditTable f = Application.OpenForms.OfType<EditTable>().FirstOrDefault(x => x.Visible);
                if (f == null) return;
                Application.Idle -= cancel;
                Find<Button>(f, "button6").PerformClick();
            };
            RunDialog(f =>
            {
                Find<ComboBox>(f, "comboBoxPreset").SelectedItem = "Yard";
                // Subscribed just before btnEdit, so it catches the editor this click opens.
                Application.Idle += cancel;
                Find<Button>(f, "btnEdit").PerformClick();
            }, "0,0");

            // The table is drawn with Yard, chosen before the editor was opened.
            Assert.Equal("Yard", XData(Tables().Single(), "SWTABLE_PRESET"));
        }

        [Fact]
        public void ReactorLock_KeptInNamedObjectsDictionary()
        {
            // The lock is written and read back for both values, 1 and then 0.
            Functions.SetReactorLock(1);
            Assert.Equal(1, Functions.GetReactorLock());
            Functions.SetReactorLock(0);
            Assert.Equal(0, Functions.GetReactorLock());
        }

        [Fact]
        public void MessagesComeFromTheFileBesideThePlugin()
        {
            Assert.Equal("Management of switch tables", Ylib.getMsg(22, 52110));
            // An id with no message text comes back as its own number.
            Assert.Equal("52999", Ylib.getMsg(22, 52999));
        }

        [Theory]
        [InlineData(0, 3, "0.000")]
        [InlineData(-0.25, 2, "-0.25")]
        [InlineData(1234.5, 3, "1,234.500")]
        [InlineData(7, 0, "7")]
        public void RoundStr_PadsToTheDigits(double value, int digits, string text)
        {
            // Invariant culture fixes the comma group separator and the point, giving "1,234.500".
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
            Assert.Equal(text, Functions.RoundStr(value, digits));
        }
    }
}

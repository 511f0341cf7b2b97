/*
 * Exercises the earth-work plan command end to end. Each test writes two surfaces, and sometimes a
 * boundary, to a temporary JSON drawing and opens it in the host session. It then drives the
 * command's dialog through a timer that fills fields and clicks buttons each time the dialog
 * shows. Results are read back from model-space entities carrying the plan's XData: Texts and
 * Total parse the drawn labels, and Plan counts grid lines. The constructor points the settings
 * file at a fresh temporary folder, so settings saved in one test do not reach the next. A few
 * tests call the form and utilities directly, and one drives a PropertyGrid with real mouse and
 * key events.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Design;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.BELRETEC.Interop.Land;
using BelretecEarthWorkPlan;
using Xunit;

namespace EarthWorkPlan.Tests
{
    /// <summary>
    /// The plan through the host command and its dialog. Existing ground EG is the plane z = 10; the finished
    /// surface FG is z = 10 + (x + y - 20) / 10 over [0, 20]², crossing EG on x + y = 20 ("tilted"), or z = 11
    /// over [0, 30] x [0, 20] ("raised"). Grid 10 x 10 from (0, 0).
    /// </summary>
    public class EarthWorkPlanTests
    {
        /// <summary>
        /// The plug-in is loaded once for the whole class, before any test opens a drawing.
        /// </summary>
        static EarthWorkPlanTests()
        {
            HostSession.LoadPlugin(typeof(EarthWorkConstructionPlanUI).Assembly);
        }

        public EarthWorkPlanTests()
        {
            // xUnit builds a new instance for each test, so every test gets its own folder and the
            // settings test reads only what its own create wrote.
            EO_Setting.FilePath = Path.Combine(Path.GetTempPath(), "ewp-" + Guid.NewGuid().ToString("N"), "setting.xml");
        }

        private static void Open(bool tilted, string boundary = "")
        {
            double w = tilted ? 20 : 30;
            // For the tilted FG the corners 8, 10, 12, 10 fit z = 10 + (x + y - 20) / 10: (0,0)
            // gives 8 and (20,20) gives 12.
            string finished = tilted ? Surface("FG", w, 8, 10, 12, 10) : Surface("FG", w, 11, 11, 11, 11);
            string path = Path.GetTempFileName();
            // The boundary text is appended inside the JSON array after the two surfaces, so a
            // non-empty boundary must begin with a comma.
            File.WriteAllText(path, "[" + Surface("EG", w, 10, 10, 10, 10) + "," + finished + boundary + "]");
            HostSession.Open(path);
        }

        // A rectangle [0, w] x [0, 20] as two triangles, with the elevations at its four corners.
        private static string Surface(string name, double w, double z00, double zw0, double zww, double z0w)
        {
            // Doubled braces are literal braces in string.Format, and InvariantCulture keeps
            // decimal points as dots in the JSON whatever the thread culture.
            return string.Format(CultureInfo.InvariantCulture,
                "{{\"type\":\"Surface\",\"name\":\"{0}\",\"points\":[[0,0,{2}],[{1},0,{3}],[{1},20,{4}],[0,20,{5}]],\"triangles\":[[0,1,2],[0,2,3]]}}",
                name, w, z00, zw0, zww, z0w);
        }

        /// <summary>
        /// Searches nested controls too and takes the first match; an unknown name gives an empty
        /// array and an IndexOutOfRangeException.
        /// </summary>
        private static Control Find(Form form, string name) => form.Controls.Find(name, true)[0];

        private static void Click(Form form, string name) => ((Button)Find(form, name)).PerformClick();

        // Runs the command; each time the dialog shows, the next step acts on it; prompts take the answers.
        private static void Run(string[] answers, params Action<Form>[] steps)
        {
            Queue<Action<Form>> queue = new Queue<Action<Form>>(steps);
            // A Windows Forms timer fires through this thread's message loop, which lets it act on
            // the dialog while HostSession.Run has not yet returned.
            using (Timer timer = new Timer { Interval = 20 })
            {
                timer.Tick += (s, e) =>
                {
                    // Takes the first visible open form; ticks that come before the dialog appears
                    // do nothing.
                    Form form = System.Windows.Forms.Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible);
                    if (form == null)
                        return;
                    // Once every step is used, a further showing of the dialog is closed, which
                    // ends the command without another create.
                    if (queue.Count == 0)
                    {
                        form.Close();
                        return;
                    }
                    // Both intervals are reset to 10 before every step, giving the 10 x 10 grid
                    // whatever the saved settings hold; a step can still overwrite them, as the
                    // bad-interval test does.
                    Find(form, "HorizontalIntervalTextBox").Text = "10";
                    Find(form, "VerticalIntervalTextBox").Text = "10";
                    queue.Dequeue()(form);
                };
                timer.Start();
                HostSession.Run("EarthWorkPlan", answers);
            }
        }

        // The user's mouse and keys on the test display (xdotool).
        private static void Xdo(string args)
        {
            // Waiting for xdotool to exit makes each mouse or key action finish before the next
            // timer step runs.
            using (Process p = Process.Start(new ProcessStartInfo("xdotool", args) { UseShellExecute = false }))
                p.WaitForExit();
        }

        private static void Press(Control control, int x, int y)
        {
            // xdotool works in screen coordinates, so the control-relative point is converted
            // first.
            Point p = control.PointToScreen(new Point(x, y));
            Xdo("mousemove " + p.X + " " + p.Y + " click 1");
        }

        /// <summary>A property edited with the plug-in's true/false drop-down.</summary>
        public class Flag
        {
            /// <summary>
            /// The Editor attribute makes a PropertyGrid edit this string through the plug-in's
            /// drop-down instead of a plain text box.
            /// </summary>
            [Editor(typeof(Utilities.BooleanListBoxEditor), typeof(UITypeEditor))]
            public string Value { get; set; } = "False";
        }

        private static List<Entity> Plan(Func<Entity, bool> kind)
        {
            // Only model-space entities tagged with the plan's XData application pass, so anything
            // else in the drawing is ignored.
            Database db = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable table = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
                return ((BlockTableRecord)tr.GetObject(table[BlockTableRecord.ModelSpace], OpenMode.ForRead))
                    .Select(id => (Entity)tr.GetObject(id, OpenMode.ForRead))
                    .Where(e => e.GetXDataForApplication(EarthWorkConstructionPlanUI.PlanXDataApplication) != null && kind(e)).ToList();
            }
        }

        private static List<string> Texts() => Plan(e => e is DBText).Select(e => ((DBText)e).TextString).ToList();

        /// <summary>
        /// Single throws when no label, or more than one, starts with the prefix, so a plan drawn
        /// twice makes the test fail.
        /// </summary>
        private static string Total(string prefix) => Texts().Single(t => t.StartsWith(prefix)).Substring(prefix.Length);

        [Theory]
        [InlineData(false, "125.00")] // cells of one sign: 100 each; two mixed cells: 100 * 1 / (4 * 2) = 12.5 each way
        [InlineData(true, "133.33")]  // exact: the triangle x + y > 20 holds 200 * 2 / 3 of fill, cut the same
        public void TiltedPlaneGivesNodeHeightsAndVolumesOfBothMethods(bool accurate, string volume)
        {
            Open(true);
            // Index 0 is the method whose totals come out as 125.00 and index 1 the one giving the
            // exact 133.33.
            Run(new string[0], f => { ((ComboBox)Find(f, "MethodComboBox")).SelectedIndex = accurate ? 1 : 0; Click(f, "CreateButton"); });

            List<string> texts = Texts();
            // On the nine nodes FG - EG is (x + y - 20) / 10: x + y = 40 gives +2 once, 30 gives
            // +1 twice, 10 gives -1 twice and 0 gives -2 once; the three nodes on x + y = 20 are
            // not counted.
            Assert.Equal(new[] { 1, 2, 2, 1 }, new[] { "+2.00", "+1.00", "-1.00", "-2.00" }.Select(h => texts.Count(t => t == h)));
            Assert.Equal(volume, Total("Total fill: "));
            Assert.Equal(volume, Total("Total cut: "));
        }

        [Fact]
        public void BoundaryKeepsTheCellsInsideAndASecondCreateReplacesThePlan()
        {
            // The closed polyline with handle 40 covers the left column [0, 10] x [0, 20], and the
            // answer "40" picks it at the selection prompt.
            Open(true, ",{\"type\":\"Polyline\",\"handle\":\"40\",\"closed\":true,\"vertices\":[[0,0],[10,0],[10,20],[0,20]]}");
            Run(new[] { "40" }, f => Click(f, "SelectBoundaryButton"), f => Click(f, "CreateButton"));
            // The lower left cell (heights -2, -1, -1, 0) is all cut, 100; the upper one (-1, 0,
            // 0, +1) is mixed, 12.5 each way: fill 12.5, cut 112.5.
            Assert.Equal("12.50", Total("Total fill: "));
            Assert.Equal("112.50", Total("Total cut: "));
            // Lines are cell edges: the 2 x 3 node column has 3 horizontal and 4 vertical
            // segments, while the full 3 x 3 grid has 6 and 6, which gives 12.
            Assert.Equal(7, Plan(e => e is Line).Count);

            // With no boundary chosen this time, the whole square is planned; Total would throw if
            // the old labels were still there beside the new ones.
            Run(new string[0], f => Click(f, "CreateButton"));
            Assert.Equal("125.00", Total("Total fill: "));
            Assert.Equal(12, Plan(e => e is Line).Count);
        }

        [Theory]
        [InlineData("0", "60")]
        [InlineData("30°15", "90")] // no minute mark: the rotation does not read
        public void AGridThatCannotBeDrawnIsRefusedAndTheOldPlanStays(string rotation, string gridLinesAngle)
        {
            Open(true);
            Run(new string[0], f => Click(f, "CreateButton"));
            // Host output is captured so the test can check that no creation message was printed.
            StringWriter output = new StringWriter();
            TextWriter standardOutput = HostSession.Out;
            HostSession.Out = output;
            try
            {
                Run(new string[0], f =>
                {
                    Find(f, "RotationAngleTextBox").Text = rotation;
                    Find(f, "GridLinesAngleTextBox").Text = gridLinesAngle;
                    Click(f, "CreateButton");
                });
            }
            finally
            {
                // Restored in finally so later tests write to the normal output even if Run
                // throws.
                HostSession.Out = standardOutput;
            }

            Assert.DoesNotContain("has been created", output.ToString());
            // The plan from the first create is still the only one: 125.00 fill and 12 lines.
            Assert.Equal("125.00", Total("Total fill: "));
            Assert.Equal(12, Plan(e => e is Line).Count);
        }

        [Fact]
        public void AnIntervalThatDoesNotReadKeepsTheOldPlan()
        {
            Open(true);
            Run(new string[0], f => Click(f, "CreateButton"));
            // "1O" holds a letter O and fails number parsing; the FormatException comes out of
            // HostSession.Run.
            Assert.Throws<FormatException>(() => Run(new string[0], f => { Find(f, "HorizontalIntervalTextBox").Text = "1O"; Click(f, "CreateButton"); }));
            // The dialog's message loop ended with the exception: its last messages go through here, not in the
            // next test's dialog.
            System.Windows.Forms.Application.DoEvents();
            // The refused create left the first plan in place.
            Assert.Equal("125.00", Total("Total fill: "));
        }

        [Fact]
        public void AnOriginInFeetPlacesTheGrid()
        {
            Open(true);
            // The foot mark still reads as 5, so the grid starts at x = 5; with 10 spacing only x
            // = 5 and 15 fall on the 20-wide surfaces.
            Run(new string[0], f => { Find(f, "GridPointXTextBox").Text = "5'"; Click(f, "CreateButton"); });
            // Nodes at x = 5 and 15 only.
            Assert.Equal(new[] { 5.0, 15.0 }, Plan(e => e is Line).SelectMany(l => new[] { ((Line)l).StartPoint.X, ((Line)l).EndPoint.X }).Distinct().OrderBy(x => x));
        }

        [Fact]
        public void RotatedGridLiesOnTheTurnedGridAndTheSurfacesTurnBack()
        {
            Open(false);
            // The answer "0,0" goes to the point prompt that PickPointButton opens, setting the
            // grid origin for the 90-degree rotation.
            Run(new[] { "0,0" }, f => { Find(f, "RotationAngleTextBox").Text = "90"; Click(f, "PickPointButton"); },
                f => Click(f, "CreateButton"));

            // FG is 1 above EG over 30 x 20 = 600 of area, giving 600, and the 4 x 3 nodes each
            // label +1.00.
            Assert.Equal("600.00", Total("Total fill: "));
            Assert.Equal(12, Texts().Count(t => t == "+1.00"));
            // A 1e-9 tolerance allows for rounding in the rotated coordinates.
            foreach (Line line in Plan(e => e is Line))
                foreach (var p in new[] { line.StartPoint, line.EndPoint })
                    Assert.True(p.X > -1e-9 && p.X < 30 + 1e-9 && p.Y > -1e-9 && p.Y < 20 + 1e-9, p.ToString());
            // Querying FG at (25, 15) after the command still gives 11, so the surface is back in
            // its own coordinates.
            Assert.Equal(11.0, EWPApplication.BelretecXDocument.Surfaces["FG"].FindElevationAtXY(25, 15));
        }

        [Theory]
        [InlineData("EG")] // four points: the middle one is (20, 20)
        [InlineData("T")]  // three points at z = 50: the middle one is (20, 0)
        public void FindBasePointGivesThePointJustOffTheSurfaceOnTheSectionLine(string surface)
        {
            // Surface T is one triangle at z = 50 over (0,0), (20,0) and (0,20).
            Open(true, ",{\"type\":\"Surface\",\"name\":\"T\",\"points\":[[0,0,50],[20,0,50],[0,20,50]],\"triangles\":[[0,1,2]]}");
            using (EarthWorkConstructionPlanUI form = new EarthWorkConstructionPlanUI())
            {
                // The line through the middle point drops until it clears the surface.
                System.Threading.Tasks.Task<double[]> find = System.Threading.Tasks.Task.Run(() => form.FindBasePoint(surface));
                Assert.True(find.Wait(10000), "FindBasePoint did not return");
                // x equals the middle point's to 9 decimals; y must lie strictly below 0, no lower
                // than -1.5.
                Assert.Equal(20.0, find.Result[0], 9);
                Assert.InRange(find.Result[1], -1.5, -1e-9);
            }
        }

        [Fact]
        public void SettingsRoundTripThroughTheirFile()
        {
            Open(true);
            Run(new string[0], f =>
            {
                ((ComboBox)Find(f, "MethodComboBox")).SelectedIndex = 1;
                ((CheckBox)Find(f, "StatisticalTableCheckBox")).Checked = false;
                Click(f, "CreateButton");
            });

            // A new dialog loads the settings file the create wrote, so the interval and both
            // changed controls come back.
            using (Form form = new EarthWorkConstructionPlanUI())
            {
                Assert.Equal("10", Find(form, "HorizontalIntervalTextBox").Text);
                Assert.Equal(1, ((ComboBox)Find(form, "MethodComboBox")).SelectedIndex);
                Assert.False(((CheckBox)Find(form, "StatisticalTableCheckBox")).Checked);
            }
        }

        [Fact]
        public void StringToAngle2AndRoundValReadGoodInputAndAHarmlessMistake()
        {
            // 30°15' is 30 + 15 / 60 = 30.25 degrees, returned in radians.
            Assert.Equal(30.25 * Utilities.PI / 180, Utilities.StringToAngle2("30°15'"), 12);
            // Without the closing minute mark the text is refused with ERROR, which the
            // bad-rotation case relies on.
            Assert.Equal(Utilities.ERROR, Utilities.StringToAngle2("30°15"));
            // 15'36" adds 0.25 + 0.01 degrees, and the leading sign applies to the whole angle:
            // -30.26.
            Assert.Equal(-30.26 * Utilities.PI / 180, Utilities.StringToAngle2("-30°15'36\""), 12);
            // -15'30" is 15.5 minutes, that is -15.5 / 60 degrees.
            Assert.Equal(-(15.5 / 60) * Utilities.PI / 180, Utilities.StringToAngle2("-15'30\""), 12);
            // In these two cases rounding down goes toward zero (2.47 to 2.4) and rounding up goes
            // away from it (-2.43 to -2.5).
            Assert.Equal("2.4", Utilities.RoundVal(2.47, 1, BelretecRoundingType.belretecRoundDown));
            Assert.Equal("-2.5", Utilities.RoundVal(-2.43, 1, BelretecRoundingType.belretecRoundUp));
            // A value as large as 1e11 comes back in exponent form with 14 decimals instead of 2.
            Assert.Equal("1.00000000000000E+11", Utilities.RoundVal(1e11, 2, BelretecRoundingType.belretecRoundBasic));
        }

        [Fact]
        public void TrueFalseDropDownClosedWithoutAPickKeepsTheValue()
        {
            Flag flag = new Flag();
            string picked = null;
            // A fixed location and size make the pixel offsets below land on the Value row.
            using (Form form = new Form { StartPosition = FormStartPosition.Manual, Location = new Point(100, 100), Size = new Size(400, 300) })
            using (PropertyGrid grid = new PropertyGrid { Dock = DockStyle.Fill, ToolbarVisible = false, HelpVisible = false, SelectedObject = flag })
            using (Timer timer = new Timer { Interval = 500 })
            {
                form.Controls.Add(grid);
                // The Value row: its text at (250, 26), its drop-down button at (382, 26); the list opens below it
                // with True at (280, 42). Pick True, type False, then open the list and click the empty grid.
                Queue<Action> steps = new Queue<Action>(new Action[]
                {
                    () => Press(grid, 382, 26), () => Press(grid, 280, 42), () => picked = flag.Value,
                    () => Press(grid, 250, 26), () => Xdo("key ctrl+a type False"), () => Xdo("key Return"),
                    () => Press(grid, 382, 26), () => Press(grid, 50, 200)
                });
                timer.Tick += (s, e) =>
                {
                    if (steps.Count == 0)
                        form.Close();
                    else
                        steps.Dequeue()();
                };
                timer.Start();
                form.ShowDialog();
            }
            // picked holds the value read just after True was chosen from the list.
            Assert.Equal("True", picked);
            // The typed False survives opening the list again and clicking the empty grid without
            // a choice.
            Assert.Equal("False", flag.Value);
        }
    }
}

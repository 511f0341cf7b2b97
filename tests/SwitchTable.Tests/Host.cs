using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using c3d_switchtable;
using Xunit;
using Application = System.Windows.Forms.Application;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SwitchTable.Tests
{
    /// <summary>Each test opens the test drawing (a temporary copy) in the host with the plug-in loaded once, and
    /// a temporary copy of the catalogue; disposing quits the session, which closes the drawing.</summary>
    public abstract class Host : IDisposable
    {
        protected readonly Document Doc;
        /// <summary>How many message boxes were shown; each is answered with its OK button.</summary>
        protected int Messages;
        private readonly EventHandler answer;
        private readonly string dir = Path.Combine(Path.GetTempPath(), "swtable-" + Guid.NewGuid().ToString("N"));
        private static readonly string catalogue = Functions.tt_catalog;

        static Host()
        {
            HostSession.Out = new StringWriter();
            HostSession.LoadPlugin(typeof(ExtApp).Assembly);
        }

        protected Host()
        {
            Directory.CreateDirectory(dir);
            File.Copy(catalogue, Functions.tt_catalog = Path.Combine(dir, "c3d_switchtabledefs.xml"));
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "turnouts.json"), Path.Combine(dir, "turnouts.json"));
            Doc = HostSession.Open(Path.Combine(dir, "turnouts.json"));
            answer = (s, e) =>
            {
                Form box = Application.OpenForms.OfType<Form>().FirstOrDefault(x => x.Visible && x.Modal && !(x is CreateTable) && !(x is EditTable));
                if (box == null) return;
                Messages++;
                box.Controls.OfType<Button>().First().PerformClick();
            };
            Application.Idle += answer;
        }

        public void Dispose()
        {
            Application.Idle -= answer;
            HostSession.Quit();
            Directory.Delete(dir, true);
        }

        /// <summary>Adds a one-column preset "Yard" to the catalogue; returns the catalogue as it was.</summary>
        protected static string AddYardPreset()
        {
            var doc = new System.Xml.XmlDocument();
            doc.Load(Functions.tt_catalog);
            string before = doc.OuterXml;
            doc.DocumentElement.InnerXml += "<Yard><Attr0 name=\"Name\" proxyName=\"Name\" /></Yard>";
            doc.Save(Functions.tt_catalog);
            return before;
        }

        /// <summary>Runs c3d_switchtable: once its dialog shows, fill sets it up and Draw is clicked.</summary>
        protected static void RunDialog(Action<CreateTable> fill, params string[] answers)
        {
            EventHandler idle = null;
            idle = (s, e) =>
            {
                CreateTable f = Application.OpenForms.OfType<CreateTable>().FirstOrDefault(x => x.Visible);
                if (f == null) return;
                Application.Idle -= idle;
                fill(f);
                Find<Button>(f, "btnDraw").PerformClick();
            };
            Application.Idle += idle;
            HostSession.Run("c3d_switchtable", answers);
        }

        protected static T Find<T>(Control c, string name) where T : Control => (T)c.Controls.Find(name, true).Single();

        protected Table[] Tables()
        {
            using (Transaction tr = Doc.TransactionManager.StartTransaction())
            {
                var ms = (BlockTableRecord)tr.GetObject(Doc.Database.CurrentSpaceId, OpenMode.ForRead);
                return ms.Cast<ObjectId>().Select(id => tr.GetObject(id, OpenMode.ForRead)).OfType<Table>().ToArray();
            }
        }

        /// <summary>The values of one column of the table's data rows, by its header.</summary>
        protected static string[] Column(Table t, string header)
        {
            int c = Enumerable.Range(0, t.Columns.Count).Single(i => (string)t.Cells[0, i].Value == header);
            return Enumerable.Range(1, t.Rows.Count - 1).Select(r => (string)t.Cells[r, c].Value).ToArray();
        }

        protected static object XData(DBObject o, string app) => o.GetXDataForApplication(app)?.AsArray()[1].Value;
    }
}

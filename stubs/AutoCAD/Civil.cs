// Stand-in for the civil add-on's application object (Autodesk.Civil.ApplicationServices): the civil document
// of the current drawing, shared by 005 and 007 (each adds the members it reads in its own file).
using System.Runtime.CompilerServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.ApplicationServices
{
    public static partial class CivilApplication
    {
        /// <summary>The civil document of the current drawing (null without one).</summary>
        public static CivilDocument ActiveDocument =>
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument is var doc && doc != null
                ? CivilDocument.GetCivilDocument(doc.Database) : null;
    }

    /// <summary>The civil side of one drawing database.</summary>
    public sealed partial class CivilDocument
    {
        private static readonly ConditionalWeakTable<Database, CivilDocument> docs = new ConditionalWeakTable<Database, CivilDocument>();
        private CivilDocument(Database db) { Database = db; }
        internal Database Database { get; }

        public static CivilDocument GetCivilDocument(Database db) => docs.GetValue(db, d => new CivilDocument(d));
    }
}

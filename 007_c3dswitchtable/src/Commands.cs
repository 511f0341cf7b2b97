/*
 * Defines the c3d_switchtable command, which shows the CreateTable dialog modally, and the
 * extension entry point that starts the database watcher when the assembly loads. Initialize
 * builds a CDocManager, whose constructor hooks the open documents' databases, then calls Do so
 * documents opened later are hooked too.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Publishing;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Autodesk.Civil;
using Autodesk.Civil.ApplicationServices;
using Autodesk.AutoCAD.Colors;

namespace c3d_switchtable
{
    public class Commands
    {
        public Commands()
        {
        }

        /// <summary>
        /// Compares the current UTC time with a fixed UTC cutoff: returns false before it and true
        /// from it onward.
        /// </summary>
        private static bool IsExpired()
        {
            System.DateTime date = new System.DateTime(2015, 8, 1, 0, 0, 0, System.DateTimeKind.Utc);
            if (System.DateTime.Now.ToUniversalTime() < date)
            {
                return false;
            }
            else
            {
                return true;
            }
        }
        [CommandMethod("c3d_switchtable")]
        public static void SwitchTable()
        {
            // The using block disposes the dialog once ShowDialog returns.
            using (CreateTable form = new CreateTable())
            {
                form.ShowDialog();
            }
        }

        public static List<short> colors = new List<short> { -1, -2, 1, 2, 3, 4, 5, 6, 7, -3 };
    }

    public class ExtApp : Autodesk.AutoCAD.Runtime.IExtensionApplication
    {
        public static CDocManager m_dbWatcher;
        public ExtApp()
        { }
        public void Initialize()
        {
            // Any failure during setup is swallowed, so loading continues without the watcher.
            try
            {
                ExtApp.m_dbWatcher = new CDocManager();
                ExtApp.m_dbWatcher.Do();
            }
            catch { }
        }
        public void Terminate()
        { }
    }
}

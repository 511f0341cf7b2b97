// Stand-in for the CAD host's loading of native ARX applications (ObjectARX), as 007's companion C3D_TurnOut.arx
// needs it: the host loads each *.arx beside a plug-in it loads and hands it, with acrxEntryPoint(kInitAppMsg,
// calls), the few calls through which the application reads and writes the working drawing (see
// stubs/C3D_TurnOut/C3D_TurnOut.c for their C side).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices;

namespace Autodesk.AutoCAD.Runtime
{
    internal static class ArxApplications
    {
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)] private delegate long NextFn(long h);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)] private delegate int XDataFn(long h, [MarshalAs(UnmanagedType.LPStr)] string app, IntPtr real, IntPtr str, int cap);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)] private delegate int SetRealFn(long h, [MarshalAs(UnmanagedType.LPStr)] string app, double value);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)] private delegate int PathFn(long h, IntPtr xy, int cap, IntPtr startStation);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)] private delegate int NameFn(long h, IntPtr buf, int cap);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)] private delegate int EntryPointFn(int msg, IntPtr calls);

        [DllImport("libdl.so.2")] private static extern IntPtr dlopen(string file, int mode);
        [DllImport("libdl.so.2")] private static extern IntPtr dlsym(IntPtr handle, string name);

        private const int kInitAppMsg = 1, RTLD_NOW = 2;
        private static readonly HashSet<string> loaded = new HashSet<string>(StringComparer.Ordinal);
        // Kept alive for as long as the native side may call them.
        private static readonly Delegate[] calls = { new NextFn(Next), new XDataFn(XData), new SetRealFn(SetReal), new PathFn(PathOf), new NameFn(NameOf) };
        private static IntPtr table;

        /// <summary>Loads each ARX application in the plug-in's folder once; one that cannot be loaded is reported.</summary>
        internal static void LoadBeside(Assembly plugin)
        {
            string dir = Path.GetDirectoryName(plugin.Location);
            if (string.IsNullOrEmpty(dir)) return;
            foreach (string file in Directory.GetFiles(dir, "*.arx"))
            {
                // A file is recorded by its full path before loading is tried, so each path is
                // tried at most once, even when loading it fails and is reported.
                if (!loaded.Add(Path.GetFullPath(file))) continue;
                try
                {
                    // The stub opens each *.arx with dlopen from libdl.so.2 and RTLD_NOW, so it
                    // loads Linux shared objects, where the Windows host loads ARX applications as
                    // DLLs.
                    IntPtr lib = dlopen(Path.GetFullPath(file), RTLD_NOW);
                    IntPtr entry = lib == IntPtr.Zero ? IntPtr.Zero : dlsym(lib, "acrxEntryPoint");
                    if (entry == IntPtr.Zero) throw new Exception(ErrorStatus.InvalidInput, "no acrxEntryPoint");
                    // The call table is built on the first successful lookup and handed unchanged
                    // to every later application.
                    if (table == IntPtr.Zero)
                    {
                        table = Marshal.AllocHGlobal(IntPtr.Size * calls.Length);
                        for (int i = 0; i < calls.Length; i++) Marshal.WriteIntPtr(table, i * IntPtr.Size, Marshal.GetFunctionPointerForDelegate(calls[i]));
                    }
                    ((EntryPointFn)Marshal.GetDelegateForFunctionPointer(entry, typeof(EntryPointFn)))(kInitAppMsg, table);
                }
                catch (System.Exception e)
                {
                    ApplicationServices.HostSession.Out.WriteLine("Cannot load " + file + ": " + e.Message);
                }
            }
        }

        private static Database Db => HostApplicationServices.WorkingDatabase;
        private static DBObject Find(long h) => Db?.Find(h) is DBObject o && !o.IsErased ? o : null;

        private static long Next(long h)
        {
            Database db = Db;
            if (db == null) return 0;
            return db.objects.Values.OfType<Entity>().FirstOrDefault(e => e.handle > h && !e.IsErased && e.OwnerId == db.ModelSpaceId)?.handle ?? 0;
        }

        private static int XData(long h, string app, IntPtr real, IntPtr str, int cap)
        {
            TypedValue[] values = Find(h)?.GetXDataForApplication(app)?.AsArray();
            if (values == null || values.Length < 2) return 0;
            TypedValue v = values[1];
            if (v.Value is string s) WriteString(s, str, cap);
            else if (v.Value is IConvertible) Marshal.Copy(new[] { Convert.ToDouble(v.Value) }, 0, real, 1);
            return v.TypeCode;
        }

        /// <summary>Sets the first real of the application's XData (adding it when there is none), in its own
        /// transaction, so that the change raises ObjectModified like any edit.</summary>
        private static int SetReal(long h, string app, double value)
        {
            DBObject o = Find(h);
            if (o == null) return 0;
            using (OpenCloseTransaction tr = Db.TransactionManager.StartOpenCloseTransaction())
            {
                tr.GetObject(o.ObjectId, OpenMode.ForWrite);
                List<TypedValue> group = o.GetXDataForApplication(app)?.AsArray().ToList() ?? new List<TypedValue> { new TypedValue((int)DxfCode.ExtendedDataRegAppName, app) };
                int i = group.FindIndex(v => v.TypeCode == (short)DxfCode.ExtendedDataReal);
                if (i < 0) group.Add(new TypedValue((int)DxfCode.ExtendedDataReal, value));
                else group[i] = new TypedValue((int)DxfCode.ExtendedDataReal, value);
                o.XData = new ResultBuffer(group.ToArray());
                tr.Commit();
            }
            return 1;
        }

        private static int PathOf(long h, IntPtr xy, int cap, IntPtr startStation)
        {
            List<Point2d> pts;
            double start = 0;
            switch (Find(h))
            {
                case Line l: pts = new List<Point2d> { new Point2d(l.StartPoint.X, l.StartPoint.Y), new Point2d(l.EndPoint.X, l.EndPoint.Y) }; break;
                case Polyline p: pts = Enumerable.Range(0, p.NumberOfVertices).Select(p.GetPoint2dAt).ToList(); break;
                case Alignment a: pts = a.path; start = a.StartingStation; break;
                default: return 0;
            }
            int n = Math.Min(cap, pts.Count);
            double[] flat = pts.Take(n).SelectMany(p => new[] { p.X, p.Y }).ToArray();
            if (n > 0) Marshal.Copy(flat, 0, xy, flat.Length);
            Marshal.Copy(new[] { start }, 0, startStation, 1);
            return n;
        }

        private static int NameOf(long h, IntPtr buf, int cap)
        {
            if (!(Find(h) is Alignment a)) return 0;
            WriteString(a.Name, buf, cap);
            return 1;
        }

        private static void WriteString(string s, IntPtr buf, int cap)
        {
            if (cap <= 0) return;
            byte[] b = Encoding.UTF8.GetBytes(s);
            int n = Math.Min(b.Length, cap - 1);
            Marshal.Copy(b, 0, buf, n);
            Marshal.WriteByte(buf, n, 0);
        }
    }
}

// Stand-in for the CAD host program, only its part in starting a plug-in: AcadHost.exe PLUGIN.dll [DRAWING.json]
// opens the drawing file, loads the plug-in (IExtensionApplication.Initialize, CommandMethod names), runs a
// WinForms message loop so palettes and dialogs are real windows, and reads standard input: a line is a command
// name or, while a command prompts, the answer. At the end of input it raises QuitWillStart, writes the drawing
// back, lists its objects one a line and exits. Nothing is drawn: there is no graphics screen.
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Application = System.Windows.Forms.Application;

namespace AcadHost
{
    internal static class Program
    {
        [STAThread]
        private static int Main(string[] args)
        {
            if (args.Length < 1 || args.Length > 2)
            {
                Console.Error.WriteLine("usage: AcadHost.exe PLUGIN.dll [DRAWING.json]");
                return 2;
            }
            Application.EnableVisualStyles();
            HostSession.EchoInput = Console.IsInputRedirected;
            HostSession.Open(args.Length > 1 ? args[1] : null);
            string plugin = Path.GetFullPath(args[0]);
            HostSession.LoadPlugin(Assembly.LoadFrom(plugin));
            Console.WriteLine("Loaded " + Path.GetFileName(plugin) + ": " + string.Join(", ", HostSession.CommandNames));

            // Commands run on this (UI) thread; the input is read on a background thread.
            HostSession.StartReading(Console.In);
            var timer = new Timer { Interval = 20 };
            timer.Tick += (s, e) =>
            {
                if (HostSession.Step()) return;
                timer.Stop();
                try { HostSession.Quit(); }
                catch (Exception ex) { Console.WriteLine("Error on quitting: " + ex); }
                Application.ExitThread();
            };
            timer.Start();
            Application.Run();
            return 0;
        }
    }
}

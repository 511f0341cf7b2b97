// Stand-in for the CAD host's palette window (Autodesk.AutoCAD.Windows) used by 005: a PaletteSet is a real
// floating WinForms window that holds the added pages as tabs; closing it hides it, as the host does.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Windows
{
    [Flags]
    public enum DockSides
    {
        None = 0,
        Left = 0x1000,
        Right = 0x2000,
        Top = 0x4000,
        Bottom = 0x8000,
    }

    public enum StateEventIndex
    {
        Show = 0,
        Hide = 1,
    }

    public partial class PaletteSetStateEventArgs : EventArgs
    {
        public PaletteSetStateEventArgs(StateEventIndex newState) { NewState = newState; }
        public StateEventIndex NewState { get; }
    }

    public delegate void PaletteSetStateEventHandler(object sender, PaletteSetStateEventArgs e);

    /// <summary>A host window the plug-in can focus.</summary>
    public partial class Window
    {
        internal Form Form { get; set; }
        public void Focus() { if (Form != null && Form.Visible) Form.Activate(); }
    }

    public partial class Palette
    {
        internal Palette(string name, Control control) { Name = name; Control = control; }
        public string Name { get; }
        internal Control Control { get; }
    }

    /// <summary>A floating window of tabbed pages. Visible shows or hides it; each change raises StateChanged
    /// (Show after showing, Hide after hiding; a hide by the window's close box is raised while Visible is still
    /// true and the window hides after it).</summary>
    public partial class PaletteSet : Window
    {
        readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };

        public PaletteSet(string name)
        {
            Name = name;
            Form = new Form { Text = name, Size = new Size(1000, 360), ShowInTaskbar = false, StartPosition = FormStartPosition.Manual, Location = new System.Drawing.Point(40, 40) };
            Form.Controls.Add(tabs);
            Form.FormClosing += (s, e) =>
            {
                if (e.CloseReason != CloseReason.UserClosing) return;
                e.Cancel = true;
                StateChanged?.Invoke(this, new PaletteSetStateEventArgs(StateEventIndex.Hide));
                Form.Hide();
            };
        }

        public string Name { get; }
        public DockSides DockEnabled { get; set; } = DockSides.Left | DockSides.Right | DockSides.Top | DockSides.Bottom;
        /// <summary>The stand-in's palette always floats.</summary>
        public DockSides Dock { get; set; } = DockSides.None;
        public event PaletteSetStateEventHandler StateChanged;

        public Palette Add(string name, Control control)
        {
            var page = new TabPage(name);
            control.Dock = DockStyle.Fill;
            page.Controls.Add(control);
            tabs.TabPages.Add(page);
            return new Palette(name, control);
        }

        public bool Visible
        {
            get => Form.Visible;
            set
            {
                if (value == Form.Visible) return;
                if (value) Form.Show(); else Form.Hide();
                StateChanged?.Invoke(this, new PaletteSetStateEventArgs(value ? StateEventIndex.Show : StateEventIndex.Hide));
            }
        }
    }
}

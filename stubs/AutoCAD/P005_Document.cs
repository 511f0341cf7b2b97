// Stand-in for the parts of the CAD host's document and command line that only 005 uses: the drawing
// window (focus) and the current view (its centre and size), which starts at the origin.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document
    {
        private Windows.Window window;
        /// <summary>The drawing's window; there is no drawing window to show, so focusing it does nothing.</summary>
        public Windows.Window Window => window ?? (window = new Windows.Window());
        /// <summary>Documents compare as the same open drawing.</summary>
        public static bool operator ==(Document a, Document b) => ReferenceEquals(a, b);
        public static bool operator !=(Document a, Document b) => !ReferenceEquals(a, b);
        public override bool Equals(object obj) => ReferenceEquals(this, obj);
        public override int GetHashCode() => System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this);
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Editor
    {
        private ViewTableRecord view;
        public ViewTableRecord GetCurrentView() => view ?? (view = new ViewTableRecord { CenterPoint = Point2d.Origin, Width = 100, Height = 100 });
        public void SetCurrentView(ViewTableRecord value) => view = value;
    }
}

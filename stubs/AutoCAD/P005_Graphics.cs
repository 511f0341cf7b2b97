// Stand-in for the CAD host's graphics layer used by 005 (Autodesk.AutoCAD.GraphicsInterface and the
// overrule switch in Autodesk.AutoCAD.Runtime): there is no renderer, so transients and overrules are only
// recorded as they are given.
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;

namespace Autodesk.AutoCAD.Runtime
{
    public abstract partial class Overrule : RXObject
    {
        internal static readonly List<KeyValuePair<RXClass, Overrule>> added = new List<KeyValuePair<RXClass, Overrule>>();
        public static bool Overruling { get; set; }
        public static void AddOverrule(RXClass targetClass, Overrule overrule, bool addAtLast) => added.Add(new KeyValuePair<RXClass, Overrule>(targetClass, overrule));
    }
}

namespace Autodesk.AutoCAD.GraphicsInterface
{
    public enum TransientDrawingMode
    {
        DirectShortTerm = 0,
        Highlight = 1,
        DirectTopmost = 2,
        Main = 3,
        Sprite = 4,
        Contrast = 5,
    }

    public partial class SubEntityTraits
    {
        public short Color { get; set; }
    }

    /// <summary>What a drawable is drawn on; here it only keeps the traits it is given.</summary>
    public partial class WorldDraw
    {
        public SubEntityTraits SubEntityTraits { get; } = new SubEntityTraits();
    }

    public abstract partial class DrawableOverrule : Runtime.Overrule
    {
        public virtual bool WorldDraw(Drawable drawable, WorldDraw wd) => true;
    }

    /// <summary>Keeps the temporary graphics the plug-in adds until it erases them.</summary>
    public partial class TransientManager : Runtime.RXObject
    {
        public static TransientManager CurrentTransientManager { get; } = new TransientManager();
        internal readonly List<Drawable> transients = new List<Drawable>();
        public bool AddTransient(Drawable drawable, TransientDrawingMode mode, int subDrawingMode, IntegerCollection viewportNumbers)
        {
            transients.Add(drawable);
            return true;
        }
        public void UpdateTransient(Drawable drawable, IntegerCollection viewportNumbers) { }
        public bool EraseTransient(Drawable drawable, IntegerCollection viewportNumbers) => transients.Remove(drawable);
    }
}

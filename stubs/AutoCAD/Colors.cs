// Stand-in for the CAD host's colour type (Autodesk.AutoCAD.Colors): an index colour (ACI 0..256, 256 =
// by layer, 0 = by block) or a true colour, as 005, 006 and 007 set and read it.
using System;

namespace Autodesk.AutoCAD.Colors
{
    public enum ColorMethod
    {
        ByLayer = 192,
        ByBlock = 193,
        ByColor = 194,
        ByAci = 195,
        ByPen = 196,
        Foreground = 197,
        LayerOff = 198,
        LayerFrozen = 199,
        None = 200,
    }

    public sealed partial class Color
    {
        private Color(ColorMethod method, short index, byte r, byte g, byte b)
        {
            ColorMethod = method; colorIndex = index; Red = r; Green = g; Blue = b;
        }
        private readonly short colorIndex;

        public ColorMethod ColorMethod { get; }
        public byte Red { get; }
        public byte Green { get; }
        public byte Blue { get; }
        public bool IsByLayer => ColorMethod == ColorMethod.ByLayer;
        public bool IsByBlock => ColorMethod == ColorMethod.ByBlock;
        public bool IsByAci => ColorMethod == ColorMethod.ByAci;

        /// <summary>The index colour: 256 by layer, 0 by block, 1..255 ACI; a true colour gives -1.</summary>
        public short ColorIndex => colorIndex;

        public static Color FromRgb(byte red, byte green, byte blue) => new Color(ColorMethod.ByColor, -1, red, green, blue);

        /// <summary>ByColor with an index 1..255 is an index colour, as in the host.</summary>
        public static Color FromColorIndex(ColorMethod colorMethod, short colorIndex)
        {
            if (colorMethod == ColorMethod.ByLayer) return new Color(ColorMethod.ByLayer, 256, 0, 0, 0);
            if (colorMethod == ColorMethod.ByBlock) return new Color(ColorMethod.ByBlock, 0, 0, 0, 0);
            if (colorIndex < 0 || colorIndex > 256) throw new ArgumentOutOfRangeException(nameof(colorIndex));
            if (colorIndex == 256) return new Color(ColorMethod.ByLayer, 256, 0, 0, 0);
            if (colorIndex == 0) return new Color(ColorMethod.ByBlock, 0, 0, 0, 0);
            System.Drawing.Color c = AciToRgb(colorIndex);
            return new Color(ColorMethod.ByAci, colorIndex, c.R, c.G, c.B);
        }

        /// <summary>The RGB value; by layer and by block show as white.</summary>
        public System.Drawing.Color ColorValue =>
            ColorMethod == ColorMethod.ByLayer || ColorMethod == ColorMethod.ByBlock
                ? System.Drawing.Color.FromArgb(255, 255, 255)
                : System.Drawing.Color.FromArgb(Red, Green, Blue);

        public override bool Equals(object obj) => obj is Color c && c.ColorMethod == ColorMethod && c.colorIndex == colorIndex && c.Red == Red && c.Green == Green && c.Blue == Blue;
        public override int GetHashCode() => ((int)ColorMethod << 24) ^ (colorIndex << 8) ^ (Red << 16) ^ (Green << 8) ^ Blue;
        public override string ToString() =>
            ColorMethod == ColorMethod.ByLayer ? "BYLAYER" : ColorMethod == ColorMethod.ByBlock ? "BYBLOCK"
            : colorIndex > 0 ? colorIndex.ToString() : Red + "," + Green + "," + Blue;

        /// <summary>The host's index palette: 1..9 fixed, 10..249 hue rows of ten shades, 250..255 greys.</summary>
        internal static System.Drawing.Color AciToRgb(int i)
        {
            int[][] basic = { null, new[] { 255, 0, 0 }, new[] { 255, 255, 0 }, new[] { 0, 255, 0 }, new[] { 0, 255, 255 },
                new[] { 0, 0, 255 }, new[] { 255, 0, 255 }, new[] { 255, 255, 255 }, new[] { 128, 128, 128 }, new[] { 192, 192, 192 } };
            if (i >= 1 && i <= 9) return System.Drawing.Color.FromArgb(basic[i][0], basic[i][1], basic[i][2]);
            if (i >= 250) { int g = new[] { 51, 91, 132, 173, 214, 255 }[i - 250]; return System.Drawing.Color.FromArgb(g, g, g); }
            double hue = (i / 10 - 1) * 15.0;
            double value = new[] { 1.0, 1.0, 0.8, 0.8, 0.6, 0.6, 0.5, 0.5, 0.3, 0.3 }[i % 10];
            double sat = i % 2 == 0 ? 1.0 : 0.5;
            double h = hue / 60, f = h - Math.Floor(h);
            double p = value * (1 - sat), q = value * (1 - sat * f), t = value * (1 - sat * (1 - f));
            double r, gr, b;
            switch ((int)Math.Floor(h) % 6)
            {
                case 0: r = value; gr = t; b = p; break;
                case 1: r = q; gr = value; b = p; break;
                case 2: r = p; gr = value; b = t; break;
                case 3: r = p; gr = q; b = value; break;
                case 4: r = t; gr = p; b = value; break;
                default: r = value; gr = p; b = q; break;
            }
            return System.Drawing.Color.FromArgb((int)Math.Round(r * 255), (int)Math.Round(gr * 255), (int)Math.Round(b * 255));
        }
    }
}

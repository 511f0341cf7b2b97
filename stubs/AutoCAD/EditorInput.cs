// Stand-in for the CAD host's command line (Autodesk.AutoCAD.EditorInput): messages and prompts as 005 and 007
// use them. A prompt is written to the output and answered by the next input line of the host program:
// a point "x,y[,z]", a number, a keyword, an entity handle (hex, optionally a space and the picked point),
// an empty line for Enter, or ESC to cancel. Nothing is picked on screen: there is no renderer.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.EditorInput
{
    public enum PromptStatus
    {
        Cancel = -5002,
        Error = -5001,
        Keyword = -5005,
        None = 5000,
        Modeless = 5027,
        Other = 5028,
        OK = 5100,
    }

    public partial class Keyword
    {
        internal Keyword(string globalName, string localName, string displayName, bool visible, bool enabled)
        {
            GlobalName = globalName; LocalName = localName; DisplayName = displayName; Visible = visible; Enabled = enabled;
        }
        public string GlobalName { get; set; }
        public string LocalName { get; set; }
        public string DisplayName { get; set; }
        public bool Visible { get; set; }
        public bool Enabled { get; set; }
    }

    public partial class KeywordCollection : IEnumerable
    {
        private readonly List<Keyword> list = new List<Keyword>();
        public void Add(string globalName) => Add(globalName, globalName, globalName, true, true);
        public void Add(string globalName, string localName) => Add(globalName, localName, localName, true, true);
        public void Add(string globalName, string localName, string displayName) => Add(globalName, localName, displayName, true, true);
        public void Add(string globalName, string localName, string displayName, bool visible, bool enabled) =>
            list.Add(new Keyword(globalName, localName, displayName, visible, enabled));
        public void Clear() => list.Clear();
        public int Count => list.Count;
        public Keyword this[int index] => list[index];
        public string Default { get; set; }
        public IEnumerator GetEnumerator() => list.GetEnumerator();

        /// <summary>"[A/B/C]" of the visible keywords, with the default as "&lt;A&gt;" unless showNoDefault.</summary>
        public string GetDisplayString(bool showNoDefault)
        {
            List<Keyword> shown = list.Where(k => k.Visible).ToList();
            if (shown.Count == 0) return "";
            string s = "[" + string.Join("/", shown.Select(k => k.DisplayName)) + "]";
            return !showNoDefault && !string.IsNullOrEmpty(Default) ? s + " <" + Default + ">" : s;
        }

        /// <summary>The keyword the text names: global or local name, or a unique start of one (case-insensitive).</summary>
        internal Keyword Match(string text)
        {
            if (text.Length == 0) return null;
            List<Keyword> on = list.Where(k => k.Enabled).ToList();
            Keyword k0 = on.FirstOrDefault(k => string.Equals(k.GlobalName, text, StringComparison.OrdinalIgnoreCase) || string.Equals(k.LocalName, text, StringComparison.OrdinalIgnoreCase));
            if (k0 != null) return k0;
            List<Keyword> starts = on.Where(k => k.LocalName.StartsWith(text, StringComparison.OrdinalIgnoreCase)).ToList();
            return starts.Count == 1 ? starts[0] : null;
        }
    }

    public abstract partial class PromptOptions
    {
        protected PromptOptions(string message) { Message = message; }
        public string Message { get; set; }
        public KeywordCollection Keywords { get; } = new KeywordCollection();
        public bool AppendKeywordsToMessage { get; set; } = true;

        /// <summary>Message with "[A/B]" keywords in it; globalKeywords names them, space-separated, in the same order.</summary>
        public void SetMessageAndKeywords(string messageAndKeywords, string globalKeywords)
        {
            Match m = Regex.Match(messageAndKeywords, @"\[([^\]]*)\]");
            string[] globals = globalKeywords.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            string[] locals = m.Success ? m.Groups[1].Value.Split('/') : globals;
            Keywords.Clear();
            for (int i = 0; i < globals.Length; i++) Keywords.Add(globals[i], i < locals.Length ? locals[i] : globals[i]);
            Message = messageAndKeywords;
            AppendKeywordsToMessage = false;
        }

        internal string FullMessage => AppendKeywordsToMessage && Keywords.Count > 0 ? Message + " " + Keywords.GetDisplayString(false) : Message;
    }

    public partial class PromptPointOptions : PromptOptions
    {
        public PromptPointOptions(string message) : base(message) { }
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
        public bool UseDashedLine { get; set; }
        public bool AllowNone { get; set; }
        public bool AllowArbitraryInput { get; set; }
        public bool LimitsChecked { get; set; }
    }

    public partial class PromptCornerOptions : PromptOptions
    {
        public PromptCornerOptions(string message, Point3d basePoint) : base(message) { BasePoint = basePoint; }
        public Point3d BasePoint { get; set; }
        public bool UseDashedLine { get; set; }
        public bool AllowNone { get; set; }
    }

    public partial class PromptDistanceOptions : PromptOptions
    {
        public PromptDistanceOptions(string message) : base(message) { }
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
        public bool UseDashedLine { get; set; }
        public bool AllowNone { get; set; }
        public bool AllowNegative { get; set; }
        public bool AllowZero { get; set; } = true;
        public bool Only2d { get; set; }
        public double DefaultValue { get; set; }
        public bool UseDefaultValue { get; set; }
    }

    public partial class PromptAngleOptions : PromptOptions
    {
        public PromptAngleOptions(string message) : base(message) { }
        public bool AllowArbitraryInput { get; set; }
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
        public bool UseDashedLine { get; set; }
        public bool AllowNone { get; set; }
        public bool AllowZero { get; set; } = true;
        public double DefaultValue { get; set; }
        public bool UseDefaultValue { get; set; }
    }

    public partial class PromptStringOptions : PromptOptions
    {
        public PromptStringOptions(string message) : base(message) { }
        public bool AllowSpaces { get; set; }
        public string DefaultValue { get; set; }
        public bool UseDefaultValue { get; set; }
    }

    public partial class PromptEntityOptions : PromptOptions
    {
        internal readonly List<KeyValuePair<Type, bool>> allowed = new List<KeyValuePair<Type, bool>>();
        internal string rejectMessage = "\nThe object is not of an allowed type.";

        public PromptEntityOptions(string message) : base(message) { }
        public bool AllowNone { get; set; }
        /// <summary>
        /// This flag is read nowhere in this stub, so an entity on a locked layer can be picked
        /// here whatever it is set to. AutoCAD instead refuses such an entity unless this is true.
        /// </summary>
        public bool AllowObjectOnLockedLayer { get; set; }
        public void SetRejectMessage(string message) => rejectMessage = message;
        /// <summary>
        /// This stub adds the class without checking for a reject message, and falls back to its
        /// built-in rejectMessage text when SetRejectMessage was never called. AutoCAD throws when
        /// AddAllowedClass is called before SetRejectMessage.
        /// </summary>
        public void AddAllowedClass(Type type, bool exactMatch) => allowed.Add(new KeyValuePair<Type, bool>(type, exactMatch));
        public void RemoveAllowedClass(Type type) => allowed.RemoveAll(p => p.Key == type);

        internal bool Allows(Type t) => allowed.Count == 0 || allowed.Any(p => p.Value ? t == p.Key : p.Key.IsAssignableFrom(t));
    }

    public partial class PromptResult
    {
        internal PromptResult(PromptStatus status, string stringResult) { Status = status; StringResult = stringResult; }
        public PromptStatus Status { get; }
        public string StringResult { get; }
        public override string ToString() => "(" + Status + "," + StringResult + ")";
    }

    public partial class PromptPointResult : PromptResult
    {
        internal PromptPointResult(PromptStatus status, string s, Point3d value) : base(status, s) { Value = value; }
        public Point3d Value { get; }
    }

    public partial class PromptDoubleResult : PromptResult
    {
        internal PromptDoubleResult(PromptStatus status, string s, double value) : base(status, s) { Value = value; }
        public double Value { get; }
    }

    public partial class PromptEntityResult : PromptResult
    {
        internal PromptEntityResult(PromptStatus status, string s, ObjectId id, Point3d picked) : base(status, s) { ObjectId = id; PickedPoint = picked; }
        public ObjectId ObjectId { get; }
        public Point3d PickedPoint { get; }
    }

    /// <summary>The command line of a document.</summary>
    public sealed partial class Editor
    {
        internal Editor(Document document) { Document = document; }
        public Document Document { get; }

        public void WriteMessage(string message, params object[] parameter) =>
            HostSession.Out.Write(parameter == null || parameter.Length == 0 ? message : string.Format(message, parameter));

        /// <summary>Writes the prompt and returns the next input line (null at the end of input, i.e. Cancel).</summary>
        internal static string Ask(string prompt)
        {
            string p = (prompt ?? "").TrimEnd();
            HostSession.Out.Write(p.EndsWith(":") ? p + " " : p + ": ");
            string line = HostSession.NextLine();
            if (line == null || HostSession.EchoInput) HostSession.Out.WriteLine(line);
            return line?.Trim();
        }

        internal static bool IsCancel(string line) => line == null || line == "ESC";

        /// <summary>"x,y" or "x,y,z" (invariant numbers).</summary>
        internal static bool TryPoint(string s, out Point3d p)
        {
            p = Point3d.Origin;
            // Only absolute "x,y" or "x,y,z" input is read here, so relative "@dx,dy" and polar
            // "dist<angle" entries fail as invalid points, unlike AutoCAD, which accepts both
            // forms at a point prompt.
            string[] parts = s.Split(',');
            if (parts.Length < 2 || parts.Length > 3) return false;
            var v = new double[3];
            for (int i = 0; i < parts.Length; i++)
                if (!TryNumber(parts[i], out v[i])) return false;
            p = new Point3d(v[0], v[1], v[2]);
            return true;
        }

        internal static bool TryNumber(string s, out double d) =>
            double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out d);

        /// <summary>Decimal degrees, or degrees-minutes-seconds like 45d30'15", into radians.</summary>
        internal static bool TryAngle(string s, out double radians)
        {
            radians = 0;
            if (TryNumber(s, out double deg)) { radians = deg * Math.PI / 180; return true; }
            Match m = Regex.Match(s, "^(-?\\d+(?:\\.\\d+)?)d(?:(\\d+(?:\\.\\d+)?)')?(?:(\\d+(?:\\.\\d+)?)\")?$");
            if (!m.Success) return false;
            double d = double.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture);
            double min = m.Groups[2].Success ? double.Parse(m.Groups[2].Value, CultureInfo.InvariantCulture) : 0;
            double sec = m.Groups[3].Success ? double.Parse(m.Groups[3].Value, CultureInfo.InvariantCulture) : 0;
            radians = Math.Sign(d == 0 ? 1 : d) * (Math.Abs(d) + min / 60 + sec / 3600) * Math.PI / 180;
            return true;
        }

        public PromptPointResult GetPoint(string message) => GetPoint(new PromptPointOptions(message));

        public PromptPointResult GetPoint(PromptPointOptions options)
        {
            while (true)
            {
                string line = Ask(options.FullMessage);
                if (IsCancel(line)) return new PromptPointResult(PromptStatus.Cancel, null, Point3d.Origin);
                if (line.Length == 0) { if (options.AllowNone) return new PromptPointResult(PromptStatus.None, "", Point3d.Origin); continue; }
                Keyword k = options.Keywords.Match(line);
                if (k != null) return new PromptPointResult(PromptStatus.Keyword, k.GlobalName, Point3d.Origin);
                if (TryPoint(line, out Point3d p)) return new PromptPointResult(PromptStatus.OK, null, p);
                if (options.AllowArbitraryInput) return new PromptPointResult(PromptStatus.Other, line, Point3d.Origin);
                WriteNote("Invalid point.");
            }
        }

        public PromptPointResult GetCorner(string message, Point3d basePoint) => GetCorner(new PromptCornerOptions(message, basePoint));

        public PromptPointResult GetCorner(PromptCornerOptions options)
        {
            while (true)
            {
                string line = Ask(options.FullMessage);
                if (IsCancel(line)) return new PromptPointResult(PromptStatus.Cancel, null, Point3d.Origin);
                if (line.Length == 0) { if (options.AllowNone) return new PromptPointResult(PromptStatus.None, "", Point3d.Origin); continue; }
                Keyword k = options.Keywords.Match(line);
                if (k != null) return new PromptPointResult(PromptStatus.Keyword, k.GlobalName, Point3d.Origin);
                if (TryPoint(line, out Point3d p)) return new PromptPointResult(PromptStatus.OK, null, p);
                WriteNote("Invalid point.");
            }
        }

        /// <summary>The two points a typed point gives to a distance or angle prompt: from the base point to it, or,
        /// without a base point, from it to a second point asked for. Null after Cancel, false for an invalid second point.</summary>
        private bool? PointPair(bool useBasePoint, Point3d basePoint, ref Point3d p, out Point3d from)
        {
            from = basePoint;
            if (useBasePoint) return true;
            from = p;
            string second = Ask("Specify second point");
            if (IsCancel(second)) return null;
            if (TryPoint(second, out p)) return true;
            WriteNote("Invalid point.");
            return false;
        }

        public PromptDoubleResult GetDistance(string message) => GetDistance(new PromptDistanceOptions(message));

        /// <summary>A number, or a point: the distance from the base point (or from a second point asked for).</summary>
        public PromptDoubleResult GetDistance(PromptDistanceOptions options)
        {
            while (true)
            {
                string line = Ask(options.FullMessage);
                if (IsCancel(line)) return new PromptDoubleResult(PromptStatus.Cancel, null, 0);
                if (line.Length == 0)
                {
                    if (options.UseDefaultValue) return new PromptDoubleResult(PromptStatus.OK, null, options.DefaultValue);
                    if (options.AllowNone) return new PromptDoubleResult(PromptStatus.None, "", 0);
                    continue;
                }
                Keyword k = options.Keywords.Match(line);
                if (k != null) return new PromptDoubleResult(PromptStatus.Keyword, k.GlobalName, 0);
                double d;
                if (TryPoint(line, out Point3d p))
                {
                    bool? pair = PointPair(options.UseBasePoint, options.BasePoint, ref p, out Point3d from);
                    if (pair == null) return new PromptDoubleResult(PromptStatus.Cancel, null, 0);
                    if (pair == false) continue;
                    d = options.Only2d ? new Point2d(from.X, from.Y).GetDistanceTo(new Point2d(p.X, p.Y)) : from.DistanceTo(p);
                }
                else if (!TryNumber(line, out d)) { WriteNote("Requires numeric distance or two points."); continue; }
                if (d < 0 && !options.AllowNegative) { WriteNote("Value must be positive."); continue; }
                if (d == 0 && !options.AllowZero) { WriteNote("Value must be nonzero."); continue; }
                return new PromptDoubleResult(PromptStatus.OK, null, d);
            }
        }

        public PromptDoubleResult GetAngle(string message) => GetAngle(new PromptAngleOptions(message));

        /// <summary>Degrees (decimal or 45d30'15") in, radians out; or a point, whose direction from the base point
        /// (or from a second point asked for) is the angle.</summary>
        public PromptDoubleResult GetAngle(PromptAngleOptions options)
        {
            while (true)
            {
                string line = Ask(options.FullMessage);
                if (IsCancel(line)) return new PromptDoubleResult(PromptStatus.Cancel, null, 0);
                if (line.Length == 0)
                {
                    if (options.UseDefaultValue) return new PromptDoubleResult(PromptStatus.OK, null, options.DefaultValue);
                    if (options.AllowNone) return new PromptDoubleResult(PromptStatus.None, "", 0);
                    continue;
                }
                Keyword k = options.Keywords.Match(line);
                if (k != null) return new PromptDoubleResult(PromptStatus.Keyword, k.GlobalName, 0);
                double a;
                if (TryPoint(line, out Point3d p))
                {
                    bool? pair = PointPair(options.UseBasePoint, options.BasePoint, ref p, out Point3d from);
                    if (pair == null) return new PromptDoubleResult(PromptStatus.Cancel, null, 0);
                    if (pair == false) continue;
                    a = new Vector2d(p.X - from.X, p.Y - from.Y).Angle;
                }
                else if (!TryAngle(line, out a))
                {
                    if (options.AllowArbitraryInput) return new PromptDoubleResult(PromptStatus.Other, line, 0);
                    WriteNote("Requires valid numeric angle or two points.");
                    continue;
                }
                if (a == 0 && !options.AllowZero) { WriteNote("Value must be nonzero."); continue; }
                return new PromptDoubleResult(PromptStatus.OK, null, a);
            }
        }

        public PromptResult GetString(string message) => GetString(new PromptStringOptions(message));

        public PromptResult GetString(PromptStringOptions options)
        {
            string line = Ask(options.FullMessage);
            if (IsCancel(line)) return new PromptResult(PromptStatus.Cancel, null);
            if (line.Length == 0 && options.UseDefaultValue) return new PromptResult(PromptStatus.OK, options.DefaultValue);
            if (!options.AllowSpaces && line.Contains(" ")) line = line.Substring(0, line.IndexOf(' '));
            return new PromptResult(PromptStatus.OK, line);
        }

        public PromptEntityResult GetEntity(string message) => GetEntity(new PromptEntityOptions(message));

        /// <summary>An entity by its handle, optionally followed by a space and the picked point.</summary>
        public PromptEntityResult GetEntity(PromptEntityOptions options)
        {
            while (true)
            {
                string line = Ask(options.FullMessage);
                if (IsCancel(line)) return new PromptEntityResult(PromptStatus.Cancel, null, ObjectId.Null, Point3d.Origin);
                if (line.Length == 0) { if (options.AllowNone) return new PromptEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin); continue; }
                Keyword k = options.Keywords.Match(line);
                if (k != null) return new PromptEntityResult(PromptStatus.Keyword, k.GlobalName, ObjectId.Null, Point3d.Origin);
                string[] parts = line.Split(new[] { ' ' }, 2, StringSplitOptions.RemoveEmptyEntries);
                Point3d picked = Point3d.Origin;
                DBObject obj = null;
                if (long.TryParse(parts[0], NumberStyles.HexNumber, CultureInfo.InvariantCulture, out long h)
                    && (parts.Length == 1 || TryPoint(parts[1], out picked)))
                    obj = Document.Database.Find(h);
                if (!(obj is Entity) || obj.IsErased || obj.OwnerId.IsNull) { WriteNote("Nothing selected."); continue; }
                if (!options.Allows(obj.GetType())) { WriteMessage(options.rejectMessage); continue; }
                return new PromptEntityResult(PromptStatus.OK, null, obj.ObjectId, picked);
            }
        }

        private void WriteNote(string note) => HostSession.Out.WriteLine(note);
    }
}

// Stand-in for the CAD host's angle converter (Autodesk.AutoCAD.Runtime.Converter) used by 005: angles in
// radians (counter-clockwise from east) to and from text in the host's angular unit formats.
using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace Autodesk.AutoCAD.Runtime
{
    public enum AngularUnitFormat
    {
        Degrees = 0,
        DegreesMinutesSeconds = 1,
        Gradians = 2,
        Radians = 3,
        SurveyorUnits = 4,
    }

    public static partial class Converter
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        /// <summary>Text of an angle (radians) in the given format; precision is the number of places as the
        /// host's angular precision counts them (for d-m-s: 0 degrees, 1-2 minutes, 3-4 seconds, then one more
        /// decimal of seconds per step). The angle is first brought into [0, 2π).</summary>
        public static string AngleToString(double value, AngularUnitFormat format, int precision)
        {
            double a = Normalize(value);
            switch (format)
            {
                case AngularUnitFormat.Degrees: return Num(a * 180 / Math.PI, precision);
                case AngularUnitFormat.Gradians: return Num(a * 200 / Math.PI, precision) + "g";
                case AngularUnitFormat.Radians: return Num(a, precision) + "r";
                case AngularUnitFormat.DegreesMinutesSeconds: return Dms(a * 180 / Math.PI, precision);
                case AngularUnitFormat.SurveyorUnits: return Bearing(a, precision);
            }
            throw new Exception(ErrorStatus.InvalidInput);
        }

        /// <summary>The angle (radians, in [0, 2π)) that the text gives in the given format; throws on text that
        /// is not in the format.</summary>
        public static double StringToAngle(string value, AngularUnitFormat format)
        {
            string s = (value ?? "").Trim().ToUpperInvariant();
            switch (format)
            {
                case AngularUnitFormat.SurveyorUnits: return Normalize(ParseBearing(s));
                case AngularUnitFormat.Gradians: return Normalize(ParseNumber(s.TrimEnd('G')) * Math.PI / 200);
                case AngularUnitFormat.Radians: return Normalize(ParseNumber(s.TrimEnd('R')));
                default: return Normalize(ParseDms(s) * Math.PI / 180);
            }
        }

        internal static double Normalize(double a)
        {
            a %= 2 * Math.PI;
            if (a < 0) a += 2 * Math.PI;
            return a >= 2 * Math.PI ? 0 : a;
        }

        static string Num(double v, int precision) => v.ToString("F" + Math.Max(0, precision), Inv);

        /// <summary>Degrees as d-m-s text without padding, e.g. 45d5'3". Rounding carries into minutes and degrees.</summary>
        static string Dms(double deg, int precision)
        {
            int secDecimals = Math.Max(0, precision - 4);
            if (precision <= 0) return Math.Round(deg).ToString(Inv) + "d";
            double unit = precision <= 2 ? 60 : 3600 * Math.Pow(10, secDecimals);
            double total = Math.Round(deg * unit);
            if (precision <= 2)
                return Math.Floor(total / 60).ToString(Inv) + "d" + (total % 60).ToString(Inv) + "'";
            double perMin = 60 * Math.Pow(10, secDecimals);
            double d = Math.Floor(total / (60 * perMin));
            double m = Math.Floor((total - d * 60 * perMin) / perMin);
            double s = (total - d * 60 * perMin - m * perMin) / Math.Pow(10, secDecimals);
            return d.ToString(Inv) + "d" + m.ToString(Inv) + "'" + s.ToString("F" + secDecimals, Inv) + "\"";
        }

        /// <summary>Surveyor's bearing, e.g. N 45d15'15" E; due north, east, south and west are N, E, S and W.</summary>
        static string Bearing(double a, int precision)
        {
            double deg = a * 180 / Math.PI;                  // counter-clockwise from east
            double azimuth = ((90 - deg) % 360 + 360) % 360; // clockwise from north
            string ns = azimuth <= 90 || azimuth >= 270 ? "N" : "S";
            double quad = ns == "N" ? (azimuth <= 90 ? azimuth : 360 - azimuth) : Math.Abs(180 - azimuth);
            string ew = ns == "N" ? (azimuth <= 90 ? "E" : "W") : (azimuth <= 180 ? "E" : "W");
            string text = Dms(quad, precision);
            if (Regex.IsMatch(text, "^0d(0'(0(\\.0+)?\")?)?$")) return ns;
            if (Regex.IsMatch(text, "^90d(0'(0(\\.0+)?\")?)?$")) return ew;
            return ns + " " + text + " " + ew;
        }

        static double ParseNumber(string s) => double.Parse(s, NumberStyles.Float, Inv);

        /// <summary>Degrees from "45.5", "45d", "45d15'", "45d15'30.5\"" (sign in front allowed).</summary>
        static double ParseDms(string s)
        {
            Match m = Regex.Match(s, "^([+-]?)(\\d*\\.?\\d+)\\s*(?:D\\s*(?:(\\d*\\.?\\d+)\\s*'\\s*(?:(\\d*\\.?\\d+)\\s*\"?)?)?)?$");
            if (!m.Success) throw new Exception(ErrorStatus.InvalidInput, "Not an angle: " + s);
            double deg = ParseNumber(m.Groups[2].Value);
            if (m.Groups[3].Success) deg += ParseNumber(m.Groups[3].Value) / 60;
            if (m.Groups[4].Success) deg += ParseNumber(m.Groups[4].Value) / 3600;
            return m.Groups[1].Value == "-" ? -deg : deg;
        }

        /// <summary>Radians counter-clockwise from east of a bearing "N 45d15'15\" E" (also N, E, S, W alone).</summary>
        static double ParseBearing(string s)
        {
            switch (s)
            {
                case "N": return Math.PI / 2;
                case "E": return 0;
                case "S": return 3 * Math.PI / 2;
                case "W": return Math.PI;
            }
            Match m = Regex.Match(s, "^([NS])\\s*(.+?)\\s*([EW])$");
            if (!m.Success) throw new Exception(ErrorStatus.InvalidInput, "Not a bearing: " + s);
            double quad = ParseDms(m.Groups[2].Value);
            if (quad < 0 || quad > 90) throw new Exception(ErrorStatus.InvalidInput, "Not a bearing: " + s);
            double azimuth = m.Groups[1].Value == "N" ? (m.Groups[3].Value == "E" ? quad : 360 - quad)
                                                      : (m.Groups[3].Value == "E" ? 180 - quad : 180 + quad);
            return (90 - azimuth) * Math.PI / 180;
        }
    }
}

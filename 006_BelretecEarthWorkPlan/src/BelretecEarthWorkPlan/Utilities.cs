/*
 * Static helpers for parsing degree-minute-second text into radians, turning numbers into rounded
 * or fixed-decimal strings, comparing doubles within a tolerance, and finding the Windows folder.
 * Others open a PDF page in Acrobat or a help topic, measure a polyline's 2D extents and convert
 * colors between AutoCAD, COM interop and GDI forms. The helpers are independent of each other and
 * share only public static fields (an error sentinel, constants, a base point and export settings)
 * that other code reads and writes. The nested list-box editor is the one stateful piece:
 * EditValue shows its list through the editor service, and a selection event closes it.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;
using System.Security.Permissions;
using System.Diagnostics;
using Microsoft.Win32;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.BELRETEC.Interop.UiLand;
using Autodesk.BELRETEC.Interop.Land;
using Exception = Autodesk.AutoCAD.Runtime.Exception;
using AcCmColor = Autodesk.AutoCAD.Colors.Color;
using GdiColor = System.Drawing.Color;
using Acad2DPolyline = Autodesk.AutoCAD.Interop.Common.AcadLWPolyline;
using System.Windows.Forms.Design;
using System.ComponentModel;

namespace BelretecEarthWorkPlan
{
    class Utilities
    {
        //Error value PStack
        public static int ERROR = -2;
        public const short VK_ESCAPE = 27;
        /// <summary>
        /// Fifteen significant digits, slightly short of Math.PI, so radians from StringToAngle2
        /// can differ from Math.PI-based conversions in the last digits.
        /// </summary>
        public const double PI = 3.14159265358979;

        public const double CancelValue = -99999.999;
        public static double trash_data = -99999.99;

        //3차원 배열 0(x), 1(y), 2(z)
        public static double[] BasePoint = new double[3];

        //내보내기시 각종 설정값들을 가짐.
        public static EO_Setting EarthWorkSetting = null;

        /// <summary>
        /// Parses degrees and returns radians: a plain number is taken as decimal degrees,
        /// otherwise the text is read by its degree marker, minutes mark (') and seconds mark (").
        /// Any text it cannot parse returns ERROR (-2) as is, without the radian conversion.
        /// </summary>
        public static double StringToAngle2(string angle)
        {
            double value;
            double nTemp = 0;
            string str_degree;
            double nMin = 0;
            string str_min;
            double nSec = 0;
            string str_sec;
            int nFind;
            // -1 when the leading unit is negative: the units after it then count the same way.
            double nSign = 1;

            try
            {
                // A bare number such as "45" succeeds here and skips all marker parsing; it
                // becomes about 0.7854 rad at the end.
                value = Convert.ToDouble(angle);

            }
            catch (System.Exception)
            {
                value = 0;
                nFind = angle.IndexOf(Properties.Resources.str_Utilities_DegreeSymbol);
                if (nFind != -1)
                {
                    str_degree = angle.Remove(nFind);
                    // True when the text before the marker is one character shorter than the
                    // input, i.e. a one-character marker ends it; degrees alone may then be
                    // fractional.
                    if (str_degree.Length == angle.Length - 1)
                    {
                        //degree 단위는 있지만 minute,second는 없는 경우
                        try
                        {
                            nTemp = Convert.ToDouble(str_degree);
                            value += nTemp;

                        }
                        catch (System.Exception)
                        {
                            return ERROR;
                        }

                    }
                    else
                    {
                        try
                        {
                            // With minutes or seconds following, degrees must be whole: ToInt32
                            // throws on "30.5" and the catch below returns ERROR.
                            nTemp = Convert.ToInt32(str_degree);
                            // Checked on the text, not on nTemp, so "-0" degrees still makes the
                            // minutes and seconds negative.
                            if (str_degree.Trim().StartsWith("-")) nSign = -1;
                            value += nTemp;
                            // Drops the degrees and the marker's first character; what remains
                            // must begin with the minutes.
                            angle = angle.Remove(0, nFind + 1);
                            //minute Setting
                            nFind = angle.IndexOf("'");
                            if (nFind != -1)
                            {
                                str_min = angle.Remove(nFind);
                                try
                                {
                                    nMin = Convert.ToInt32(str_min);
                                    // nMin is a double, so this division keeps its fraction: 30
                                    // minutes adds 0.5 with the sign of the degrees.
                                    value += nSign * nMin / 60;

                                    angle = angle.Remove(0, nFind + 1);
                                    //degree,minute단위는 있지만 second는 없는경우
                                    nFind = angle.IndexOf("\"");
                                    if (nFind != -1)
                                    {
                                        str_sec = angle.Remove(nFind);
                                        try
                                        {
                                            // Seconds may be fractional. Example: 30, the degree
                                            // marker, 15' and 36" gives 30 + 0.25 + 0.01 = 30.26
                                            // degrees, about 0.52814 rad after the final
                                            // conversion.
                                            nSec = Convert.ToDouble(str_sec);
                                            value += nSign * nSec / 3600;

                                            angle = angle.Remove(0, nFind + 1);
                                            // Any text after the seconds mark makes the whole
                                            // input invalid.
                                            if (angle.Length != 0) return ERROR;

                                        }
                                        catch (System.Exception)
                                        {
                                            return ERROR;
                                        }


                                    }
                                    else
                                    {
                                        if (angle.Length != 0) return ERROR;
                                    }


                                }
                                catch (System.Exception)
                                {
                                    return ERROR;
                                }

                            }
                            else
                            {
                                // Degrees followed by a seconds mark but no minutes mark are
                                // rejected, as is any other leftover text.
                                nFind = angle.IndexOf("\"");
                                if (nFind == -1)
                                {
                                    //spec failed..
                                    if (angle.Length != 0) return ERROR;
                                }
                                else return ERROR;

                            }

                        }
                        catch (System.Exception)
                        {
                            return ERROR;
                        }




                    }

                }
                else
                {
                    // No degree marker: the text is read as minutes, optionally followed by
                    // seconds, or as seconds alone.
                    nFind = angle.IndexOf("'");
                    if (nFind != -1)
                    {
                        str_min = angle.Remove(nFind);

                        // Only a trailing minutes mark: minutes may then be fractional and carry
                        // their own sign, e.g. "-90'" gives -1.5 degrees.
                        if (str_min.Length == angle.Length - 1)
                        {
                            //minute 단위는 있지만 seond 단위는 없는 경우

                            try
                            {
                                nMin = Convert.ToDouble(str_min);
                                value += nMin / 60;
                            }
                            catch (System.Exception)
                            {
                                return ERROR;
                            }



                        }
                        else
                        {
                            //minute,second 다 있는 경우
                            try
                            {
                                // With seconds following, minutes must be whole; nMin is a double,
                                // so nMin / 60 keeps its fraction (30' adds 0.5).
                                nMin = Convert.ToInt32(str_min);
                                // The minutes' sign carries to the seconds: -30'30" gives -0.5 -
                                // 0.00833 = -0.50833 degrees.
                                if (str_min.Trim().StartsWith("-")) nSign = -1;
                                value += nMin / 60;
                                angle = angle.Remove(0, nFind + 1);

                                //monute, second단위는 있지만 degree는 없는경우
                                nFind = angle.IndexOf("\"");
                                if (nFind != -1)
                                {
                                    str_sec = angle.Remove(nFind);
                                    try
                                    {
                                        nSec = Convert.ToDouble(str_sec);
                                        value += nSign * nSec / 3600;

                                        angle = angle.Remove(0, nFind + 1);
                                        if (angle.Length != 0) return ERROR;

                                    }
                                    catch (System.Exception)
                                    {
                                        return ERROR;
                                    }


                                }
                                else
                                {
                                    if (angle.Length != 0) return ERROR;
                                }
                            }
                            catch (System.Exception)
                            {
                                return ERROR;
                            }



                        }

                    }
                    else
                    {
                        // Seconds alone, e.g. 3600" is one degree; text with no marker at all
                        // returns ERROR.
                        nFind = angle.IndexOf("\"");
                        if (nFind != -1)
                        {
                            str_sec = angle.Remove(nFind);

                            try
                            {

                                nSec = Convert.ToDouble(str_sec);
                                value += nSec / 3600;

                                angle = angle.Remove(0, nFind + 1);
                                if (angle.Length != 0) return ERROR;

                            }
                            catch (System.Exception)
                            {
                                return ERROR;

                            }

                        }
                        else
                        {
                            //단위가 전혀 없는 경우
                            return ERROR;

                        }

                    }



                }


            }

            // Every parsed form is in degrees until here; only successful parses reach this
            // conversion.
            value *= (PI / 180);
            return value;
        }

        /// <summary>
        /// Cuts the system folder path at its last backslash, giving that folder's parent.
        /// </summary>
        public static string WindowsPath()
        {
            string path = Environment.GetFolderPath(Environment.SpecialFolder.System);
            path = path.Remove(path.LastIndexOf("\\"));
            return path;
        }
        /// <summary>
        /// Formats value with prec decimals. For round-down and round-up, it then moves the result
        /// by one unit of the last decimal when nearest rounding moved its magnitude the wrong way.
        /// </summary>
        public static string RoundVal(double value, int prec, BelretecRoundingType roundType)
        {
            string retValue = null;

            //Overflow..
            if (Math.Abs(value) < 10000000000.0)
            {

                double tmpValue = value;

                //1일경우는 반올림으로 처리한다.
                string strtemp = null;
                // Only prec 0 to 8 has a format; any other prec leaves strtemp null, and basic
                // rounding then returns null.
                switch (prec)
                {
                    case 0:
                        strtemp = tmpValue.ToString("#0");
                        break;
                    case 1:
                        strtemp = tmpValue.ToString("#0.0");
                        break;
                    case 2:
                        strtemp = tmpValue.ToString("#0.00");
                        break;
                    case 3:
                        strtemp = tmpValue.ToString("#0.000");
                        break;
                    case 4:
                        strtemp = tmpValue.ToString("#0.0000");
                        break;
                    case 5:
                        strtemp = tmpValue.ToString("#0.00000");
                        break;
                    case 6:
                        strtemp = tmpValue.ToString("#0.000000");
                        break;
                    case 7:
                        strtemp = tmpValue.ToString("#0.0000000");
                        break;
                    case 8:
                        strtemp = tmpValue.ToString("#0.00000000");
                        break;
                }


                // Round-down and round-up start from the nearest-rounded text and correct it by
                // one step of 10^-prec, e.g. 0.01 for prec 2.
                if (roundType != BelretecRoundingType.belretecRoundBasic)
                {

                    tmpValue = Convert.ToDouble(strtemp);
                    double roundvalue = Math.Pow(10, -1 * prec);

                    if (roundType == BelretecRoundingType.belretecRoundDown)
                    {
                        // Nearest rounding grew the magnitude, so step back toward zero: 2.346 at
                        // prec 2 formats as 2.35 and becomes 2.34. The step is taken on the
                        // magnitude and the sign restored, so -2.346 becomes -2.34.
                        if (Math.Abs(tmpValue) > Math.Abs(value))
                        {
                            tmpValue = Math.Abs(tmpValue) - roundvalue;
                            if (value < 0) tmpValue = -1 * tmpValue;
                        }
                    }
                    else if (roundType == BelretecRoundingType.belretecRoundUp)
                    {
                        // Mirror case, away from zero: 2.344 formats as 2.34 and becomes 2.35. An
                        // exact value such as 2.3 is left alone.
                        if (Math.Abs(tmpValue) < Math.Abs(value))
                        {
                            tmpValue = Math.Abs(tmpValue) + roundvalue;
                            if (value < 0) tmpValue = -1 * tmpValue;
                        }
                    }
                    // Default formatting, not the fixed-decimal pattern, so trailing zeros drop:
                    // round-up of 2.3 at prec 2 returns "2.3", while basic rounding returns
                    // "2.30".
                    strtemp = tmpValue.ToString();

                }

                retValue = strtemp;
            }
            else
            {
                retValue = value.ToString("0.00000000000000E+00");
            }

            return retValue;
        }
        //두 소수간의 비교 오차값의 범위(100만)
        public static bool IsEqual(double nVal1, double nVal2)
        {
            bool IsEqual = false;
            // Absolute tolerance of 1e-6 whatever the magnitude; a difference of exactly 1e-6
            // counts as unequal.
            if ((Math.Abs(nVal2 - nVal1)) < 0.000001) IsEqual = true;
            return IsEqual;
        }

        //소수점을 nNumber단위 까지 표시한다.
        public static string FormatDouble(double nDouble, int nNumber)
        {
            string strFormat;
            int nIdx;

            strFormat = "#0";
            // Clamped to 0..10 decimals; 3 builds "#0.000", and 0 leaves "#0".
            if (nNumber < 0) nNumber = 0;
            else if (nNumber > 10) nNumber = 10;


            for (nIdx = 1; nIdx <= nNumber; nIdx++)
            {
                if (nIdx == 1) strFormat += ".0";
                else strFormat += "0";
            }

            return Microsoft.VisualBasic.Strings.Format(nDouble, strFormat);



        }

        public static void OpenPDFPage(string PDFFilePath, int page)
        {

            string AcrobatPath;
            try
            {
                // Reads the default open command registered for Acrobat documents. A missing key
                // yields null, and the exception that follows lands in the catch, which shows a
                // prompt and returns.
                AcrobatPath = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("AcroExch.Document\\Shell\\Open\\Command").GetValue("").ToString();
                AcrobatPath = AcrobatPath.Trim('"');
                // After the outer quotes are trimmed, this cuts just past ".exe", so a command of
                // a quoted exe path followed by a quoted "%1" keeps only the exe path.
                AcrobatPath = AcrobatPath.Remove(AcrobatPath.LastIndexOf(".exe") + 4);


            }
            catch (System.Exception)
            {
                BelretecEarthWorkPlan.EWPApplication.MessageBox(Properties.Resources.PromptPleaseInstallAcrobatReader);
                return;
            }

            // Opens at the given page through Acrobat's /A "page=N" option; exceptions from
            // Process.Start are outside the try and reach the caller.
            Process.Start(AcrobatPath, "/A \"page=" + page + "\" \"" + PDFFilePath + "\"");


        }

        public static void OpenHelp(string topic)
        {
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(string.Empty, topic);

        }
        //폴리라인의 좌우 범위와 상하범위를 반환한다.
        public static void Polyline_GetBoundingBox(Autodesk.AutoCAD.DatabaseServices.Polyline polyline, ref double[] MaxPoint, ref double[] MinPoint)
        {

            // Seeds both corners from vertex 0 and widens them per vertex; only indices 0 and 1 of
            // the caller's arrays are written, and a polyline with no vertices leaves them
            // untouched.
            for (int i = 0; i < polyline.NumberOfVertices; i++)
            {
                if (i == 0)
                {
                    MaxPoint[0] = polyline.GetPoint2dAt(i).X;
                    MaxPoint[1] = polyline.GetPoint2dAt(i).Y;

                    MinPoint[0] = polyline.GetPoint2dAt(i).X;
                    MinPoint[1] = polyline.GetPoint2dAt(i).Y;
                }
                else
                {

                    // Example: vertices (0,5), (3,-1) and (2,2) give MaxPoint (3,5) and MinPoint
                    // (0,-1).
                    MaxPoint[0] = (MaxPoint[0] < polyline.GetPoint2dAt(i).X) ? polyline.GetPoint2dAt(i).X : MaxPoint[0];
                    MaxPoint[1] = (MaxPoint[1] < polyline.GetPoint2dAt(i).Y) ? polyline.GetPoint2dAt(i).Y : MaxPoint[1];
                    MinPoint[0] = (MinPoint[0] > polyline.GetPoint2dAt(i).X) ? polyline.GetPoint2dAt(i).X : MinPoint[0];
                    MinPoint[1] = (MinPoint[1] > polyline.GetPoint2dAt(i).Y) ? polyline.GetPoint2dAt(i).Y : MinPoint[1];
                }
            }


        }




        /// <summary>
        /// Method to convert an AutoCAD color to its BGR integer value
        /// </summary>
        /// <param name="color">AutoCAD color we're looking to convert</param>
        /// <returns>BGR representation of the color as a long</returns>
        public static long ColorToBGRValue(AcCmColor color)
        {
            var drawcolor = color.ColorValue;
            // ToArgb puts alpha in the top byte; with alpha 255 the int is negative and the
            // base-16 string shows its two's complement, eight digits such as "ff123456".
            var hexcolor = Convert.ToString(drawcolor.ToArgb(), 16);

            // Keeps the last six digits, RRGGBB, dropping alpha.
            hexcolor = hexcolor.Substring(hexcolor.Length - 6);
            string r;
            string g;
            string b;
            r = hexcolor.Substring(0, 2);
            g = hexcolor.Substring(2, 2);
            b = hexcolor.Substring(4, 2);
            // Swaps to BBGGRR: red 0x12, green 0x34, blue 0x56 gives 0x563412, or 5649426.
            hexcolor = b + g + r;
            return Convert.ToInt64(hexcolor, 16);
        }
        //AutoCAD interop Color 값을 Autodesk.AutoCAD.Color 값으로 변경하는 함수
        public static AcCmColor AcadAcCmColorToColor(AcadAcCmColor acad_color)
        {
            // Builds the color from the RGB components alone; the interop color's other settings
            // are not carried over.
            return AcCmColor.FromRgb((byte)acad_color.Red, (byte)acad_color.Green, (byte)acad_color.Blue);
        }
        //AutoCAD interop Color 값을 System.Drawing.Color 값으로 변경하는 함수
        public static GdiColor AcadAcCmColorToSystemColor(AcadAcCmColor acad_color)
        {
            // The three-argument FromArgb gives alpha 255.
            return GdiColor.FromArgb(acad_color.Red, acad_color.Green, acad_color.Blue);
        }
        /// <summary>
        /// Property-grid drop-down editor listing the localized NameTrue and NameFalse strings; the
        /// value it hands back is the chosen string, not a bool.
        /// </summary>
        public class BooleanListBoxEditor : UITypeEditor
        {


            /// <summary>
            /// One list box serves the editor's whole lifetime and is reused by every EditValue
            /// call.
            /// </summary>
            ListBox listBox;
            IWindowsFormsEditorService service;

            public BooleanListBoxEditor()
            {
                listBox = new ListBox();
                const int itemsToShow = 2;
                listBox.BorderStyle = BorderStyle.None;
                listBox.Items.Clear();
                listBox.BeginUpdate();
                listBox.Items.Add(Properties.Resources.NameTrue);
                listBox.Items.Add(Properties.Resources.NameFalse);
                listBox.EndUpdate();
                // Changes the listBox size to show only the two items.
                listBox.Size = new Size(10, listBox.Font.Height * itemsToShow);
                listBox.SelectedIndexChanged +=
                    new EventHandler(OnSelectedIndexChanged);
            }


            public override object EditValue(
                ITypeDescriptorContext context, IServiceProvider provider,
                object value)
            {
                // DropDownControl blocks until the drop-down closes. A selection closes it through
                // OnSelectedIndexChanged. The last edit's selection is cleared first, before there is
                // a drop-down to close, so a drop-down closed without a pick keeps the value.
                listBox.ClearSelected();
                service = (IWindowsFormsEditorService)
                    provider.GetService(typeof(IWindowsFormsEditorService));

                // Without the editor service there is no drop-down to host the list, and value
                // comes back unchanged.
                if (service != null)
                {
                    service.DropDownControl(listBox);

                    if (listBox.SelectedItem != null)
                        return listBox.SelectedItem;
                }

                return value;
            }

            public override UITypeEditorEditStyle GetEditStyle(
                ITypeDescriptorContext context)
            {
                // Without a context or instance it defers to the base style; a read-only property
                // gets no drop-down button.
                if (context != null && context.Instance != null)
                {
                    if (context.PropertyDescriptor.IsReadOnly) // return the None style if it is read only
                        return UITypeEditorEditStyle.None;
                    else
                        return UITypeEditorEditStyle.DropDown;
                }

                return base.GetEditStyle(context);
            }

            private void OnSelectedIndexChanged(object sender, EventArgs e)
            {
                if (service != null)
                {
                    service.CloseDropDown();
                    // Cleared so a later SelectedIndexChanged, raised outside an open drop-down,
                    // doesn't call CloseDropDown on a finished edit's service.
                    service = null;
                }
            }
        }
    }
}

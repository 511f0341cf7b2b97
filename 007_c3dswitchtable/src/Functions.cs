/*
 * Collects entities tagged with turnout xdata, orders them by their C3D_TO_STAT station value and
 * writes them as rows of an AutoCAD Table whose columns come from a preset in the XML catalog at
 * tt_catalog. DrawTable does the main work: it gathers ids from the whole drawing, from one main
 * axis or from a given list, sorts them with Quicksort, formats numbers through RoundStr, and
 * resolves alignments either by name through GetAlignmentId or by a stored hex handle. It stores
 * its settings on the new table as SWTABLE_* xdata, and UpdateTable reads these back to draw each
 * table again at the same position and erase the old one. The other helpers fill dialog combo
 * boxes from the catalog and from the drawing's alignments, let the user pick turnouts with a
 * crossing window, and read or write a lock flag kept in an xrecord.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.DatabaseServices.Filters;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices;

using System;
using System.Security.Cryptography;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using System.Reflection;
using System.Globalization;
using System.Threading;
using System.Xml;

namespace c3d_switchtable
{
    /// <summary>
    /// Static helpers only; the one piece of shared state is tt_catalog, which every method that
    /// reads the XML catalog uses.
    /// </summary>
    class Functions
    {
        /// <summary>
        /// Lists the preset names from the catalog so the user can choose one; the chosen name is
        /// later passed to DrawTable as preset and looked up there as a child element of Root.
        /// </summary>
        internal static void RefreshTableList(ComboBox cb)
        {
            try
            {
                // The document is loaded again on every call, so edits to the catalog file show up
                // the next time the list is refreshed.
                XmlDocument doc = new XmlDocument();
                doc.Load(tt_catalog);
                XmlNode list = doc.SelectSingleNode("Root");

                cb.Items.Clear();
                // Each direct child element of Root is one preset, and its tag name is the text
                // shown in the box.
                for (int i = 0; i < list.ChildNodes.Count; i++)
                {
                    cb.Items.Add(list.ChildNodes[i].Name);
                }
                // With an empty Root this index is out of range and the exception goes to the
                // catch below, so an empty catalog shows the same message as a missing file.
                cb.SelectedIndex = 0;
            }
            catch
            {
                // Any failure, whether the file can't be loaded, Root is absent or the list is
                // empty, ends here, and the box is left cleared or unchanged.
                MessageBox.Show(Ylib.getMsg(22, 52116) + " " + tt_catalog);
            }
        }

        /// <summary>
        /// Fills axisNames with the name of every object from GetAlignmentIds that opens as an
        /// Alignment, in the order the collection returns them, and returns how many were added.
        /// The list is cleared first, so earlier contents are replaced and not added to.
        /// </summary>
        public static int GetAllAxis(ref List<string> axisNames, string package)
        {
            CivilDocument civilDoc = CivilApplication.ActiveDocument;
            Document dwgDoc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            Database dwgDb = dwgDoc.Database;
            axisNames.Clear();

            // Ids that don't open as an Alignment are skipped by the as-cast below, so the
            // returned count can be smaller than this collection.
            ObjectIdCollection alignments = civilDoc.GetAlignmentIds();
            using (var trans = dwgDb.TransactionManager.StartOpenCloseTransaction())
            if (trans != null)
            {
                foreach (ObjectId id in alignments)
                {
                    Alignment obj = trans.GetObject(id, OpenMode.ForRead) as Alignment;
                    if (obj != null)
                    {
                        axisNames.Add(obj.Name);
                    }
                }

                // Only read access was used; the commit just ends the open-close transaction.
                trans.Commit();
            }

            return axisNames.Count;
        }

        // recursive version
        public static void Quicksort(ObjectIdCollection elements, int left, int right)
        {
            // Sorts the ids in place, in ascending order of the real C3D_TO_STAT xdata on each
            // entity, between the inclusive indices left and right. Every element in that range
            // must carry that value, because each comparison unboxes it to double. Example:
            // stations 50, 10, 30 give pivot 10; i stops at index 0 and j at 1, they swap to 10,
            // 50, 30, then the pass ends with j = 0 and i = 1, and only the right part [1..2] is
            // sorted further.
            int i = left, j = right;
            // The pivot is the value at the middle index, not an element that stays fixed, so
            // elements equal to it may end up on either side of the split.
            double pivot = (double)XData.GetData("C3D_TO_STAT", elements[(left + right) / 2], (short)DxfCode.ExtendedDataReal);

            while (i <= j)
            {
                // Scans from the left for an element that is not below the pivot; the pivot value
                // itself stops this scan, so i never runs past the range.
                while ((double)XData.GetData("C3D_TO_STAT", elements[i], (short)DxfCode.ExtendedDataReal) < pivot)
                {
                    i++;
                }

                // Scans from the right for an element that is not above the pivot, which mirrors
                // the left scan.
                while ((double)XData.GetData("C3D_TO_STAT", elements[j], (short)DxfCode.ExtendedDataReal) > pivot)
                {
                    j--;
                }

                // Equal indices are also swapped and stepped past, so the two scans cross and the
                // outer loop ends even when i and j meet on a pivot-valued element.
                if (i <= j)
                {
                    // Swap
                    ObjectId tmp = elements[i];
                    elements[i] = elements[j];
                    elements[j] = tmp;

                    i++;
                    j--;
                }
            }

            // Recursive calls
            if (left < j)
            {
                // After the pass every element in [left..j] is at most the pivot value and every
                // element in [i..right] is at least it, so the two parts are sorted separately.
                Quicksort(elements, left, j);
            }

            if (i < right)
            {
                Quicksort(elements, i, right);
            }
        }

        /// <summary>
        /// Returns the id of the first alignment whose Name equals name with an ordinal,
        /// case-sensitive match, or ObjectId.Null when name is empty or nothing matches. If several
        /// alignments share a name, the one listed first by GetAlignmentIds wins.
        /// </summary>
        public static ObjectId GetAlignmentId(string name)
        {
            CivilDocument civilDoc = CivilApplication.ActiveDocument;
            ObjectId alignmentId = ObjectId.Null;
            Document dwgDoc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            Database dwgDb = dwgDoc.Database;

            // An empty name skips the search, so it never matches an alignment with an empty name.
            if (name.Length > 0)
            {
                ObjectIdCollection alignments = civilDoc.GetAlignmentIds();

                using (var trans = dwgDb.TransactionManager.StartOpenCloseTransaction())
                if (trans != null)
                {
                    foreach (ObjectId id in alignments)
                    {
                        Alignment obj = trans.GetObject(id, OpenMode.ForRead) as Alignment;
                        if (obj != null && name == obj.Name)
                        {
                            alignmentId = id;
                            // Stops at the first match; the commit below still runs because break
                            // only leaves the foreach.
                            break;
                        }
                    }

                    trans.Commit();
                }
            }
            return alignmentId;
        }

        /// <summary>
        /// Asks for two corners, selects by crossing window, and fills oids with the selected
        /// entities that carry C3D_TURNOUT integer xdata. It returns how many were added. oids is
        /// cleared first, so a cancelled prompt returns 0 with an empty collection.
        /// </summary>
        public static int SelectTurnouts(ref ObjectIdCollection oids)
        {
            int ssNumb = 0;
            string msgs = Ylib.getMsg(22, 52114);
            PromptPointResult ppr1 = null;
            PromptPointResult ppr2 = null;
            PromptPointOptions ppo = null;
            Document dwgDoc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            Database dwgDb = dwgDoc.Database;
            Editor acDocEd = dwgDoc.Editor;

            oids.Clear();

            // The filter names both registered applications that turnout entities carry; the
            // integer check below is applied on top of what the selection returns.
            TypedValue[] filterlist = new TypedValue[2] { new TypedValue((int)DxfCode.ExtendedDataRegAppName, "C3D_TURNOUT"),
                                                          new TypedValue((int)DxfCode.ExtendedDataRegAppName, "C3D_TO_MAIN_AXIS")};
            SelectionFilter filter = new SelectionFilter(filterlist);

            ppo = new PromptPointOptions(msgs);
            ppr1 = acDocEd.GetPoint(ppo);
            if (ppr1.Status == PromptStatus.OK)
            {
                // GetCorner draws the rubber-band window from the first point, and the same prompt
                // text is used for both picks.
                ppr2 = acDocEd.GetCorner(msgs, ppr1.Value);
                if (ppr2.Status == PromptStatus.OK)
                {
                    Point3d p1 = ppr1.Value;
                    Point3d p2 = ppr2.Value;
                    PromptSelectionResult acSSPrompt = acDocEd.SelectCrossingWindow(p1, p2, filter);

                    // if the prompt status is OK, objects were selected
                    if (acSSPrompt.Value != null)
                    {
                        ObjectId[] eIds = acSSPrompt.Value.GetObjectIds();
                        foreach (ObjectId id in eIds)
                        {
                            // An entity is counted only when its C3D_TURNOUT integer value can be
                            // read, so ssNumb always equals the number of ids added.
                            if (XData.GetData("C3D_TURNOUT", id, (short)DxfCode.ExtendedDataInteger32) != null)
                            {
                                oids.Add(id);
                                ssNumb++;
                            }
                        }
                    }
                }
            }


            return ssNumb;
        }

        /// <summary>
        /// Formats value with thousands grouping and exactly digits decimals, using the current
        /// thread culture for both separators. Worked examples with "." and ",": 1234.5 with 3
        /// digits gives "1,234.5", padded to "1,234.500"; 0.25 gives ".25", then "0.25", then
        /// "0.250"; -0.25 gives "-.25", then "-0.250"; 0 gives "" and becomes "0.000". A negative
        /// digits value throws.
        /// </summary>
        internal static string RoundStr(double value, int digits)
        {
            if (digits < 0)
            {
                throw new System.Exception("Rounding exception: Number of digits is negative!");
            }

            CultureInfo cInfo = Thread.CurrentThread.CurrentCulture;
            // Only the first character of this separator is compared or appended in the steps
            // below.
            string NF = cInfo.NumberFormat.NumberDecimalSeparator;

            string rez;
            string dig;

            // One optional '#' per decimal, so trailing zeros are dropped by the format and have
            // to be added back afterwards.
            dig = new string('#', digits);
            // String.Format without a provider uses the current culture, which is the same culture
            // whose separator was read above.
            rez = String.Format("{0:###,###." + dig + "}", value);

            // The '#' pattern prints nothing for a value that rounds to zero, so the zero is built
            // by hand, with its decimals when digits is above zero.
            if (rez == "")
                rez = "0" + (digits > 0 ? NF + new string('0', digits) : "");
            // A value below one formats without its leading zero, for example ".5", so one is
            // added.
            if (rez[0] == NF[0])
                rez = "0" + rez;
            // The same leading zero is added for a negative value, for example "-.5" becomes
            // "-0.5".
            if (rez[0] == '-' && rez[1] == NF[0])
                rez = "-0" + rez.Substring(1);

            if (digits > 0)
            {
                // A whole number such as 5 formats with no separator at all and gets it here
                // together with all the zeros: "5" becomes "5.000".
                if (rez.LastIndexOf(NF) == -1)
                    rez += NF[0] + new string('0', digits);
                else
                {
                    // dd counts the decimals that were kept; for "1,234.5" it is 1, so two zeros
                    // are added to reach 3.
                    int dd = rez.Length - rez.LastIndexOf(NF) - 1;
                    if (dd < digits)
                        rez += new string('0', digits - dd);
                }
            }

            return rez;
        }

        /// <summary>
        /// Builds a turnout table and appends it to model space. tableType chooses the source of turnouts:
        /// 1 means every tagged turnout in the drawing, 2 means only those whose C3D_TO_MAIN_AXIS
        /// equals alignmentName, and 3 means the ids passed in toids. When inspt is null, the user is asked
        /// for the insertion point, and a cancelled prompt draws nothing. The settings are stored on
        /// the new table as SWTABLE_* xdata so that UpdateTable can rebuild it.
        /// </summary>
        internal static void DrawTable(string preset, double rowHeight, double textHeight, string color, int tableType, string alignmentName, ref ObjectIdCollection toids, object inspt = null)
        {
            // oids holds the turnouts for this table; handles later collects the toids handles
            // joined with ';' for storage on the table.
            Document dwgDoc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            ObjectIdCollection oids = new ObjectIdCollection();
            string handles = "";

            PromptPointOptions ppo = null;

            if (dwgDoc != null)
            {
                PromptPointResult ppr;

                Database dwgDb = dwgDoc.Database;
                Editor acDocEd = dwgDoc.Editor;

                // A null inspt means an interactive call; UpdateTable passes the old table's
                // position so that no prompt appears.
                if (inspt == null)
                {
                    ppo = new PromptPointOptions(Ylib.getMsg(22, 52153));
                }

                // Loading main axis -------------------------------------------------------------------
                List<string> axisNames = new List<string>();
                GetAllAxis(ref axisNames, "");
                //-------------------------------------------------------------------------------------

                // Select turnouts
                if (tableType == 1 || tableType == 2)
                {
                    TypedValue[] filterlist = new TypedValue[2] { new TypedValue((int)DxfCode.ExtendedDataRegAppName, "C3D_TURNOUT"),
                                                                  new TypedValue((int)DxfCode.ExtendedDataRegAppName, "C3D_TO_MAIN_AXIS")};
                    SelectionFilter filter = new SelectionFilter(filterlist);

                    PromptSelectionResult acSSPrompt = acDocEd.SelectAll(filter);
                    if (acSSPrompt.Value != null)
                    {
                        ObjectId[] eIds = acSSPrompt.Value.GetObjectIds();
                        foreach (ObjectId id in eIds)
                        {
                            // As in SelectTurnouts, only entities with readable C3D_TURNOUT
                            // integer xdata are kept.
                            if (XData.GetData("C3D_TURNOUT", id, (short)DxfCode.ExtendedDataInteger32) != null)
                            {
                                if (tableType != 2)
                                {
                                    oids.Add(id);
                                }
                                else if (alignmentName == XData.GetData("C3D_TO_MAIN_AXIS", id, (short)DxfCode.ExtendedDataAsciiString).ToString())
                                {
                                    oids.Add(id);
                                }
                            }
                        }
                    }
                }
                else if (tableType == 3)
                {
                    // Type 3 copies the caller's list, so toids itself is not reordered by the
                    // sort below. Any other tableType leaves oids empty and draws a header-only
                    // table.
                    for(int i=0; i<toids.Count; i++)
                    {
                        oids.Add(toids[i]);
                    }
                }


                // Order the ids by chainage
                if (oids.Count > 0)
                    Quicksort(oids, 0, oids.Count - 1);


                // The catalog is read after the turnouts are gathered; if it can't be loaded, a
                // message is shown and nothing is drawn.
                XmlDocument doc = new XmlDocument();
                {
                    try
                    {
                        doc.Load(tt_catalog);
                    }
                    catch
                    {
                        MessageBox.Show(Ylib.getMsg(22, 52116) + " " + tt_catalog);
                        return;
                    }
                    XmlNode list = doc.SelectSingleNode("Root");
                    {
                        // The preset's child elements define the columns in order: proxyName is
                        // the header text and name is the key matched against the titles list
                        // below.
                        XmlNode mlist = list.SelectSingleNode(preset);
                        {
                            Table acTable;
                            acTable = new Table();

                            // This row height is set before the minimum below is applied, so only
                            // the data rows and the stored SWTABLE_ROWHEIGHT get the raised value.
                            acTable.SetRowHeight(rowHeight);
                            // Every column is 25 text heights wide; with textHeight 2.5 that is
                            // 62.5 drawing units.
                            acTable.InsertColumns(0, 25.0 * textHeight, mlist.ChildNodes.Count);
                            for (int i = 0; i < mlist.ChildNodes.Count; i++)
                            {
                                // Row 0 holds the headers, one per preset column, each auto-scaled
                                // at the chosen text height.
                                acTable.Cells[0, i].Value = mlist.ChildNodes[i].Attributes["proxyName"].Value;
                                for (int ss = 0; ss < acTable.Cells[0, i].Contents.Count; ss++)
                                {
                                    acTable.Cells[0, i].Contents[ss].IsAutoScale = true;
                                }
                                acTable.Cells[0, i].TextHeight = textHeight;
                            }

                            OpenCloseTransaction tr;

                            int row;
                            int col;
                            string key;

                            // The keys in the catalog are compared with these localized strings,
                            // so the catalog's name attributes must match the message texts of the
                            // current language. Position in this list decides which xdata a column
                            // shows.
                            List<string> titles = new List<string>();

                            titles.Add(Ylib.getMsg(22, 52120));  // "Index";
                            titles.Add(Ylib.getMsg(22, 52121));  // "Station";
                            titles.Add(Ylib.getMsg(22, 52122));  // "Name";
                            titles.Add(Ylib.getMsg(22, 52123));  // "A";
                            titles.Add(Ylib.getMsg(22, 52124));  // "B";
                            titles.Add(Ylib.getMsg(22, 52125));  // "C";
                            titles.Add(Ylib.getMsg(22, 52126));  // "D";
                            titles.Add(Ylib.getMsg(22, 52127));  // "S";
                            titles.Add(Ylib.getMsg(22, 52128));  // "Ins pt";
                            titles.Add(Ylib.getMsg(22, 52129));  // "Ins pt mid";
                            titles.Add(Ylib.getMsg(22, 52130));  // "Outs pt";
                            titles.Add(Ylib.getMsg(22, 52131));  // "Rail type";
                            titles.Add(Ylib.getMsg(22, 52132));  // "Description";
                            titles.Add(Ylib.getMsg(22, 52133));  // "Main axis";
                            titles.Add(Ylib.getMsg(22, 52134));  // "Customer";
                            titles.Add(Ylib.getMsg(22, 52135));
                            titles.Add(Ylib.getMsg(22, 52136));
                            titles.Add(Ylib.getMsg(22, 52137));
                            titles.Add(Ylib.getMsg(22, 52138));
                            titles.Add(Ylib.getMsg(22, 52139));
                            titles.Add(Ylib.getMsg(22, 52140));
                            // Keeps the rows at least 0.2 taller than the text; with textHeight
                            // 2.5 and rowHeight 2.0, the rows become 2.7.
                            if (rowHeight < textHeight + 0.2) rowHeight = textHeight + 0.2;

                            // All numeric cells, coordinates included, use 3 decimals through
                            // RoundStr.
                            int dec = 3;

                            foreach (ObjectId id in oids)
                            {
                                //Switchtable
                                row = acTable.Rows.Count;
                                // Each turnout adds one row at the bottom, so rows follow the
                                // station order from the sort.
                                acTable.InsertRows(row, rowHeight, 1);

                                int colCount;
                                for (colCount = mlist.ChildNodes.Count, col = 0; col < colCount; col++)
                                {
                                    // Each cell is filled by the first titles entry equal to the
                                    // column's key; a key that matches none leaves the cell empty
                                    // but still formatted.
                                    key = mlist.ChildNodes[col].Attributes["name"].Value;

                                    if (key == titles[0])// "Index"
                                    {
                                        acTable.Cells[row, col].Value = XData.GetData("C3D_TO_INDEX", id, (short)DxfCode.ExtendedDataAsciiString).ToString();
                                    }
                                    else if (key == titles[1])//  "Station"
                                    {
                                        // Numeric cells are written only when the xdata is
                                        // present, so a missing value gives a blank cell instead
                                        // of 0.
                                        var stat = XData.GetData("C3D_TO_STAT", id, (short)DxfCode.ExtendedDataReal);
                                        if (stat != null) acTable.Cells[row, col].Value = RoundStr((double)stat, dec);
                                    }
                                    else if (key == titles[2])// "Name";
                                    {
                                        // The name is written only when the turnout also has a
                                        // station value.
                                        var stat = XData.GetData("C3D_TO_STAT", id, (short)DxfCode.ExtendedDataReal);
                                        if (stat != null) acTable.Cells[row, col].Value = XData.GetData("C3D_TO_NAME", id, (short)DxfCode.ExtendedDataAsciiString).ToString();
                                    }
                                    else if (key == titles[3])// "A"
                                    {
                                        var value = XData.GetData("C3D_TO_A", id, (short)DxfCode.ExtendedDataReal);
                                        if (value != null) acTable.Cells[row, col].Value = RoundStr((double)value, dec);
                                    }
                                    else if (key == titles[4])// "B"
                                    {
                                        var value = XData.GetData("C3D_TO_B", id, (short)DxfCode.ExtendedDataReal);
                                        if (value != null) acTable.Cells[row, col].Value = RoundStr((double)value, dec);
                                    }
                                    else if (key == titles[5])// "C"
                                    {
                                        var value = XData.GetData("C3D_TO_C", id, (short)DxfCode.ExtendedDataReal);
                                        if (value != null) acTable.Cells[row, col].Value = RoundStr((double)value, dec);
                                    }
                                    else if (key == titles[6])// "D"
                                    {
                                        var value = XData.GetData("C3D_TO_D", id, (short)DxfCode.ExtendedDataReal);
                                        if (value != null) acTable.Cells[row, col].Value = RoundStr((double)value, dec);
                                    }
                                    else if (key == titles[7])// "S"
                                    {
                                        var value = XData.GetData("C3D_TO_S", id, (short)DxfCode.ExtendedDataReal);
                                        if (value != null) acTable.Cells[row, col].Value = RoundStr((double)value, dec);
                                    }
                                    else if (key == titles[8])// "Ins pt"
                                    {
                                        // The turnout entity is opened as a Line; its start point
                                        // gives the insertion coordinates as "X Y".
                                        tr = dwgDb.TransactionManager.StartOpenCloseTransaction();
                                        Line rEnt = (Line)tr.GetObject(id, OpenMode.ForRead);
                                        acTable.Cells[row, col].Value = RoundStr(rEnt.StartPoint.X, dec) + " " + RoundStr(rEnt.StartPoint.Y, dec);
                                        tr.Commit();
                                     }
                                    else if (key == titles[9])// "Ins pt mid"
                                    {
                                        tr = dwgDb.TransactionManager.StartOpenCloseTransaction();
                                        Line rEnt = (Line)tr.GetObject(id, OpenMode.ForRead);
                                        // The midpoint is the average of both ends: start (10,20)
                                        // and end (30,40) give "20.000 30.000" with a "."
                                        // separator.
                                        acTable.Cells[row, col].Value = RoundStr((rEnt.StartPoint.X + rEnt.EndPoint.X)/2.0, dec) + " " + RoundStr((rEnt.StartPoint.Y + rEnt.EndPoint.Y)/2.0, dec);
                                        tr.Commit();
                                    }
                                    else if (key == titles[10])// "Outs pt"
                                    {
                                        // The end point of the same Line is written as the
                                        // outgoing point.
                                        tr = dwgDb.TransactionManager.StartOpenCloseTransaction();
                                        Line rEnt = (Line)tr.GetObject(id, OpenMode.ForRead);
                                        acTable.Cells[row, col].Value = RoundStr(rEnt.EndPoint.X, dec) + " " + RoundStr(rEnt.EndPoint.Y, dec);
                                        tr.Commit();
                                    }
                                    else if (key == titles[11])// "Rail type"
                                    {
                                        acTable.Cells[row, col].Value = XData.GetData("C3D_TO_RAIL_TYPE", id, (short)DxfCode.ExtendedDataAsciiString).ToString();
                                    }
                                    else if (key == titles[12])// "Description"
                                    {
                                        acTable.Cells[row, col].Value = XData.GetData("C3D_TO_DESC", id, (short)DxfCode.ExtendedDataAsciiString).ToString(); 
                                    }
                                    else if (key == titles[13])// "Main axis"
                                    {
                                        // Shows the stored main axis name as text, with no lookup
                                        // of the alignment.
                                        acTable.Cells[row, col].Value = XData.GetData("C3D_TO_MAIN_AXIS", id, (short)DxfCode.ExtendedDataAsciiString).ToString();
                                    }
                                    else if (key == titles[14])// "Customer"
                                    {
                                        // The alignment is found by a handle stored in hex text,
                                        // read from C3D_TO_AXIS_NAME or, when that is absent, from
                                        // C3D_TO_AXIS_NAME1.
                                        ObjectId alId = ObjectId.Null;
                                        object axisHandle = XData.GetData("C3D_TO_AXIS_NAME", id, (short)DxfCode.ExtendedDataAsciiString);
                                        if (axisHandle == null) axisHandle = XData.GetData("C3D_TO_AXIS_NAME1", id, (short)DxfCode.ExtendedDataAsciiString);
                                        try
                                        {
                                            // A missing or unparsable handle throws here; the
                                            // empty catch leaves alId Null, so the cell stays
                                            // blank.
                                            Handle h = new Handle(long.Parse(axisHandle.ToString(), System.Globalization.NumberStyles.AllowHexSpecifier));
                                            alId = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.GetObjectId(false, h, 0);
                                        }
                                        catch { }
                                        // Only a live, valid id is opened, so a handle that points
                                        // to an erased alignment also leaves the cell blank.
                                        if (!alId.IsNull && !alId.IsErased && alId.IsValid)
                                        {
                                            if ((tr = dwgDb.TransactionManager.StartOpenCloseTransaction()) != null)
                                            {
                                                Alignment alig = (Alignment)tr.GetObject(alId, OpenMode.ForRead);
                                                acTable.Cells[row, col].Value = alig.Name;
                                                tr.Commit();
                                            }
                                        }
                                    }
                                    else if (key == titles[15])// "Axis speed"
                                    {
                                        var stat = XData.GetData("", id, (short)DxfCode.ExtendedDataReal);
                                        if (stat != null) acTable.Cells[row, col].Value = RoundStr((double)stat, dec);
                                    }
                                    else if (key == titles[17])// "Axis speed value"
                                    {
                                        // Looks up the design speed of the turnout's main axis at
                                        // its station; spd stays 0 when the axis is not found or
                                        // has no design speeds, and 0 is written in that case.
                                        double spd = 0;
                                        ObjectId alId = ObjectId.Null;
                                        object stat = XData.GetData("C3D_TO_STAT", id, (short)DxfCode.ExtendedDataReal);
                                        // The axis is found by name through GetAlignmentId, unlike
                                        // the handle lookups in the other columns.
                                        alId = GetAlignmentId(XData.GetData("C3D_TO_MAIN_AXIS", id, (short)DxfCode.ExtendedDataAsciiString).ToString());
                                        if (!alId.IsNull && !alId.IsErased && alId.IsValid)
                                        {
                                            if ((tr = dwgDb.TransactionManager.StartOpenCloseTransaction()) != null)
                                            {
                                                Alignment alig = (Alignment)tr.GetObject(alId, OpenMode.ForRead);
                                                if (alig.DesignSpeeds.Count > 0)
                                                {
                                                    // Walks the design speeds in order and keeps the
                                                    // value of the last one that starts at or before the
                                                    // station.
                                                    for (int i = 0; i < alig.DesignSpeeds.Count; i++)
                                                    {
                                                        // A station within 0.000001 of the turnout counts as
                                                        // reached. Example: speeds 80 from 0 and 60 from
                                                        // 500; station 300 breaks at the second entry and
                                                        // keeps 80, while station 499.9999995 takes 60.
                                                        if (alig.DesignSpeeds[i].Station >= (double)stat && Math.Abs(alig.DesignSpeeds[i].Station - (double)stat) >= 0.000001)
                                                        {
                                                            break;
                                                        }
                                                        spd = alig.DesignSpeeds[i].Value;
                                                    }
                                                }
                                                tr.Commit();
                                            }
                                        }
                                        acTable.Cells[row, col].Value = RoundStr(spd, dec);
                                    }
                                    else if (key == titles[18])// "Speed V"
                                    {
                                        // Shows the turnout's own C3D_TO_V value, not a value read
                                        // from an alignment.
                                        var spd = XData.GetData("C3D_TO_V", id, (short)DxfCode.ExtendedDataReal);
                                        if (spd != null) acTable.Cells[row, col].Value = RoundStr((double)spd, dec);
                                    }
                                    else if (key == titles[19])// "Mini arc radius axis"
                                    {
                                        // Same handle lookup as the Customer column, but from
                                        // C3D_TO_AXIS_NAME2 only, with no fallback key.
                                        ObjectId alId = ObjectId.Null;
                                        object axisHandle = XData.GetData("C3D_TO_AXIS_NAME2", id, (short)DxfCode.ExtendedDataAsciiString);
                                        try
                                        {
                                            Handle h = new Handle(long.Parse(axisHandle.ToString(), System.Globalization.NumberStyles.AllowHexSpecifier));
                                            alId = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.GetObjectId(false, h, 0);
                                        }
                                        catch { }
                                        if (!alId.IsNull && !alId.IsErased && alId.IsValid)
                                        {
                                            if ((tr = dwgDb.TransactionManager.StartOpenCloseTransaction()) != null)
                                            {
                                                Alignment alig = (Alignment)tr.GetObject(alId, OpenMode.ForRead);
                                                acTable.Cells[row, col].Value = alig.Name;
                                                tr.Commit();
                                            }
                                        }
                                    }
                                    else if (key == titles[20])// "Mini arc radius V"
                                    {
                                        // C3D_TO_V is shown here only when the turnout has a
                                        // C3D_TO_AXIS_NAME2 entry.
                                        var axi = XData.GetData("C3D_TO_AXIS_NAME2", id, (short)DxfCode.ExtendedDataAsciiString);
                                        if (axi != null)
                                        {
                                            var spd = XData.GetData("C3D_TO_V", id, (short)DxfCode.ExtendedDataReal);
                                            if (spd != null) acTable.Cells[row, col].Value = RoundStr((double)spd, dec);
                                        }
                                    }
                                    // Text height and centring are set on every data cell,
                                    // including cells left empty.
                                    acTable.Cells[row, col].TextHeight = textHeight;
                                    acTable.Cells[row, col].Alignment = CellAlignment.MiddleCenter;
                                }

                            }

                            // The last column is removed after all rows are filled.
                            acTable.DeleteColumns(acTable.Columns.Count - 1, 1);
                            acTable.GenerateLayout();

                            // This transaction is used to append the table; it is disposed without
                            // commit if the user cancels the point prompt below.
                            tr = dwgDb.TransactionManager.StartOpenCloseTransaction();

                            // The table goes on the current layer.
                            acTable.LayerId = dwgDb.Clayer;

                            string prefix = "Color";
                            // Named colours map to ACI indices: ByLayer is 256, ByBlock is 0, and
                            // Red to White are 1 to 7. Any other text that is not of the "Color N"
                            // form falls back to ByLayer.
                            if (color.Equals("By Layer")) acTable.Color = Color.FromColorIndex(ColorMethod.ByLayer, 256);
                            else if (color.Equals("By Block")) acTable.Color = Color.FromColorIndex(ColorMethod.ByBlock, 0);
                            else if (color.Equals("Red")) acTable.Color = Color.FromColorIndex(ColorMethod.ByColor, 1);
                            else if (color.Equals("Yellow")) acTable.Color = Color.FromColorIndex(ColorMethod.ByColor, 2);
                            else if (color.Equals("Green")) acTable.Color = Color.FromColorIndex(ColorMethod.ByColor, 3);
                            else if (color.Equals("Cyan")) acTable.Color = Color.FromColorIndex(ColorMethod.ByColor, 4);
                            else if (color.Equals("Blue")) acTable.Color = Color.FromColorIndex(ColorMethod.ByColor, 5);
                            else if (color.Equals("Magenta")) acTable.Color = Color.FromColorIndex(ColorMethod.ByColor, 6);
                            else if (color.Equals("White")) acTable.Color = Color.FromColorIndex(ColorMethod.ByColor, 7);
                            else if (color.StartsWith(prefix))
                            {
                                // Drops "Color" and one more character before the number, so
                                // "Color 12" gives index 12; text that is not a number throws
                                // here.
                                short cc = Int16.Parse(color.Remove(0, prefix.Length + 1));
                                acTable.Color = Color.FromColorIndex(ColorMethod.ByColor, cc);
                            }
                            else acTable.Color = Color.FromColorIndex(ColorMethod.ByLayer, 256);

                            // The table is fully built before asking for the point, so a cancel
                            // only throws away the in-memory table.
                            if (inspt == null)
                            {
                                ppo = new PromptPointOptions(Ylib.getMsg(22, 52153));
                                ppr = acDocEd.GetPoint(ppo);
                                if (ppr.Status != PromptStatus.OK)
                                {
                                    tr.Dispose();
                                    return;
                                }
                                acTable.Position = ppr.Value;
                            }
                            else
                            {
                                // inspt must box a Point3d; UpdateTable passes a Table.Position
                                // value.
                                acTable.Position = (Point3d)inspt;
                            }

                            BlockTable acBlkTbl;
                            BlockTableRecord acBlkTblRec;

                            acBlkTbl = (BlockTable)tr.GetObject(dwgDb.BlockTableId, OpenMode.ForRead);
                            // The table always goes into model space, whatever space is current.
                            acBlkTblRec = (BlockTableRecord)tr.GetObject(acBlkTbl[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                            ObjectId newTable = acBlkTblRec.AppendEntity(acTable);
                            // Registers the new entity with the transaction so the commit below
                            // makes it part of the drawing.
                            tr.AddNewlyCreatedDBObject(acTable, true);

                            tr.Commit();

                            // The xdata is written after the commit, because it is keyed by the
                            // ObjectId that AppendEntity returned. These values are what
                            // UpdateTable reads back.
                            XData.SetData(newTable, "SWTABLE_PRESET", preset, (short)DxfCode.ExtendedDataAsciiString);
                            XData.SetData(newTable, "SWTABLE_ROWHEIGHT", rowHeight, (short)DxfCode.ExtendedDataReal);
                            XData.SetData(newTable, "SWTABLE_TEXTHEIGHT", textHeight, (short)DxfCode.ExtendedDataReal);
                            XData.SetData(newTable, "SWTABLE_COLOR", color, (short)DxfCode.ExtendedDataAsciiString);
                            XData.SetData(newTable, "SWTABLE_TYPE", tableType, (short)DxfCode.ExtendedDataInteger32);
                            XData.SetData(newTable, "SWTABLE_MYAX", alignmentName, (short)DxfCode.ExtendedDataAsciiString);

                            // Handles are taken from toids, not from oids; when toids is empty, as
                            // UpdateTable passes for types 1 and 2, no SWTABLE_IDS is written.
                            foreach (ObjectId turnoutId in toids)
                                handles = handles + turnoutId.Handle.ToString() + ";";

                                // Removes the trailing ';' so the list reads "1A2;1A3" and not
                                // "1A2;1A3;".
                                if (handles.Length > 0) handles = handles.Remove(handles.Length - 1);
                            if (handles.Length > 0) XData.SetData(newTable, "SWTABLE_IDS", handles, (short)DxfCode.ExtendedDataAsciiString);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Redraws every table that carries the SWTABLE_PRESET and SWTABLE_TYPE xdata. Each one is
        /// drawn again at its old position with its saved settings, and then erased. Any exception
        /// is swallowed; the tables drawn again so far are kept, and the one that failed and those
        /// after it are left as they were.
        /// </summary>
        public static void UpdateTable()
        {
            // The outer transaction below opens each old table for write while DrawTable runs its
            // own open-close transactions inside it.
            Document dwgDoc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            Database dwgDb = dwgDoc.Database;
            Editor acDocEd = dwgDoc.Editor;

            ObjectIdCollection oids = new ObjectIdCollection();
            ObjectId id;

            Autodesk.AutoCAD.DatabaseServices.TransactionManager tm = HostApplicationServices.WorkingDatabase.TransactionManager;
            OpenCloseTransaction tr = null;

            TypedValue[] filterlist = new TypedValue[2] { new TypedValue((int)DxfCode.ExtendedDataRegAppName, "SWTABLE_PRESET"),
                                                              new TypedValue((int)DxfCode.ExtendedDataRegAppName, "SWTABLE_TYPE") };
            SelectionFilter filter = new SelectionFilter(filterlist);

            // Finds every entity carrying both SWTABLE_PRESET and SWTABLE_TYPE; other tables are
            // left alone.
            PromptSelectionResult acSSPrompt = acDocEd.SelectAll(filter);
            try
            {
                if ((tr = tm.StartOpenCloseTransaction()) != null)
                {
                    if (acSSPrompt.Value != null)
                    {
                        ObjectId[] eIds = acSSPrompt.Value.GetObjectIds();
                        foreach (ObjectId tableId in eIds)
                        {
                            // oids is reused for each table and must start empty, so that types 1
                            // and 2 write no SWTABLE_IDS and type 3 gets only its own handles.
                            oids.Clear();

                            // Each setting is read back exactly as DrawTable stored it; the axis
                            // name may be absent and is then passed on as null.
                            object preset = XData.GetData("SWTABLE_PRESET", tableId, (short)DxfCode.ExtendedDataAsciiString);
                            object rheight = XData.GetData("SWTABLE_ROWHEIGHT", tableId, (short)DxfCode.ExtendedDataReal);
                            object theight = XData.GetData("SWTABLE_TEXTHEIGHT", tableId, (short)DxfCode.ExtendedDataReal);
                            object scolor = XData.GetData("SWTABLE_COLOR", tableId, (short)DxfCode.ExtendedDataAsciiString);
                            object stype = XData.GetData("SWTABLE_TYPE", tableId, (short)DxfCode.ExtendedDataInteger32);
                            object smyax = XData.GetData("SWTABLE_MYAX", tableId, (short)DxfCode.ExtendedDataAsciiString);
                            // A table missing any required setting is skipped and left unchanged.
                            if (preset != null && rheight != null && theight != null && scolor != null && stype != null)
                            {
                                // Types 1 and 2 gather their turnouts again from the drawing, so
                                // turnouts added or removed since the last draw are reflected.
                                if ((int)stype == 1)
                                {
                                    Table oldTable = (Table)tr.GetObject(tableId, OpenMode.ForWrite);

                                    // The new table is placed exactly where the old one was;
                                    // the old one is erased once the new one is drawn, so a
                                    // failed redraw leaves it in place.
                                    object inspt = oldTable.Position;

                                    // The new table is appended before the old one is erased, so
                                    // for a moment both are in model space.
                                    DrawTable((string)preset, (double)rheight, (double)theight, (string)scolor, (int)stype, (string)smyax, ref oids, inspt);
                                    oldTable.Erase();
                                }
                                else if ((int)stype == 2)
                                {
                                    Table oldTable = (Table)tr.GetObject(tableId, OpenMode.ForWrite);

                                    object inspt = oldTable.Position;

                                    DrawTable((string)preset, (double)rheight, (double)theight, (string)scolor, (int)stype, (string)smyax, ref oids, inspt);
                                    oldTable.Erase();
                                }
                                else if ((int)stype == 3)
                                {
                                    // Type 3 tables rebuild from their stored handle list only;
                                    // without SWTABLE_IDS the table is skipped.
                                    object stoids = XData.GetData("SWTABLE_IDS", tableId, (short)DxfCode.ExtendedDataAsciiString);
                                    if (stoids != null)
                                    {
                                        // Each stored handle is turned back into an id. Handles
                                        // that fail to parse or resolve, or whose turnout is
                                        // erased, are skipped, so the rebuilt table lists only the
                                        // turnouts that can still be found.
                                        string[] hds = ((string)stoids).Split(';');
                                        foreach (var handleText in hds)
                                        {
                                            Handle h;
                                            try
                                            {
                                                h = new Handle(long.Parse(handleText, System.Globalization.NumberStyles.AllowHexSpecifier));
                                                id = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.GetObjectId(false, h, 0);
                                                if (!id.IsErased) oids.Add(id);
                                            }
                                            catch { }
                                        }
                                        if (hds.Length > 0)
                                        {
                                            Table oldTable = (Table)tr.GetObject(tableId, OpenMode.ForWrite);

                                            object inspt = oldTable.Position;

                                            // Only the handles that still resolve are passed on,
                                            // so DrawTable stores this shorter list as the new
                                            // SWTABLE_IDS.
                                            DrawTable((string)preset, (double)rheight, (double)theight, (string)scolor, (int)stype, (string)smyax, ref oids, inspt);
                                            oldTable.Erase();
                                        }
                                    }
                                }
                            }
                        }
                    }
                    // One commit makes the erasures of all old tables permanent together.
                    tr.Commit();
                }
            }
            catch
            {
                // The tables drawn again so far keep their erasures.
                if ((tr != null)) tr.Commit();
            }
        }

        /// <summary>
        /// Adds the drawing's alignment names to the box and selects the first when there are any.
        /// The box is not cleared, so calling again appends a second copy of the names.
        /// </summary>
        internal static void RefreshAlignmentList(ComboBox cb)
        {
            string package = "";
            List<string> axisNames = new List<string>();
            GetAllAxis(ref axisNames, package);
            foreach (var name in axisNames)
            {
                cb.Items.Add(name);
            }
            if (axisNames.Count > 0) cb.SelectedIndex = 0;
        }

        // set reactor extension dictionary 
        public static int SetReactorLock(int value)
        {
            // Stores value under C3D_DB_REACTOR_LOCK through XData.SetXrecord and returns 1 when
            // that call reports success, otherwise 0.
            int ret = 0;
            if (XData.SetXrecord("C3D_TURNOUT", "C3D_DB_REACTOR_LOCK", value)) ret++;
            return ret;
        }

        // get reactor extension dictionary 
        public static int GetReactorLock()
        {
            // Returns 1 only when the record is read and holds a value above 0; a missing record,
            // 0 or a negative value give 0.
            int ret = 0;
            int value = 0;
            if (XData.GetXrecord("C3D_TURNOUT", "C3D_DB_REACTOR_LOCK", ref value))
            {
                if (value > 0) ret++;
            }
            return ret;
        }

	    
        /// <summary>
        /// Resolved once, when the class is first used, from c3d_switchtabledefs.xml in the folder
        /// of the running assembly, through the host's file search. RefreshTableList and DrawTable
        /// both load this path.
        /// </summary>
        public static string tt_catalog = HostApplicationServices.Current.FindFile(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "c3d_switchtabledefs.xml"), HostApplicationServices.WorkingDatabase, FindFileHint.Default);
    }
}

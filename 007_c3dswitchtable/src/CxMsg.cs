using System.Collections.Generic;
using System.IO;

namespace c3d_switchtable
{
    /// <summary>
    /// The message texts of the plug-in, read from the message file c3d_switchtable.msg beside the
    /// plug-in: one "id=text" a line; other lines are skipped.
    /// </summary>
    class CxMsg
    {
        public List<MsgRec> MsgSwTbl = new List<MsgRec>();

        /// <summary>
        /// Loads the texts; returns their count, 0 when the file is missing or holds none.
        /// </summary>
        public int Init()
        {
            MsgSwTbl.Clear();
            string file = Ylib.getARXSupportDir(22) + "c3d_switchtable.msg";
            if (!File.Exists(file)) return 0;
            foreach (string line in File.ReadAllLines(file))
            {
                int eq = line.IndexOf('=');
                MsgRec rec;
                if (eq > 0 && int.TryParse(line.Substring(0, eq), out rec.ID))
                {
                    rec.Value = line.Substring(eq + 1);
                    MsgSwTbl.Add(rec);
                }
            }
            return MsgSwTbl.Count;
        }

        /// <summary>
        /// The text of the id, or the id itself as text when the file has none for it.
        /// </summary>
        public string Get(int id)
        {
            foreach (MsgRec rec in MsgSwTbl)
            {
                if (rec.ID == id) return rec.Value;
            }
            return id.ToString();
        }
    }
}

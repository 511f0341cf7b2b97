/*
 * Supplies message text looked up by id, filling the message table on first use, and the directory
 * that holds this assembly.
 */
using System.Reflection;


namespace c3d_switchtable
{
    public struct MsgRec { public int ID; public string Value; };

    class Ylib
    {

        public static string getMsg(int imodule, long id){
            int count = -1;
            string val = id.ToString();

            // An empty table triggers Init, whose returned count decides the lookup. If that count
            // is zero or less, the id's digits are returned, so id 42 gives "42".
            if ((count = m_cMessages.MsgSwTbl.Count) == 0){
                count= m_cMessages.Init();
            }
            if (count > 0){
               val = m_cMessages.Get((int)id );
            }
            return val;
        }
         public static string getARXSupportDir(int imodule){
            string r = Assembly.GetAssembly(typeof(Ylib)).Location;
            // The result keeps the trailing directory separator, so a file name can be added straight
            // after it.
            r = r.Substring(0, r.LastIndexOf(System.IO.Path.DirectorySeparatorChar)+1);
            return r;
        }

        static CxMsg m_cMessages= new CxMsg();

    }
}

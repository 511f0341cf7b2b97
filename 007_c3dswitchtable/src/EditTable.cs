/*
 * Declares the entry type for the dialog's attribute list and the dialog's two public fields,
 * which the handlers read and update.
 */
using System.Collections.Generic;
using System.Windows.Forms;

using c3d_switchtable;


namespace c3d_switchtable
{
    /// <summary>
    /// One attribute: name is the original label, newName the display name written as proxyName.
    /// </summary>
    public class Pair
    {
        private string _name = "";
        private string _newName = "";
        private string _data = "";

        public Pair(string name, string newName, string comment)
        {
            _newName = newName;
            _name = name;
            _data = comment;
        }

        public string name { get { return _name; } set { _name = value; } }
        public string newName { get { return _newName; } set { _newName = value; } }
        public string data { get { return _data; } set { _data = value; } }
    }

    /// <summary>
    /// Dialog for managing switch tables.
    /// </summary>
    public partial class EditTable : System.Windows.Forms.Form
    {
        /// <summary>
        /// Its order is the on-screen order and the Attr index order on save.
        /// </summary>
        public LinkedList<Pair> attrList = new LinkedList<Pair>();

        /// <summary>
        /// Table name to preselect on load; empty means none.
        /// </summary>
        public string m_cSelXMLNode = "";


        public EditTable()
        {
            InitializeComponent();
        }
    }
}

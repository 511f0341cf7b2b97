/*
 * Drives a dialog that builds named tables of attribute columns and stores each one as a child
 * element of the root of the XML catalogue at Functions.tt_catalog. The left list offers fixed
 * labels, and the right list mirrors attrList, an ordered list of Pair entries, each with an
 * original label (name) and a shown display name (newName). Choosing a table in the combo box
 * reloads attrList from the file. The move, remove and rename buttons edit attrList and then call
 * RefreshList to rebuild the right list. Save, delete and OK each load the catalogue again, change
 * one table element and save the whole file.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using System.Drawing;

namespace c3d_switchtable
{
    public partial class EditTable
    {
        #region Events

        /// <summary>
        /// Sets captions, fills the left list and the table combo, then preselects the table named
        /// by m_cSelXMLNode; that selection raises comboBoxList_SelectedIndexChanged, which loads
        /// attrList before RefreshList runs.
        /// </summary>
        private void EditTable_Load(object sender, EventArgs e)
        {
            Text = Ylib.getMsg(22, 52110); // Management of switch tables
            groupBox1.Text = Ylib.getMsg(22, 52111); // Switch table
            btnSave.Text = Ylib.getMsg(22, 52150); // Save switch table
            btnRename.Text = Ylib.getMsg(22, 52151); // Rename

            // fill list box with attributes
            listBoxAll.Items.Add(Ylib.getMsg(22, 52120)); // Index
            // Each label here becomes, through btnMoveRight_Click, both the name and the first
            // display name of a Pair, so a label's text is what new tables store as name.
            listBoxAll.Items.Add(Ylib.getMsg(22, 52121)); // Station
            listBoxAll.Items.Add(Ylib.getMsg(22, 52122)); // Name
            listBoxAll.Items.Add(Ylib.getMsg(22, 52123)); // A
            listBoxAll.Items.Add(Ylib.getMsg(22, 52124)); // B
            listBoxAll.Items.Add(Ylib.getMsg(22, 52125)); // C
            listBoxAll.Items.Add(Ylib.getMsg(22, 52126)); // D
            listBoxAll.Items.Add(Ylib.getMsg(22, 52127)); // S
            listBoxAll.Items.Add(Ylib.getMsg(22, 52128)); // Ins pt
            listBoxAll.Items.Add(Ylib.getMsg(22, 52129)); // Ins pt mid
            listBoxAll.Items.Add(Ylib.getMsg(22, 52130)); // Outs pt
            listBoxAll.Items.Add(Ylib.getMsg(22, 52131)); // Rail type
            listBoxAll.Items.Add(Ylib.getMsg(22, 52132)); // Description
            listBoxAll.Items.Add(Ylib.getMsg(22, 52133)); // Main axis
            listBoxAll.Items.Add(Ylib.getMsg(22, 52137)); // Axis speed value
            listBoxAll.Items.Add(Ylib.getMsg(22, 52134)); // Customer
            listBoxAll.Items.Add(Ylib.getMsg(22, 52138)); // Speed V
            listBoxAll.Items.Add(Ylib.getMsg(22, 52139)); // Mini arc radius axis
            listBoxAll.Items.Add(Ylib.getMsg(22, 52140)); // Mini arc radius V

            Functions.RefreshTableList(comboBoxList);
            // An empty m_cSelXMLNode, or one with no exact match in the combo, leaves nothing
            // selected and attrList as it was.
            if (m_cSelXMLNode.Length > 0)
            {
                int i;
                if ((i = comboBoxList.FindStringExact(m_cSelXMLNode)) > -1)
                {
                    comboBoxList.SelectedIndex = i;
                }
            }

            RefreshList();
        }

        /// <summary>
        /// Appends each selected label not yet present, in the left list's order. The check
        /// compares original names, so a label that was renamed on the right is still recognised
        /// and not added a second time.
        /// </summary>
        private void btnMoveRight_Click(object sender, EventArgs e)
        {
            foreach (Object obj in listBoxAll.SelectedItems)
            {
                bool found = false;
                for (LinkedListNode<Pair> node = attrList.First; node != null; node = node.Next)
                {
                    if (node.Value.name == obj.ToString())
                    {
                        found = true;
                        break;
                    }
                }

                if (!found)
                {
                    Pair entry = new Pair("", "", "");
                    entry.name = obj.ToString();
                    entry.newName = obj.ToString();
                    entry.data = "";
                    attrList.AddLast(entry);
                }
            }

            RefreshList();
        }

        /// <summary>
        /// Removes entries by display name: each selected text on the right removes the first
        /// attrList node whose newName matches it.
        /// </summary>
        private void btnMoveLeft_Click(object sender, EventArgs e)
        {
            int index = listBoxSel.SelectedIndex;

            foreach (Object obj in listBoxSel.SelectedItems)
            {
                LinkedListNode<Pair> node = attrList.First;
                for (; node != null; node = node.Next)
                {
                    if (node.Value.newName == obj.ToString())
                    {
                        break;
                    }
                }
                attrList.Remove(node);
            }

            RefreshList();

            // Keeps the cursor where it was, stepping back one when the last item was removed.
            // Example: three items, index 2 removed leaves Count 2, so index becomes 1; emptying
            // the list gives -1, which clears the selection.
            if (index == listBoxSel.Items.Count)
            {
                listBoxSel.SelectedIndex = --index;
            }
            else
            {
                listBoxSel.SelectedIndex = index;
            }
        }

        /// <summary>
        /// Rebuilds the right list from attrList in list order, showing newName. Clearing the items
        /// drops the selection, so callers that want it back set SelectedIndex afterwards.
        /// </summary>
        private void RefreshList()
        {
            LinkedListNode<Pair> node = attrList.First;
            listBoxSel.Items.Clear();
            for (; node != null; node = node.Next)
            {
                listBoxSel.Items.Add(node.Value.newName);
            }
        }

        /// <summary>
        /// Swaps the selected entry with its predecessor, found as the first node whose newName
        /// equals the selected text. With nothing selected the loop stops at once, refItem stays
        /// null, nothing moves and index stays -1.
        /// </summary>
        private void btnMoveUp_Click(object sender, EventArgs e)
        {
            int index = listBoxSel.SelectedIndex;
            LinkedListNode<Pair> refItem = null;
            LinkedListNode<Pair> node = attrList.First;
            for (; node != null; node = node.Next)
            {
                if (index < 0) break;
                if (node.Value.newName == listBoxSel.SelectedItem.ToString())
                {
                    if (node.Previous == null)
                    {
                        break;
                    }
                    else
                    {
                        refItem = node.Previous;
                        break;
                    }
                }
            }

            // Example: [A, B, C] with C selected (index 2): refItem is B, C is unlinked and put
            // before B giving [A, C, B], and index 1 selects C again. The first entry has no
            // Previous, so it stays and keeps its index.
            if (refItem != null)
            {
                attrList.Remove(node);
                attrList.AddBefore(refItem, node);
                index--;
            }

            RefreshList();
            listBoxSel.SelectedIndex = index;
        }

        /// <summary>
        /// Mirror of btnMoveUp_Click: swaps the selected entry with its successor, and the last
        /// entry stays put. Example: [A, B, C] with A selected gives [B, A, C] and index 1.
        /// </summary>
        private void btnMoveDn_Click(object sender, EventArgs e)
        {
            int index = listBoxSel.SelectedIndex;
            LinkedListNode<Pair> refItem = null;
            LinkedListNode<Pair> node = attrList.First;
            for (; node != null; node = node.Next)
            {
                if (index < 0) break;
                if (node.Value.newName == listBoxSel.SelectedItem.ToString())
                {
                    if (node.Next == null)
                    {
                        break;
                    }
                    else
                    {
                        refItem = node.Next;
                        break;
                    }
                }
            }

            if (refItem != null)
            {
                attrList.Remove(node);
                attrList.AddAfter(refItem, node);
                index++;
            }

            RefreshList();
            listBoxSel.SelectedIndex = index;
        }

        /// <summary>
        /// Copies the selected display name into the rename box. The null check covers RefreshList
        /// clearing the items, which leaves no selection.
        /// </summary>
        private void listBoxSel_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (listBoxSel.SelectedItem != null)
                textBox1.Text = listBoxSel.SelectedItem.ToString();
        }

        /// <summary>
        /// Changes only newName of the first node matching the selected text; name, used for the
        /// duplicate check and saved as the name attribute, is kept. With no selection the loop
        /// runs off the end and node is null; an empty box also changes nothing.
        /// </summary>
        private void btnRename_Click(object sender, EventArgs e)
        {
            int index;
            LinkedListNode<Pair> node = attrList.First;
            for (; node != null; node = node.Next)
            {
                index = listBoxSel.SelectedIndex;
                if (index != -1 && node.Value.newName == listBoxSel.SelectedItem.ToString())
                {
                    break;
                }
            }

            if (node != null && textBox1.Text != "")
                node.Value.newName = textBox1.Text;

            RefreshList();
        }

        /// <summary>
        /// Replaces attrList with the stored table. The combo text is used as an XPath step below
        /// the root, so the table is the root's child element of that name, and each of its
        /// children gives one Pair from its name and proxyName attributes, in document order.
        /// </summary>
        private void comboBoxList_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.Load(Functions.tt_catalog);

                XmlNode table = doc.DocumentElement.SelectSingleNode(comboBoxList.Text);
                attrList.Clear();
                // take all attribute
                for (int i = 0; i < table.ChildNodes.Count; i++)
                {
                    string name = table.ChildNodes[i].Attributes["name"].Value;
                    string newName = table.ChildNodes[i].Attributes["proxyName"].Value;
                    Pair entry = new Pair(name, newName, "");
                    attrList.AddLast(entry);
                }

                RefreshList();
            }
            catch //no catalogue
            {
                MessageBox.Show(Ylib.getMsg(22, 52117) + Functions.tt_catalog);
            }
        }

        /// <summary>
        /// Deletes the chosen table from the catalogue; the table named Standard is never deleted
        /// here. The outer catch covers the file failing to load, the inner one a name that selects
        /// or removes no child, in which case the file is not saved.
        /// </summary>
        private void buttonDelete_Click(object sender, EventArgs e)
        {
            if (comboBoxList.Text == "Standard") return;

            XmlDocument doc = new XmlDocument();

            bool itemdeleted = false;

            try
            {
                doc.Load(Functions.tt_catalog);
                //delete node named comboBoxList.Text
                try
                {
                    XmlNode table = doc.DocumentElement.SelectSingleNode(comboBoxList.Text);
                    doc.DocumentElement.RemoveChild(table);
                    comboBoxList.Text = "";
                    itemdeleted = true;
                    doc.Save(Functions.tt_catalog);
                }
                catch
                {
                    MessageBox.Show(Ylib.getMsg(22, 52117) + Functions.tt_catalog);
                    return;
                }
            }
            catch //no catalogue
            {
                MessageBox.Show(Ylib.getMsg(22, 52116) + Functions.tt_catalog);
                return;
            }
            if (!itemdeleted) { MessageBox.Show(Ylib.getMsg(22, 52155)); }
            Functions.RefreshTableList(comboBoxList);
        }

        /// <summary>
        /// Adds the current list as a table named by the combo text. If the load fails while the
        /// file exists, the file is left untouched; if there is no file, a new one holding only an
        /// XML declaration and an empty Root element is written first.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            XmlDocument doc = new XmlDocument();

            bool itemexists = false;
            bool itemloaded = false;
            try
            {
                doc.Load(Functions.tt_catalog);
                itemloaded = true;
            }
            catch when (System.IO.File.Exists(Functions.tt_catalog)) //catalogue not readable: kept as it is
            {
                MessageBox.Show(Ylib.getMsg(22, 52116) + Functions.tt_catalog);
                return;
            }
            catch //no catalogue
            {
                XmlDeclaration xmldecl;
                xmldecl = doc.CreateXmlDeclaration("1.0", "utf-8", null);

                XmlElement rootElement = doc.CreateElement("Root");

                doc.InsertBefore(xmldecl, doc.DocumentElement);
                doc.AppendChild(rootElement);

                doc.Save(Functions.tt_catalog);
            }

            // A name that is not a valid XML element name makes VerifyName throw, and itemexists =
            // true then blocks the write. An existing table of that name is reported and removed,
            // so the new one replaces it instead of appearing twice.
            if (itemloaded)
            {
                //find node named comboBoxList.Text
                try
                {
                    XmlNode table = doc.DocumentElement.SelectSingleNode(XmlConvert.VerifyName(comboBoxList.Text));

                    if (table != null)
                    {
                        itemexists = true;
                        MessageBox.Show(Ylib.getMsg(22, 52156));
                        //remove old one and replace with new one
                        doc.DocumentElement.RemoveChild(table);
                        itemexists = false;
                    }
                }
                catch //no item
                {
                    MessageBox.Show(Ylib.getMsg(22, 52157));
                    itemexists = true;
                }
            }
            else
            {
                // The new catalogue holds no tables yet, so only the name check matters here.
                try
                {
                    XmlNode table = doc.DocumentElement.SelectSingleNode(XmlConvert.VerifyName(comboBoxList.Text));
                }
                catch //no item
                {
                    MessageBox.Show(Ylib.getMsg(22, 52157));
                    itemexists = true;
                }
            }

            //add a new one
            if (!itemexists)
            {
                string tableName = comboBoxList.Text;
                XmlElement table = doc.CreateElement(tableName);
                doc.DocumentElement.AppendChild(table);
                //add attributes
                LinkedListNode<Pair> node = attrList.First;
                int i = 0;
                while (node != null)
                {
                    XmlElement element = doc.CreateElement("Attr" + i);
                    element.SetAttribute("name", node.Value.name);
                    element.SetAttribute("proxyName", node.Value.newName);
                    table.AppendChild(element);

                    node = node.Next;
                    i++;
                }
                doc.Save(Functions.tt_catalog);
                Functions.RefreshTableList(comboBoxList);
                // Selecting the saved name again reloads attrList from the file just written, when
                // the index changes.
                comboBoxList.SelectedIndex = comboBoxList.FindStringExact(tableName);
            }
        }

        /// <summary>
        /// Writes the current list back into the chosen table, replacing it. Nothing is written
        /// when the catalogue fails to load, no name is chosen or the name is not valid, and
        /// m_cSelXMLNode then keeps its previous value.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            // Because btnOK has DialogResult OK, a dialog shown with ShowDialog closes after this
            // handler whichever path it takes, the early return included.
            XmlDocument doc = new XmlDocument();
            bool loaded = false;
            try
            {
                // A load failure is silent: no message appears and nothing is written.
                doc.Load(Functions.tt_catalog);
                loaded = true;
            }
            catch //no catalogue
            {
            }

            //update node named comboBoxList.Text
            if (loaded && comboBoxList.Text.Length > 0)
            {
                XmlNode table;
                try
                {
                    table = doc.DocumentElement.SelectSingleNode(XmlConvert.VerifyName(comboBoxList.Text));
                }
                catch //no item
                {
                    // An invalid table name blocks the write, as it blocks the save.
                    MessageBox.Show(Ylib.getMsg(22, 52157));
                    return;
                }

                // Unlike btnSave_Click, an existing table is replaced without a message and a
                // missing one is simply created; either way the rebuilt table ends up last under
                // the root.
                if (table != null)
                {
                    doc.DocumentElement.RemoveChild(table);
                }

                string tableName = comboBoxList.Text;
                XmlElement newTable = doc.CreateElement(tableName);
                doc.DocumentElement.AppendChild(newTable);
                //add attributes
                LinkedListNode<Pair> node = attrList.First;
                int i = 0;
                // Same Attr0, Attr1, ... layout as btnSave_Click, so
                // comboBoxList_SelectedIndexChanged reads both back alike.
                while (node != null)
                {
                    XmlElement element = doc.CreateElement("Attr" + i);
                    element.SetAttribute("name", node.Value.name);
                    element.SetAttribute("proxyName", node.Value.newName);
                    newTable.AppendChild(element);

                    node = node.Next;
                    i++;
                }
                doc.Save(Functions.tt_catalog);
                // Set only after a write; EditTable_Load uses this name to preselect the table.
                m_cSelXMLNode = tableName;
            }
        }
        #endregion
    }
}

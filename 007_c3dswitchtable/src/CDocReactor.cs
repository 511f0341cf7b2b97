using System;

using Autodesk.AutoCAD.ApplicationServices;

namespace c3d_switchtable
{
    /// <summary>
    /// Tracks every open document, keyed by the Document reference, with a flag telling whether
    /// this object's handlers are attached to it. When a command of the document ends or is
    /// cancelled the erase and modify handlers of CDbReactor are no longer muted by a VERSIONGUID
    /// change made during it.
    /// </summary>
    public class CDocReactor
    {
        private System.Collections.Hashtable m_docsTable;

        /// <summary>
        /// Fills the hash table with the documents already open; Do() attaches to them.
        /// </summary>
        public CDocReactor()
        {
            m_docsTable = new System.Collections.Hashtable();
            try
            {
                foreach (Document doc in Application.DocumentManager)
                {
                    Document d = doc;
                    addDoc(ref d);
                }
            }
            catch
            {
                //nothing to do
            }
        }

        /// <summary>
        /// Adds a document in unattached state; a document already present keeps its flag.
        /// </summary>
        public void addDoc(ref Document doc)
        {
            if (!m_docsTable.ContainsKey(doc))
            {
                m_docsTable.Add(doc, new CBoolClass(false));
            }
        }

        /// <summary>
        /// Detaches the handlers of a document and removes it from the hash table.
        /// </summary>
        public void removeDoc(ref Document doc)
        {
            if (m_docsTable.ContainsKey(doc))
            {
                CBoolClass attached = (CBoolClass)(m_docsTable[doc]);
                if (attached.val)
                {
                    doc.CommandEnded -= callback_CommandEnded;
                    doc.CommandCancelled -= callback_CommandEnded;
                    attached.val = false;
                }
                m_docsTable.Remove(doc);
            }
        }

        /// <summary>
        /// Attaches the handlers to every document in the hash table that has none yet.
        /// </summary>
        public void Do()
        {
            foreach (System.Collections.DictionaryEntry de in m_docsTable)
            {
                CBoolClass attached = (CBoolClass)(de.Value);
                if (!attached.val)
                {
                    Document doc = (Document)(de.Key);
                    doc.CommandEnded += callback_CommandEnded;
                    doc.CommandCancelled += callback_CommandEnded;
                    attached.val = true;
                }
            }
        }

        private void callback_CommandEnded(object sender, CommandEventArgs e)
        {
            CDbReactor.m_cIsEventBlocked = 0;
        }
    }
}

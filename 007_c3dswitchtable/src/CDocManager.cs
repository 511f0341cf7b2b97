using System;
using System.Collections.Generic;

using Autodesk.Civil;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows;

namespace c3d_switchtable
{
    /// <summary>
    /// Mutable box for a per-database flag. Hashtable entries cannot be reassigned while Do or Undo
    /// enumerate the table, but val can be changed in place, which is how the subscribed state is
    /// updated mid-loop.
    /// </summary>
    internal class CBoolClass
    {
        public bool val;
        public CBoolClass(bool val)
        {
            this.val = val;
        }

        public override string ToString()
        {
            return val.ToString();
        }
    }

    /// <summary>
    /// Tracks every open drawing database, keyed by the Database reference, with a flag telling
    /// whether this object's handlers are attached to it.
    /// </summary>
    public class CDbReactor
    {
        private Autodesk.AutoCAD.DatabaseServices.Database m_db;
        private System.Collections.Hashtable m_dbsTable;
        private bool m_bDone;
        /// <summary>
        /// Shared by every instance and every database: nonzero mutes the erase and modify
        /// handlers. It is set during saves, after a VERSIONGUID change, and around an update, so
        /// that the changes the update makes itself are not handled again.
        /// </summary>
        public static int m_cIsEventBlocked;


        /// <summary>
        /// (Initializes and) Fills the hash table with all databases of all current documents.
        /// This assumes that no alignments were already modified.
        /// </summary>
        public CDbReactor()
        {
            m_bDone = false;
            m_dbsTable = new System.Collections.Hashtable();
            collectAllDbs();
            Do();
        }


        /// <summary>
        /// This function fills the hashtable with all databases in the docs and initializes
        /// their modified-status with false.
        /// 
        /// Call this function whenever a new document is opened and call Do(), a function
        /// that (re)sets the states of the DBs.
        /// </summary>
        public void collectAllDbs()
        {
            try
            {
                DocumentCollection acDocMgr = Application.DocumentManager;
                System.Collections.IEnumerator docs = acDocMgr.GetEnumerator();
                while (docs.MoveNext())
                {
                    Autodesk.AutoCAD.DatabaseServices.Database db = ((Autodesk.AutoCAD.ApplicationServices.Document)(docs.Current)).Database;
                    addDb(ref db);
                }
            }
            catch (System.Exception e)
            {
                WriteLine(e.Message);
            }
        }


        /// <summary>
        /// This function takes a database and adds it to the hash table in unmodified
        /// status.
        /// It doesn't call Do(), cause you can call this function in order to collect various
        /// documents as database- elements into the hash table without attaching callbacks
        /// to the databases.
        /// </summary>
        /// <param name="db"></param>
        public void addDb(ref Autodesk.AutoCAD.DatabaseServices.Database db)
        {
            // A database already present keeps its existing flag, so adding it again never leads
            // to a second subscription.
            if (!m_dbsTable.ContainsKey(db))
            {
                m_dbsTable.Add(db, new CBoolClass(false));
            }
        }


        /// <summary>
        /// This function removes a database from the hash table (and frees its callback).
        /// </summary>
        /// <param name="db"></param>
        public void removeDb(ref Autodesk.AutoCAD.DatabaseServices.Database db)
        {
            if (m_dbsTable.ContainsKey(db))
            {
                // Handlers are detached before the entry is removed; once it is removed, Undo can
                // no longer find this database to detach it.
                UndoADb(ref db);
                m_dbsTable.Remove(db);
            }
        }


        /// <summary>
        /// This function attaches callbacks to all databases in the database-hashtable,
        /// that are not registered as modified.
        /// It sets the boolean accordingly.
        /// </summary>
        public void Do()
        {
            if (!m_bDone)
            {
                m_bDone = true;
            }
            try
            {
                // Only entries still flagged false get handlers, so calling Do again after addDb
                // attaches just the new database. Subscribing twice would run each handler twice
                // per event.
                foreach (System.Collections.DictionaryEntry de in m_dbsTable)
                {
                    CBoolClass isItFollowed = (CBoolClass)(de.Value);
                    if (isItFollowed.ToString().ToLower() == "true")
                    {
                        //nothing to do; already attached to DB.
                    }
                    else
                    {
                        m_db = ((Autodesk.AutoCAD.DatabaseServices.Database)(de.Key));
                        m_db.ObjectErased += callback_ObjectErased;
                        m_db.ObjectModified += callback_ObjectModified;
                        m_db.AbortSave += new System.EventHandler(callback_AbortSave);
                        m_db.BeginSave += new Autodesk.AutoCAD.DatabaseServices.DatabaseIOEventHandler(callback_BeginSave);
                        m_db.SaveComplete += new Autodesk.AutoCAD.DatabaseServices.DatabaseIOEventHandler(callback_SaveComplete);
                        m_db.SystemVariableChanged += new Autodesk.AutoCAD.DatabaseServices.SystemVariableChangedEventHandler(callback_SystemVariableChanged);
                        isItFollowed.val = true;
                    }
                }
            }
            catch
            {
                //nothing to do
            }
        }


        
        /// <summary>
        /// This function detaches the callback of all databases in the database-hashtable.
        /// </summary>
        public void Undo()
        {
            if (!m_bDone)
            {
                return;
            }
            else
            {
                m_bDone = false;
            }
            try
            {
                System.Collections.IDictionaryEnumerator enumeratorDB = m_dbsTable.GetEnumerator();
                while (enumeratorDB.MoveNext())
                {
                    System.Collections.DictionaryEntry de = (System.Collections.DictionaryEntry)(enumeratorDB.Current);
                    CBoolClass subscribed = (CBoolClass)(de.Value);
                    if (subscribed.ToString().ToLower() == "false")
                    {
                        //no need to unregister
                    }
                    else
                    {
                        m_db = ((Autodesk.AutoCAD.DatabaseServices.Database)(de.Key));
                        // Removing with a new delegate works because delegates compare equal by
                        // target and method, so this removes the handler added in Do.
                        m_db.ObjectErased -= callback_ObjectErased;
                        m_db.ObjectModified -= callback_ObjectModified;
                        m_db.AbortSave -= new System.EventHandler(callback_AbortSave);
                        m_db.BeginSave -= new Autodesk.AutoCAD.DatabaseServices.DatabaseIOEventHandler(callback_BeginSave);
                        m_db.SaveComplete -= new Autodesk.AutoCAD.DatabaseServices.DatabaseIOEventHandler(callback_SaveComplete);
                        m_db.SystemVariableChanged -= new Autodesk.AutoCAD.DatabaseServices.SystemVariableChangedEventHandler(callback_SystemVariableChanged);
                        subscribed.val = false;
                    }
                }
            }
            catch
            {
                //nothing to do
            }
        }

        /// <summary>
        /// This function unregisters the callback of a given database.
        /// 
        /// This function is called, when a document is closed. Its callback has to be removed because otherwise our own db-callbacks
        /// try to subscribe to non-functional databases, which would throw an exception.
        /// </summary>
        /// <param name="db"></param>
        public void UndoADb(ref Autodesk.AutoCAD.DatabaseServices.Database db)
        {
            // The flag tells whether Do has attached to the databases; detaching one of them leaves
            // it set for the others.
            if (!m_bDone)
            {
                return;
            }
            try
            {
                if (!m_dbsTable.Contains(db))
                {
                    return;
                }
                CBoolClass subscribed = (CBoolClass)(m_dbsTable[db]);
                if (subscribed.ToString().ToLower() == "false")
                {
                    return;
                }
                m_db = db;
                m_db.ObjectErased -= callback_ObjectErased;
                m_db.ObjectModified -= callback_ObjectModified;
                m_db.AbortSave -= new System.EventHandler(callback_AbortSave);
                m_db.BeginSave -= new Autodesk.AutoCAD.DatabaseServices.DatabaseIOEventHandler(callback_BeginSave);
                m_db.SaveComplete -= new Autodesk.AutoCAD.DatabaseServices.DatabaseIOEventHandler(callback_SaveComplete);
                m_db.SystemVariableChanged -= new Autodesk.AutoCAD.DatabaseServices.SystemVariableChangedEventHandler(callback_SystemVariableChanged);
                subscribed.val = false;
            }
            catch
            {
                //nothing to do
            }
        }

        [System.Runtime.InteropServices.DllImport("C3D_TurnOut.arx", CharSet = System.Runtime.InteropServices.CharSet.Auto, EntryPoint = "UpdateTurnOuts")]
        extern private static int UpdateTurnOuts(string axid, int erase);

        private void callback_ObjectErased(object sender, ObjectErasedEventArgs e)
        {
            if (e.DBObject.IsUndoing) return; // don't do anything if we are in a Undo-Redo

            // Exact type match: classes derived from Line are not treated as switch lines, and
            // only lines carrying C3D_TO_RH xdata count.
            if (e.DBObject.GetType() == typeof(Autodesk.AutoCAD.DatabaseServices.Line) && XData.GetData("C3D_TO_RH", e.DBObject, (short)DxfCode.ExtendedDataReal) != null && CDbReactor.m_cIsEventBlocked == 0)
            {
                // Remove turnoutpart => update table
                CDbReactor.m_cIsEventBlocked = 1;
                // The flag is raised before the update so that objects changed by the table update
                // do not re-enter these handlers.
                Functions.UpdateTable();
                CDbReactor.m_cIsEventBlocked = 0;

            }


        }

        private void callback_ObjectModified(object sender, ObjectEventArgs e)
        {

            if (e.DBObject.IsUndoing) return; // don't do anything if we are in a Undo-Redo

            if (e.DBObject.GetType() == typeof(Autodesk.Civil.DatabaseServices.Alignment) && CDbReactor.m_cIsEventBlocked == 0)
            {
                // Muted before the native call because it edits the dependent switches, and those
                // edits would otherwise raise ObjectModified again in the middle of this handler.
                CDbReactor.m_cIsEventBlocked = 1;
                // The alignment is passed by its handle as a string, with 0 for erase; the return
                // value is used as the count of switches changed.
                int UpdateCount = UpdateTurnOuts(e.DBObject.Handle.ToString(), 0);
                // The table is rebuilt only when at least one switch changed; zero or a negative
                // result leaves it alone.
                if (UpdateCount > 0)
                {
                    Functions.UpdateTable();
                }
                CDbReactor.m_cIsEventBlocked = 0;
            }
            else if (e.DBObject.GetType() == typeof(Autodesk.AutoCAD.DatabaseServices.Line) && XData.GetData("C3D_TO_RH", e.DBObject, (short)DxfCode.ExtendedDataReal) != null && CDbReactor.m_cIsEventBlocked == 0)
            {
                Functions.UpdateTable();
            }


        }

        private void callback_AbortSave(object sender, EventArgs e)
        {
            // A cancelled save ends the mute the same way a completed one does.
            CDbReactor.m_cIsEventBlocked = 0;
        }

        private void callback_BeginSave(object sender, DatabaseIOEventArgs e)
        {
            // Saving writes objects, so the handlers stay muted until SaveComplete or AbortSave.
            CDbReactor.m_cIsEventBlocked = 1;
        }

        private void callback_SaveComplete(object sender, DatabaseIOEventArgs e)
        {
            CDbReactor.m_cIsEventBlocked = 0;
        }

        private void callback_SystemVariableChanged(object sender, SystemVariableChangedEventArgs e)
        {

            //If someone changes a property of the drawing, then its guid changes which results in a messagebox and a wrong update.
            //So we want to know if a guid has been changed and then mute the event handler.
            //(To detect, if an alignment was modified, we cannot capture the undo-event)
            if (e.Name.ToUpper() == "VERSIONGUID")
            {
                CDbReactor.m_cIsEventBlocked = 1;
            }
        }

        private void WriteLine(Object obj)
        {
            string os = "\nDB Events: " + obj.ToString();

            try
            {
                // Messages go to the active document's command line; with no active document they
                // are dropped without error.
                if (Application.DocumentManager.MdiActiveDocument != null
                    && Application.DocumentManager.Count > 0
                    && Application.DocumentManager.MdiActiveDocument.Editor != null)
                {
                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(os);
                }
                else
                {
                    return;
                }
            }
            catch
            {
                //problem with writing strings into messagebox, but the system continues to work
            }
        }



    }

    public class CDocManager
    {


        private CDbReactor m_cDbReactor;
        private CDocReactor m_cDocReactor;

        /// <summary>
        /// This constructor takes all current documents and adds it to the tracking-list.
        /// </summary>
        public CDocManager()
        {
            // The CDbReactor constructor already collects all open databases and attaches to them,
            // so the Do call below finds every flag true and attaches nothing more.
            m_cDbReactor = new CDbReactor();
            m_cDocReactor = new CDocReactor();
            m_cDbReactor.Do();
            m_cDocReactor.Do();
        }

        /// <summary>
        /// This function attaches a callback to the document-manager.
        /// </summary>
        public void Do()
        {
            try
            {
                DocumentCollection acDocMgr = Application.DocumentManager;
                // Drawings opened or closed later are tracked through these two events; drawings
                // already open were picked up by the constructor.
                acDocMgr.DocumentCreated += new DocumentCollectionEventHandler(callback_DocumentCreated);
                acDocMgr.DocumentToBeDestroyed += new DocumentCollectionEventHandler(callback_DocumentToBeDestroyed);
            }
            catch (System.Exception e)
            {
                WriteLine(e.Message);
            }
        }


        /// <summary>
        /// This function calls the db-reactor function that adds the new db to the
        /// hash-table of dbs and it calls this function to preregister the document.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void callback_DocumentCreated(object sender, DocumentCollectionEventArgs e)
        {
            try
            {
                Document doc = e.Document;
                Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
                // The new database enters unflagged, so the following Do subscribes only it and
                // leaves the others as they are.
                m_cDbReactor.addDb(ref db);
                m_cDbReactor.Do();

                m_cDocReactor.addDoc(ref doc);
                m_cDocReactor.Do();
            }
            catch (System.Exception ex)
            {
                WriteLine(ex.Message);
            }
        }


        /// <summary>
        /// This function calls the db-reactor function that removes the db attached to the
        /// document from the hash-table of dbs and it calls this function to preregister the document.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void callback_DocumentToBeDestroyed(object sender, DocumentCollectionEventArgs e)
        {
            try
            {
                Document doc = e.Document;
                Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
                // Runs while the document still exists, so its handlers are detached while its
                // database is still usable.
                m_cDbReactor.removeDb(ref db);

                m_cDocReactor.removeDoc(ref doc);
            }
            catch (System.Exception ex)
            {
                WriteLine(ex.Message);
            }
        }

        private void WriteLine(Object obj)
        {
            string os = "\nDOCMAN Events: " + obj.ToString();

            try
            {
                if (Application.DocumentManager.MdiActiveDocument != null
                    && Application.DocumentManager.Count > 0
                    && Application.DocumentManager.MdiActiveDocument.Editor != null)
                {
                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(os);
                }
                else
                {
                    return;
                }
            }
            catch
            {
                //problem with writing strings into messagebox, but the system continues to work
            }
        }
    }


}

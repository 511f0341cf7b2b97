/*
 * Reads and writes extended entity data (XData) tagged with a registered application name, and
 * stores or fetches single integers in Xrecords kept in a sub-dictionary of the drawing's named
 * objects dictionary. The two GetData overloads scan an application's XData for the first value
 * whose type code equals the requested one. The id-based overload opens the object in its own
 * open-close transaction, while the other reads an object the caller already has open. SetData
 * registers the application name when it is absent, then replaces the object's XData for that name
 * with one value. All database access goes through the active document.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;


namespace c3d_switchtable
{
    class XData
    {

        // --- GetData through Obj ID
        public static object GetData(string EEDName, ObjectId objId, short type)        {
            // The active document's transaction manager is used, so the id must belong to that
            // drawing.
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            object r = null;
            // Any exception, such as one raised for an invalid or erased id, is swallowed and the
            // method returns null.
            try {
                OpenCloseTransaction transaction = doc.TransactionManager.StartOpenCloseTransaction();

                using (transaction)                {
                    DBObject ent = transaction.GetObject(objId, OpenMode.ForRead);
                    // This is null when the object has no XData for this application name, and the
                    // result then stays null.
                    ResultBuffer rb = ent.GetXDataForApplication(EEDName);
                    if(rb != null){
                        TypedValue[] tvArr = rb.AsArray();
                        // Index 0 holds the application name (code 1001), which matches none of
                        // the four accepted codes, so the scan effectively starts at the stored
                        // values.
                        for (int i = 0; i < tvArr.Length; i++) {
                            bool isTypeAuth= false;
                            short xDataType = tvArr[i].TypeCode;
                            // Only these four codes can match. Any other requested type leaves
                            // every entry unmatched and the result null; for example, asking for
                            // ExtendedDataInteger16 when the data is the name plus one real finds
                            // nothing.
                            if (type == (short)DxfCode.ExtendedDataReal && xDataType == (short)DxfCode.ExtendedDataReal) {
                                isTypeAuth = true;
                            }else if (type == (short)DxfCode.ExtendedDataInteger32 && xDataType == (short)DxfCode.ExtendedDataInteger32)            {
                                isTypeAuth = true;
                            }else if (type == (short)DxfCode.ExtendedDataAsciiString && xDataType == (short)DxfCode.ExtendedDataAsciiString)        {
                                isTypeAuth = true;
                            }else if (type == (short)DxfCode.ExtendedDataInteger16 && xDataType == (short)DxfCode.ExtendedDataInteger16)        {
                                isTypeAuth = true;
                            }if (isTypeAuth){
                                // Only the first matching entry is returned, as a boxed object
                                // that the caller must cast to the matching type.
                                r = tvArr[i].Value;
                                break;
                            }
                        }
                        rb.Dispose();
                    }              
                    // Committing closes the read-only open; nothing was modified.
                    transaction.Commit();
                }
            } catch {
            }
            return r;
        }


        // --- GetData through DBObj
        public static object GetData(string EEDName, DBObject entity, short type)
        {
            // A null entity yields null. No transaction is started here, so the caller must keep
            // the object open during the call.
            object retObj = null;
            if (entity != null)
            {
                // Get the application's extended data for this entity
                ResultBuffer rb = entity.GetXDataForApplication(EEDName);
                if (rb != null)
                {
                    TypedValue[] tvArr = rb.AsArray();
                    for (int i = 0; i < tvArr.Length; i++)
                    {
                        bool isTypeAuthorised = false;
                        short xDataType = tvArr[i].TypeCode;
                        if (type == (short)DxfCode.ExtendedDataReal && xDataType == (short)DxfCode.ExtendedDataReal)
                        {
                            isTypeAuthorised = true;
                        }
                        else if (type == (short)DxfCode.ExtendedDataInteger32 && xDataType == (short)DxfCode.ExtendedDataInteger32)
                        {
                            isTypeAuthorised = true;
                        }
                        else if (type == (short)DxfCode.ExtendedDataAsciiString && xDataType == (short)DxfCode.ExtendedDataAsciiString)
                        {
                            isTypeAuthorised = true;
                        }
                        else if (type == (short)DxfCode.ExtendedDataInteger16 && xDataType == (short)DxfCode.ExtendedDataInteger16)
                        {
                            isTypeAuthorised = true;
                        }
                        if (isTypeAuthorised)
                        {
                            retObj = tvArr[i].Value;
                            break;
                        }
                    }
                    // Only the buffer is disposed; the entity stays open for the caller.
                    rb.Dispose();
                }
            }
             return retObj;
        }



        /// <summary>
        /// Returns 1 once the XData is written. Exceptions from opening the object or from the
        /// casts below are not caught and reach the caller.
        /// </summary>
        public static int SetData(ObjectId objId, string EEDName, object value, short type){
            int retVal = 0;
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            ResultBuffer resBuff = null;
            OpenCloseTransaction transaction = doc.TransactionManager.StartOpenCloseTransaction();
            using (transaction)            {
                DBObject ent = transaction.GetObject(objId, OpenMode.ForRead);
                if (type == (short)DxfCode.ExtendedDataReal )                {
                    // The boxed value must be exactly the matching type. For example,
                    // ExtendedDataReal needs a boxed double, because unboxing a boxed int as
                    // double throws InvalidCastException.
                    resBuff = new ResultBuffer(new TypedValue((int)DxfCode.ExtendedDataRegAppName, EEDName), new TypedValue(type, (double)value));
                }else if(type == (short)DxfCode.ExtendedDataInteger32 ){
                    resBuff = new ResultBuffer(new TypedValue((int)DxfCode.ExtendedDataRegAppName, EEDName),new TypedValue(type, (int)value));
                }else if (type == (short)DxfCode.ExtendedDataAsciiString)                {
                    resBuff = new ResultBuffer(new TypedValue((int)DxfCode.ExtendedDataRegAppName, EEDName), new TypedValue(type, (string)value));
                }else if (type == (short)DxfCode.ExtendedDataInteger16)                {
                    resBuff = new ResultBuffer(new TypedValue((int)DxfCode.ExtendedDataRegAppName, EEDName), new TypedValue(type, (short)value));
                }                
                // XData can only use an application name that exists in the RegAppTable, so the
                // record is added first, and the table is upgraded to write only in that case.
                RegAppTable rt = (RegAppTable)transaction.GetObject(doc.Database.RegAppTableId, OpenMode.ForRead, false);                if (!rt.Has(EEDName))                {
                    rt.UpgradeOpen();
                    RegAppTableRecord rr = new RegAppTableRecord();                    rr.Name = EEDName;                    rt.Add(rr);                    transaction.AddNewlyCreatedDBObject(rr, true);
                }                
                // The object is upgraded to write just before the change. Assigning XData replaces
                // this application's XData with the name plus the single value.
                ent.UpgradeOpen();                ent.XData = resBuff;                resBuff.Dispose();                retVal++;                transaction.Commit();
            }
            return retVal;
        }

       

        // --- dictionnary and Xrecords
         public static bool SetXrecord(string dctname, string recname, int recVal) {
            // res reports success, and checkNew marks an Xrecord created here, which must still be
            // added to the dictionary and the transaction.
            bool res = false;
            bool checkNew = false;
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;    
            // Writing to the database needs a document lock, which the finally block releases.
            DocumentLock dl= doc.LockDocument(DocumentLockMode.Write, "", "", false);
            Database db = doc.Database;
            OpenCloseTransaction tr = null;
            DBDictionary dg = null;
            try {
                 tr = db.TransactionManager.StartOpenCloseTransaction();
            }catch {}

            try {
            if (tr != null) using (tr)            {
                 DBDictionary nameD = (DBDictionary)tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForWrite, false);
                try   {
                    // GetAt throws when no entry has this name, and the catch then creates the
                    // sub-dictionary and stores it in the named objects dictionary.
                    dg = (DBDictionary)tr.GetObject(nameD.GetAt(dctname), OpenMode.ForWrite);
                }catch{
                    dg = new DBDictionary();
                    nameD.SetAt(dctname, dg);
                    tr.AddNewlyCreatedDBObject(dg, true);
                }

                Xrecord xRec = null;
                // An existing record is overwritten in place; otherwise a new one is built.
                if (dg.Contains(recname)){
                    xRec = (Xrecord)tr.GetObject(dg.GetAt(recname), OpenMode.ForWrite);
                }else{
                    xRec = new Xrecord();        checkNew = true;
                }
                // The record holds a single Int32 entry that replaces any earlier data, so a
                // recVal of 5 is stored as one TypedValue (Int32, 5).
                xRec.Data = new ResultBuffer(new TypedValue((int)DxfCode.Int32, recVal));
                if (checkNew) {
                    // SetAt returns the new entry's id, and only a non-null id leads to
                    // registering the record with the transaction and reporting true.
                    if (!dg.SetAt(recname, xRec).IsNull){
                        tr.AddNewlyCreatedDBObject(xRec, true);
                        res = true;
                    }
                }else{
                    // For an existing record, success is reported once its data has been replaced.
                    if (!checkNew){
                        res = true;
                    }
                }
                tr.Commit();
            }
            } finally {
            // The lock is released even when no transaction could be started, and in that case the
            // method returns false, or when setting the record fails.
            dl.Dispose();
            }
             return res;
         }


        /// <summary>
        /// Returns true and sets recVal only when the record exists and its first value has an
        /// integer type code; otherwise recVal keeps the caller's value.
        /// </summary>
        public static bool GetXrecord(string dctname, string recname, ref int recVal){
            bool res= false;
            OpenCloseTransaction tr = null;
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            // If the transaction cannot be started, tr stays null and the method returns false.
            try {tr = db.TransactionManager.StartOpenCloseTransaction(); }catch{}
            DBDictionary nameD = null, dg = null;
            Xrecord xRec = null;
            ResultBuffer rb = null;


            if ((tr != null)){
                try {
                    nameD = (DBDictionary)tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead, false);
                    // A missing sub-dictionary makes GetAt throw; the exception is caught below
                    // and the result stays false.
                    dg = (DBDictionary)tr.GetObject(nameD.GetAt(dctname), OpenMode.ForRead);
                    // Keys are compared as exact strings, and the loop stops at the first match.
                    foreach (DBDictionaryEntry e in dg){
                        if (e.m_key == recname){
                            xRec = (Xrecord)tr.GetObject(dg.GetAt(e.m_key), OpenMode.ForRead, false);
                            if ((rb = xRec.Data) != null){
                                TypedValue[] vals = rb.AsArray();
                                // Only the first value is examined. For example, a record written
                                // by SetXrecord with the value 7 holds one Int32 entry, so this
                                // returns 7.
                                if ((vals.Length>0)&& (vals[0].TypeCode == (short)DxfCode.Int8 
                                    || vals[0].TypeCode == (short)DxfCode.Int16
                                    || vals[0].TypeCode == (short)DxfCode.Int32
                                    || vals[0].TypeCode == (short)DxfCode.Int64)){
                                    recVal = (int)vals[0].Value;  res = true;
                                }
                            }
                            break;
                        }
                    }
                    
                }catch{} 
                // Commit runs even after a caught exception, which closes the read-only opens.
                tr.Commit();
            }
            return res;
        }


    }
}

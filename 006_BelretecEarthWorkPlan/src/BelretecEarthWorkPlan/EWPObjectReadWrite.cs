using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace BelretecEarthWorkPlan
{
    /// <summary>
    /// Wraps a database object with a transaction that is committed, never aborted, when disposed.
    /// </summary>
    public class EWPObjectReadWrite<ObjectType> : IDisposable
        where ObjectType : DBObject
    {
        public ObjectType DbObject { get; private set; }

        public EWPObjectReadWrite(ObjectId objectId, OpenMode openMode)
        {
            this.transaction = objectId.Database.TransactionManager.StartTransaction();
            this.DbObject = (ObjectType)this.transaction.GetObject(objectId, openMode);
        }

        ~EWPObjectReadWrite()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private Transaction transaction;
        private bool disposed;

        private void Dispose(bool disposing)
        {
            // Set after a commit succeeds, when there is no transaction or on the finalizer path, so
            // a failed commit leaves this false.
            if (this.disposed) { return; }

            try
            {
                if (disposing && this.transaction != null)
                {
                    // Commits only on Dispose; the finalizer runs on its own thread and leaves the
                    // transaction alone.
                    this.transaction.Commit();
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception e)
            {
                throw new Autodesk.AutoCAD.Runtime.Exception(
                    e.ErrorStatus,
                    "Transation commit failed.",
                    e
                    );
            }
            finally
            {
                // The finalizer path does not dispose the transaction itself.
                if (disposing && this.transaction != null)
                {
                    this.transaction.Dispose();
                }
            }

            this.disposed = true;
        }
    }
}

/*
 * Read-only forms of the transaction-backed object wrapper. Each one opens its object ForRead
 * inside a new transaction that commits on Dispose, and the surface variant fixes the type to
 * Surface.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;

namespace BelretecEarthWorkPlan
{
    public class EWPObjectReader<ObjectType> : EWPObjectReadWrite<ObjectType>
        where ObjectType : DBObject
    {
        public EWPObjectReader(ObjectId objectId)
            : base(objectId, OpenMode.ForRead)
        {
        }
    }

    public class EWPSurfaceReader : EWPObjectReader<Surface>
    {
        public EWPSurfaceReader(ObjectId objectId) : base(objectId)
        {
        }
    }
}

/*
 * Pairs a parsed XML Response with an optional parent folder item and a HasParent flag.
 */
using TELSARA.Storage.Responses.XML;

namespace TELSARA.Storage.Responses
{
    public class StorageResponse
    {
        public bool HasParent { get; set; }

        public StorageItem ParentFolder { get; set; }

        public Response Response { get; set; }
    }
}

/*
 * Sends storage requests through the inherited Execute and hands the given client to the base
 * class. Listing sets the filter on the request before running it and returns the response.
 * Deleting reports its outcome as a bool instead of throwing.
 */
using TELSARA.Common.Exceptions;
using TELSARA.Computing;
using TELSARA.Provider.Computing;
using TELSARA.Storage.Models;
using TELSARA.Storage.Requests;
using TELSARA.Storage.Responses;
using System;

namespace TELSARA.Provider.Storage
{
    public class StorageProviderforTS : ProviderBase
    {
        public StorageProviderforTS(HydrogenClient storageClient)
            : base(storageClient)
        {

        }

        public IFolderContent ListContent(string userId, string serviceId, string folderId, string filter)
        {           
            var request = new ListContentRequest(userId, serviceId, folderId);
            request.Filter = filter;
            return Execute<ListContentResponse>(request);
        }

        public bool DeleteFile(string userId, string serviceId, string folderId, string fileId)
        {
            var request = new FileDeleteRequest(userId, serviceId, folderId, fileId, true);
            try
            {
                Execute<FileDeleteResponse>(request);
                return true;
            }
            catch (NotFoundException)
            {
                // A missing file counts as deleted, so repeating a delete still returns true.
                return true;
            }
            catch(Exception)
            {
                // Any other failure is swallowed and reported as false.
                return false;
            }
        }

    }
}

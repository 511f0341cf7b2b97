/*
 * Describes a DELETE call for one stored file. The four ids fill the URL path, and Validate
 * requires all of them. The request headers add a purge delete mode on top of the shared x-ads
 * headers when permanent deletion is on.
 */
using System.Collections.Generic;
using System.Globalization;
using TELSARA.Common;
using TELSARA.Computing;
using TELSARA.Computing.Utils;
using TELSARA.Storage.Responses;

namespace TELSARA.Storage.Requests
{
    public class FileDeleteRequest : StorageRequest<FileDeleteResponse>
    {
        public string UserId { get; set; }
        public string ServiceId { get; set; }
        public string FolderId { get; set; }
        public string FileId { get; set; }
        public bool PermanentDeletion { get; set; }


        /// <summary>
        /// PermanentDeletion defaults to true, so callers get the purge header unless they pass
        /// false.
        /// </summary>
        public FileDeleteRequest(string userId, string serviceId, string folderId, string fileId, bool permanentDeletion = true)
        {
            UserId = userId;
            ServiceId = serviceId;
            FolderId = folderId;
            FileId = fileId;
            PermanentDeletion = permanentDeletion;
        }

        public override IDictionary<string, string> GetRequestHeaders()
        {
            // Starts from the base headers so the tracker, bypass and validate entries stay, then
            // adds the delete mode to that freshly built dictionary.
            var requestHeaders = base.GetRequestHeaders();
            if (PermanentDeletion)
            {
                requestHeaders.Add("x-ads-deletemode", "purge");
            }
            return requestHeaders;
        }

        public override string GetUrl()
        {
            // Ids u1, s1, f1 and x1 give /files/v1/user/u1/service/s1/folder/f1/file/x1.
            return string.Format(CultureInfo.InvariantCulture, "/files/v1/user/{0}/service/{1}/folder/{2}/file/{3}", UserId, ServiceId, FolderId, FileId);
        }

        public override HttpMethod GetHttpMethod()
        {
                return HttpMethod.DELETE; 
        }

        public override void Validate()
        {
            RequestValidator.ValidateRequired("UserId", UserId);
            RequestValidator.ValidateRequired("ServiceId", ServiceId);
            RequestValidator.ValidateRequired("FolderId", FolderId);
            RequestValidator.ValidateRequired("FileId", FileId);
        }
    }
}

using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using TELSARA.Common;
using TELSARA.Identity;
using TELSARA.Storage.Utils;
using DotNetOpenAuth;
using DotNetOpenAuth.Messaging;
using DotNetOpenAuth.OAuth;
using TELSARA.Storage.Responses;
using System.IO;

namespace TELSARA.Storage
{
    /// <summary>
    /// Wraps the shared A360DesktopConsumer and binds every call to one user and service; each
    /// method checks its arguments, builds the item URL and hands off to StorageRestClient.
    /// </summary>
    public class DesktopStorageConsumer
    {
        /// <summary>
        /// Read through on every call, so whatever consumer the wrapper holds at call time signs
        /// the request.
        /// </summary>
        private DesktopConsumer Consumer { get { return _a360DesktopConsumer.Consumer; } }
        private readonly A360DesktopConsumer _a360DesktopConsumer;
        public string UserId { get; set; }
        public string ServiceId { get; set; }

        public DesktopStorageConsumer(A360DesktopConsumer consumer, string userId, string serviceId)
        {
            _a360DesktopConsumer = consumer;
            UserId = userId;
            ServiceId = serviceId;
        }

        /// <summary>
        /// Returns a file identified by storage id.
        /// </summary>
        /// <param name="accessToken">OAuth access token</param>
        /// <param name="folderId">unique folder identifier; can be null; if null the target of the request is a file in the root folder</param>
        /// <param name="fileId">unique file identifier</param>
        /// <param name="headers">raw response headers</param>
        public byte[] GetFile(string accessToken, string folderId, string fileId, out WebHeaderCollection headers)
        {
            // Argument checks come before any URL is built or request sent, so bad input fails
            // locally with no network call.
            if (string.IsNullOrEmpty(accessToken))
            {
                throw new ArgumentException("accessToken");
            }           
            if (string.IsNullOrEmpty(fileId))
            {
                throw new ArgumentException("fileId");
            }
            else
            {
                // A null folderId is passed through as is; the URL helper decides how the root
                // folder is addressed.
                string filePath = RestClientHelper.GetStoredItemUrl(StoredItemType.FILE, UserId, ServiceId, folderId, fileId);
                return StorageRestClient.GetFile(Consumer, filePath, accessToken, out headers);
            }
        }

        /// <summary>
        /// Deletes the file.
        /// </summary>
        /// <param name="accessToken">OAuth access token</param>
        /// <param name="folderId">unique folder identifier; can be null; if null the target of the request is a file in the root folder</param>
        /// /// <param name="fileId">unique file identifier</param>
        public StorageResponse DeleteFile(string accessToken, string folderId, string fileId)
        {
            if (string.IsNullOrEmpty(accessToken))
            {
                throw new ArgumentException("accessToken");
            }
            if (string.IsNullOrEmpty(fileId))
            {
                throw new ArgumentException("fileId");
            }
    
            string filePath = RestClientHelper.GetStoredItemUrl(StoredItemType.FILE, UserId, ServiceId, folderId, fileId);
            
            return StorageRestClient.DeleteFile(Consumer, filePath, accessToken);
        }
       
        /// <summary>
        /// Lists the content of a folder. If the folderId is not specified or set to null the root folder for the current service is assumed. 
        /// If a folder contains files and sub-folders, the returned results will include both type of resources. 
        /// </summary>
        /// <param name="accessToken">OAuth access token</param>
        /// <param name="folderId">unique folder identifier; can be null; if null the target of the request is a file in the root folder</param>
        public StorageResponse List(string accessToken, string folderId)
        {
            if (string.IsNullOrEmpty(accessToken))
            {
                throw new ArgumentException("accessToken");
            }

            // List maps a null or empty folderId to "@root" itself, unlike the other methods,
            // which pass null on to the URL helper.
            string filterFolderId = (string.IsNullOrEmpty(folderId)) ? RestClientHelper.RootFolderId : folderId;

            string folderPath = RestClientHelper.GetStoredItemUrl(StoredItemType.FOLDER, UserId, ServiceId, filterFolderId);

            // Listing always asks for XML, so the result is read into the XML Response model
            // rather than the JSON models.
            return StorageRestClient.List(Consumer, folderPath, accessToken, ResponseFormat.XML);
        }
        
        /// <summary>
        /// Adds a given file to a specific folder on TELSARA service.
        /// </summary>
        /// <param name="accessToken">OAuth access token</param>
        /// <param name="fileName">file name; path included</param>
        /// <param name="folderId">unique folder identifier; can be null; if null the target of the request is a file in the root folder</param>
        /// /// <param name="fileId">unique file identifier</param>
        public StorageResponse PutFile(string accessToken, string fileName, string folderId, string fileId, Dictionary<string, string> metadata)
        {
            if (string.IsNullOrEmpty(accessToken))
            {
                throw new ArgumentException("accessToken");
            }
            if (string.IsNullOrEmpty(fileId))
            {
                throw new ArgumentException("fileId");
            }
            // The whole file is read into memory before upload, so very large files cost their
            // full size in memory.
            byte[] bytes;
            try
            {
                bytes = File.ReadAllBytes(fileName);
            }
            catch(Exception ex)
            {
                // Any read failure (missing file, no access, bad path) is rethrown as
                // ProtocolException with the path in the message and the cause as inner exception.
                throw new ProtocolException(String.Format("data from {0} could not be extracted", fileName), ex);
            }

            string filePath = RestClientHelper.GetStoredItemUrl(StoredItemType.FILE, UserId, ServiceId, folderId, fileId);

            return StorageRestClient.PutFile(Consumer, filePath, accessToken, fileName, bytes, metadata);
        }
        /// <summary>
        /// Create a snapshot of the given file to the root folder on TELSARA service. Multiple files can be put at a time.
        /// </summary>
        /// <param name="fileNames">file names</param>
        /// <param name="accessToken">OAuth access token</param>
        /// <param name="folderId">unique folder identifier; can be null; if null the target of the request is a file in the root folder</param>
        public StorageResponse PostFile(string accessToken, string[] fileNames, string folderId)
        {
            if (string.IsNullOrEmpty(accessToken))
            {
                throw new ArgumentException("accessToken");
            }
            // Only a null array is rejected; an empty array and null or empty names inside it are
            // passed on unchecked.
            if (fileNames == null)
            {
                throw new ArgumentNullException("fileNames");
            }

            // No file id is given, so the URL names the folder and the service assigns the new
            // file's id.
            string folderPath = RestClientHelper.GetStoredItemUrl(StoredItemType.FILE, UserId, ServiceId, folderId, null);

            return StorageRestClient.PostFile(Consumer, folderPath, accessToken, fileNames);
        }
                
        /// <summary>
        /// Adds a given file to a specific folder on TELSARA service.
        /// </summary>
        /// <param name="fileName">file name</param>
        /// <param name="folderId">unique folder identifier; can be null; if null the target of the request is a file in the root folder</param>
        /// <param name="accessToken">OAuth access token</param>
        public StorageResponse PostFile(string accessToken, string fileName, string folderId, Dictionary<string, string> metadata)
        {
            // Only this overload checks the consumer before sending; the others would reach
            // StorageRestClient with whatever Consumer returns.
            if (Consumer == null)
            {
                throw new ArgumentException("ConsumerType must be set.");
            }
            if (string.IsNullOrEmpty(accessToken))
            {
                throw new ArgumentException("accessToken");
            }
            if (string.IsNullOrEmpty(fileName))
            {
                throw new ArgumentException("fileName");
            }

            string folderPath = RestClientHelper.GetStoredItemUrl(StoredItemType.FILE, UserId, ServiceId, folderId, null);

            return StorageRestClient.PostFile(Consumer, folderPath, accessToken, fileName, metadata);
        }
        
        /// <summary>
        /// Adds a folder to folder at the desired location. If parentId is null the root folder of the current service is assumed.
        /// </summary>
        /// <param name="accessToken">OAuth access token</param>
        /// <param name="folderName">folder name</param>
        /// <param name="folderId">unique folder identifier; can be null; if null the target of the request is a file in the root folder</param>
        public StorageResponse PutFolder(string accessToken, string folderName, Dictionary<string, string> metadata, string folderId)
        {
            if (string.IsNullOrEmpty(accessToken))
            {
                throw new ArgumentException("accessToken");
            }
            // Only null is rejected here, so an empty folder name is sent; PostFolder rejects both
            // null and empty.
            if (folderName == null)
            {
                throw new ArgumentException("folderName");
            }
            
            string folderPath = RestClientHelper.GetStoredItemUrl(StoredItemType.FOLDER, UserId, ServiceId, folderId);

            return StorageRestClient.PutFolder(Consumer, folderPath, accessToken, folderName, metadata);
        }
        
        /// <summary>
        /// Adds a folder to the root folder at the desired location of the current service (service specified in the url).
        /// </summary>
        /// <param name="accessToken">OAuth access token</param>
        /// <param name="folderName">folder name</param>
        /// <param name="folderId">unique folder identifier; can be null; if null the target of the request is a file in the root folder</param>
        public StorageResponse PostFolder(string accessToken, string folderName, Dictionary<string, string> metadata, string folderId)
        {
            if (string.IsNullOrEmpty(accessToken))
            {
                throw new ArgumentException("accessToken");
            }
            if (string.IsNullOrEmpty(folderName))
            {
                throw new ArgumentException("folderName");
            }

            string folderPath = RestClientHelper.GetStoredItemUrl(StoredItemType.FOLDER, UserId, ServiceId, folderId);

            return StorageRestClient.PostFolder(Consumer, folderPath, accessToken, folderName, metadata);
        }
    }
}

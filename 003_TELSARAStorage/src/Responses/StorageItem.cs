using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using TELSARA.Storage.Responses.XML;
using Attribute = TELSARA.Storage.Responses.XML.Attribute;

namespace TELSARA.Storage.Responses
{
    /// <summary>
    /// Contains the api response related to a file or folder; representation of a node in a tree structure
    /// </summary>
    public class StorageItem
    {
        public StorageItem()
        {
        }

        /// <summary>
        /// Builds an item from a parsed XML node; folders keep only the shared fields, so MimeType
        /// stays null and Size stays 0.
        /// </summary>
        public StorageItem(StoredItem fileElement, bool isFolder)
        {
            this.IsFolder = isFolder;
            Id = fileElement.id;
            Name = fileElement.name;
            Parent = fileElement.parentId;
            Modified = fileElement.modified;
            // A missing attribute list becomes an empty list, so callers never meet null
            // Attributes.
            if (fileElement.Attributes == null)
                Attributes = new List<Attribute>();
            else
                Attributes = fileElement.Attributes.ToList();

            if (isFolder)
            {
                return;
            }

            MimeType = fileElement.mimeType;
            // Any conversion failure leaves Size at 0, so a listing never fails on a bad size.
            try
            {
                Size = Convert.ToInt64(fileElement.fileSize);
            }
            catch (FormatException)
            {
                Size = 0;
            }
            catch (OverflowException)
            {
                Size = 0;
            }
            catch (NullReferenceException)
            {
                Size = 0;
            }
        }

        /// <summary>
        /// Builds an item from download response headers; only name, id, parent, owner and metadata
        /// headers are read, so Size and Modified keep defaults.
        /// </summary>
        public StorageItem(NameValueCollection headers)
        {
            Name = headers.Get("x-ads-name");
            Id = headers.Get("x-ads-id");
            Parent = headers.Get("x-ads-parentid");
            ModifiedBy = headers.Get("x-ads-ownerid");
            Attributes = new List<Attribute>();
            foreach (var key in headers.Keys)
            {
                // Ordinal, case-sensitive prefix check: every header starting "x-ads-meta" becomes
                // an attribute, keeping the full header name, e.g. "x-ads-meta-color".
                if (key.ToString().StartsWith("x-ads-meta"))
                {
                    var attr = new Attribute();
                    attr.name = key.ToString();
                    attr.value = headers.Get(key.ToString());
                    Attributes.Add(attr);
                }
            }
        }

        /// <summary>
        /// Gets or sets the file name.
        /// </summary>
        /// <value>The name of the file.</value>
        public string Name { get; set; }

        /// <summary>
        /// Gets or sets the size.
        /// </summary>
        /// <value>The size.</value>
        public long Size { get; set; }

        /// <summary>
        /// Gets or sets the modified timestamp.
        /// </summary>
        /// <value>The modified.</value>
        public DateTime Modified { get; set; }

        /// <summary>
        /// Gets or sets the modified by user identifier.
        /// </summary>
        /// <value>The modified by.</value>
        public string ModifiedBy { get; set; }

        /// <summary>
        /// Gets or sets the tags.
        /// </summary>
        /// <value>The tags.</value>
        public List<string> Tags { get; set; }

        /// <summary>
        /// Gets or sets the version.
        /// </summary>
        /// <value>The version.</value>
        public int Version { get; set; }

        /// <summary>
        /// Gets or sets the type of the MIME.
        /// </summary>
        /// <value>The type of the MIME.</value>
        public string MimeType { get; set; }

        public string Parent { get; set; }

        /// <summary>
        /// Gets or sets the icon URL.
        /// </summary>
        /// <value>The icon URL.</value>
        public string IconUrl { get; set; }

        /// <summary>
        /// Gets or sets the unique identifier.
        /// </summary>
        /// <value>The unique identifier.</value>
        public string Id { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is folder.
        /// </summary>
        /// <value><c>true</c> if this instance is folder; otherwise, <c>false</c>.</value>
        public bool IsFolder { get; set; }

        /// <summary>
        /// Gets or sets the attributes.
        /// </summary>
        /// <value>The attributes.</value>
        public List<Attribute> Attributes { get; set; }
    }
}

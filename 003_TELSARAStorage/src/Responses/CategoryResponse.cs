using TELSARA.Storage.Responses.XML;

namespace TELSARA.Storage.Responses
{  
    /// <summary>
    /// Same shape as StorageResponse, but the parent is a Category instead of a StorageItem.
    /// </summary>
    public class CategoryResponse
    {
        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="CategoryResponse"/> has parent.
        /// </summary>
        /// <value><c>true</c> if this instance has parent; otherwise, <c>false</c>.</value>
        public bool HasParent { get; set; }

        /// <summary>
        /// Gets or sets the parent folder.
        /// </summary>
        /// <value>The parent folder.</value>
        public Category ParentFolder { get; set; }

        /// <summary>
        /// Gets or sets the response.
        /// </summary>
        /// <value>The response.</value>
        public Response Response { get; set; }
    }
}

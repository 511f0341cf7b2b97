// Stand-in for the storage service: folders and files kept in memory with their metadata,
// answered as JSON (format=json: the listing and delete replies) or as the XML Response of the
// storage v1 namespace; file bytes come back with the x-ads-* headers.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using Newtonsoft.Json.Linq;

namespace TelsaraServer
{
    /// <summary>A stored folder or file; "@root" is each user's and service's root folder.</summary>
    public class Item
    {
        public string Id, Name, Parent, User, Service, MimeType;
        public bool IsFolder;
        public byte[] Data = new byte[0];
        public DateTime Created = DateTime.UtcNow, Modified = DateTime.UtcNow;
        public Dictionary<string, string> Metadata = new Dictionary<string, string>();
    }

    public partial class Server
    {
        private const string Root = "@root";
        private const string MetaHeader = "x-ads-meta-";
        private static readonly XNamespace Ns = "http://ns.autodesk.com/storage/v1";

        private readonly Dictionary<string, Item> _items = new Dictionary<string, Item>();
        private int _lastId;

        private void Folders(Call call, string user, string service, string folderId)
        {
            Folder(user, service, folderId);
            if (call.Method == "GET")
            {
                List(call, user, service, folderId);
            }
            else if (call.Method == "PUT" || call.Method == "POST")
            {
                SendXml(call, XmlResponse(new[] { CreateFolder(call, user, service, folderId) }, null));
            }
            else throw new HttpError(400, call.Method + " is not served on a folder");
        }

        private void Files(Call call, string user, string service, string folderId, string fileId)
        {
            if (call.Method == "PUT")
            {
                StoreFile(call, user, service, folderId, fileId);
                return;
            }
            Item file = StoredFile(user, service, folderId, fileId);
            if (call.Method == "GET")
            {
                var headers = call.Context.Response.Headers;
                headers["x-ads-name"] = file.Name;
                headers["x-ads-id"] = file.Id;
                headers["x-ads-parentid"] = file.Parent;
                headers["x-ads-ownerid"] = file.User;
                foreach (var meta in file.Metadata) headers[MetaHeader + meta.Key] = meta.Value;
                Send(call, 200, file.MimeType ?? "application/octet-stream", file.Data);
            }
            else if (call.Method == "DELETE")
            {
                _items.Remove(file.Id);
                if (call.Json) Reply(call, new JObject { ["Files"] = new JObject { ["File"] = new JArray(JsonItem(file)) } });
                else SendXml(call, XmlResponse(new[] { file }, null));
            }
            else throw new HttpError(400, call.Method + " is not served on a file");
        }

        private Item Folder(string user, string service, string id)
        {
            Item folder;
            if (id == Root)
            {
                return new Item { Id = Root, IsFolder = true, User = user, Service = service };
            }
            if (_items.TryGetValue(id, out folder) && folder.IsFolder && folder.User == user && folder.Service == service)
            {
                return folder;
            }
            throw new HttpError(404, "folder " + id + " does not exist");
        }

        private Item StoredFile(string user, string service, string folderId, string id)
        {
            Item file;
            Folder(user, service, folderId);
            if (_items.TryGetValue(id, out file) && !file.IsFolder && file.Parent == folderId)
            {
                return file;
            }
            throw new HttpError(404, "file " + id + " does not exist in folder " + folderId);
        }

        /// <summary>The folder's content; the filter (JSON only) is a name pattern with * and ?.</summary>
        private void List(Call call, string user, string service, string folderId)
        {
            string filter = call.Query["filter"];
            var pattern = filter == null ? null : new Regex("^" + Regex.Escape(filter).Replace("\\*", ".*").Replace("\\?", ".") + "$", RegexOptions.IgnoreCase);
            List<Item> content = _items.Values
                .Where(i => i.Parent == folderId && i.User == user && i.Service == service && (pattern == null || pattern.IsMatch(i.Name)))
                .OrderBy(i => i.Name).ToList();
            if (!call.Json)
            {
                SendXml(call, XmlResponse(content, null));
                return;
            }
            Reply(call, new JObject
            {
                ["itemsPerPage"] = content.Count,
                ["Files"] = new JObject { ["File"] = new JArray(content.Where(i => !i.IsFolder).Select(JsonItem)) },
                ["Folders"] = new JObject { ["Folder"] = new JArray(content.Where(i => i.IsFolder).Select(JsonItem)) },
            });
        }

        /// <summary>
        /// The body is the file's bytes, x-ads-name its name (kept when a PUT replaces a file),
        /// x-ads-meta-* its metadata. PUT stores under the given id, POST under a new one.
        /// </summary>
        private void StoreFile(Call call, string user, string service, string folderId, string fileId)
        {
            Folder(user, service, folderId);
            Item file;
            if (fileId == null || !_items.TryGetValue(fileId, out file))
            {
                file = new Item { Id = fileId ?? NewId("file"), User = user, Service = service };
            }
            else if (file.IsFolder || file.Parent != folderId)
            {
                throw new HttpError(409, fileId + " is not a file of folder " + folderId);
            }
            file.Name = call.Header("x-ads-name") ?? file.Name ?? throw new HttpError(400, "x-ads-name header required");
            file.Parent = folderId;
            file.Data = call.Body;
            file.MimeType = call.Context.Request.ContentType;
            file.Modified = DateTime.UtcNow;
            ReadMetadata(call, file);
            _items[file.Id] = file;
            SendXml(call, XmlResponse(new[] { file }, null));
        }

        /// <summary>A folder named by x-ads-name under the given one: PUT returns an existing one of that name, POST refuses it (409).</summary>
        private Item CreateFolder(Call call, string user, string service, string parentId)
        {
            string name = call.Header("x-ads-name");
            if (string.IsNullOrEmpty(name))
            {
                throw new HttpError(400, "x-ads-name header required");
            }
            Item folder = _items.Values.FirstOrDefault(i => i.IsFolder && i.Parent == parentId && i.User == user && i.Service == service && i.Name == name);
            if (folder != null && call.Method == "POST")
            {
                throw new HttpError(409, "folder " + name + " already exists");
            }
            if (folder == null)
            {
                folder = new Item { Id = NewId("folder"), Name = name, Parent = parentId, User = user, Service = service, IsFolder = true };
                _items[folder.Id] = folder;
            }
            ReadMetadata(call, folder);
            return folder;
        }

        private static void ReadMetadata(Call call, Item item)
        {
            var headers = call.Context.Request.Headers;
            foreach (string name in headers.AllKeys.Where(k => k.StartsWith(MetaHeader, StringComparison.OrdinalIgnoreCase)))
            {
                item.Metadata[name.Substring(MetaHeader.Length)] = headers[name];
            }
        }

        private string NewId(string kind)
        {
            return kind + "-" + (++_lastId);
        }

        private static JObject JsonItem(Item item)
        {
            return new JObject { ["name"] = item.Name, ["id"] = item.Id, ["fileSize"] = item.Data.Length };
        }

        private static XElement XmlItem(Item item)
        {
            return new XElement(Ns + (item.IsFolder ? "Folder" : "File"),
                new XElement(Ns + "Attributes", item.Metadata.Select(m => new XElement(Ns + "Attribute", new XElement(Ns + "name", m.Key), new XElement(Ns + "value", m.Value)))),
                new XElement(Ns + "name", item.Name),
                new XElement(Ns + "id", item.Id),
                new XElement(Ns + "parentId", item.Parent),
                new XElement(Ns + "ownerId", item.User),
                new XElement(Ns + "serviceId", item.Service),
                new XElement(Ns + "created", item.Created),
                new XElement(Ns + "modified", item.Modified),
                new XElement(Ns + "itemType", item.IsFolder ? "folder" : "file"),
                item.IsFolder ? null : new[]
                {
                    new XElement(Ns + "fileSize", item.Data.Length),
                    new XElement(Ns + "mimeType", item.MimeType),
                    new XElement(Ns + "fileExtension", Path.GetExtension(item.Name).TrimStart('.')),
                });
        }

        /// <summary>The XML Response: files and folders, or the error text.</summary>
        private static string XmlResponse(ICollection<Item> items, string error)
        {
            return new XElement(Ns + "Response",
                new XElement(Ns + "itemsPerPage", items.Count),
                new XElement(Ns + "totalResults", items.Count),
                new XElement(Ns + "Files", items.Where(i => !i.IsFolder).Select(XmlItem)),
                new XElement(Ns + "Folders", items.Where(i => i.IsFolder).Select(XmlItem)),
                error == null ? null : new XElement(Ns + "error", error)).ToString();
        }

        private static void SendXml(Call call, string xml)
        {
            Send(call, 200, "application/xml", Encoding.UTF8.GetBytes(xml));
        }
    }
}

/*
 * Exercises the storage stack against the fixture's server: DesktopStorageConsumer, whose XML
 * responses are also used to set up and inspect folders; StorageProviderforTS, whose JSON results
 * are asserted; and the provider's Utils. The server and its data outlive each test, so folders
 * get Guid names and assertions look only inside the folder a test created. Local files to upload
 * are written into a temporary directory that each test instance creates and Dispose removes along
 * with everything in it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using DotNetOpenAuth.Messaging;
using DotNetOpenAuth.OAuth;
using DotNetOpenAuth.OAuth.ChannelElements;
using Newtonsoft.Json.Linq;
using TELSARA.Common.Exceptions;
using TELSARA.Computing.Models;
using TELSARA.Identity;
using TELSARA.Provider.Storage;
using TELSARA.Storage;
using TELSARA.Storage.Responses;
using TELSARA.Storage.Utils;
using Xunit;

namespace TELSARA.Tests
{
    /// <summary>The storage jobs: DesktopStorageConsumer (XML), StorageProviderforTS (JSON) and the provider's Utils, against stubs/TelsaraServer.</summary>
    public class StorageTests : IClassFixture<TelsaraServerFixture>, IDisposable
    {
        /// <summary>
        /// User and Service are passed on every consumer and provider call, and Token is the access
        /// token given to each consumer call.
        /// </summary>
        private const string User = "U100", Service = "telsara", Token = "access-token";
        private readonly TelsaraServerFixture _server;
        private readonly DesktopStorageConsumer _storage;
        private readonly StorageProviderforTS _provider;
        /// <summary>
        /// Each test gets a fresh directory, since xUnit builds a new instance of the class for
        /// every test.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "telsara-tests-" + Guid.NewGuid().ToString("N"));

        public StorageTests(TelsaraServerFixture server)
        {
            _server = server;
            // ServiceUrl is static, so it is set again before each test to point the consumer at
            // this fixture's server.
            StorageRestClient.ServiceUrl = server.Url;
            // The consumer chain signs with the fixture's key and secret, held in an in-memory
            // token manager.
            _storage = new DesktopStorageConsumer(new A360DesktopConsumer(new DesktopConsumer(new InMemoryTokenManager(TelsaraServerFixture.Key, TelsaraServerFixture.Secret))), User, Service);
            _provider = new StorageProviderforTS(server.Client());
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        private string LocalFile(string name, string text)
        {
            string path = Path.Combine(_dir, name);
            File.WriteAllText(path, text);
            return path;
        }

        private string NewFolder()
        {
            // Creates a uniquely named folder at the root and returns the id of the first folder
            // in the response.
            return _storage.PostFolder(Token, "folder-" + Guid.NewGuid().ToString("N"), null, null).Response.Folders[0].id;
        }

        private string[] ListedFileIds(string folderId)
        {
            // Files is null for a folder with no files, and that case becomes an empty array of
            // ids.
            return (_storage.List(Token, folderId).Response.Files ?? new TELSARA.Storage.Responses.XML.StoredItem[0]).Select(f => f.id).ToArray();
        }

        [Fact]
        public void ListWithoutFolderListsTheRoot()
        {
            // Uploading and listing with a null folder id both address the root.
            _storage.PutFile(Token, LocalFile("root.txt", "r"), null, "root-file", null);

            Assert.Contains("root-file", ListedFileIds(null));
        }

        [Fact]
        public void GetFileReturnsTheBytesAndTheItemHeaders()
        {
            string folder = NewFolder();
            _storage.PutFile(Token, LocalFile("plan.txt", "grid"), folder, "get-file", new Dictionary<string, string> { { "author", "ann" } });

            WebHeaderCollection headers;
            byte[] bytes = _storage.GetFile(Token, folder, "get-file", out headers);

            Assert.Equal("grid", System.Text.Encoding.UTF8.GetString(bytes));
            // StorageItem is built from the download's response headers, where the "author"
            // metadata comes back as the attribute "x-ads-meta-author".
            var item = new StorageItem(headers);
            Assert.Equal(new[] { "plan.txt", "get-file", folder }, new[] { item.Name, item.Id, item.Parent });
            Assert.Equal("ann", item.Attributes.Single(a => a.name == "x-ads-meta-author").value);
        }

        [Fact]
        public void PutFileReplacesTheFileUnderTheSameId()
        {
            string folder = NewFolder();
            _storage.PutFile(Token, LocalFile("a.txt", "one"), folder, "put-file", null);

            // Uploading under the same id replaces the content: fileSize 5 is the length of
            // "three", and the mime type follows the .txt name.
            var file = _storage.PutFile(Token, LocalFile("a.txt", "three"), folder, "put-file", null).Response.Files.Single();

            Assert.Equal(new object[] { "put-file", "a.txt", 5L, "text/plain" }, new object[] { file.id, file.name, file.fileSize, file.mimeType });
            // Exactly one file remains, so the second put did not add a copy.
            Assert.Equal(new[] { "put-file" }, ListedFileIds(folder));
        }

        [Fact]
        public void PostFileAddsOneNewFileWithItsMetadata()
        {
            string folder = NewFolder();

            var file = _storage.PostFile(Token, LocalFile("b.txt", "b"), folder, new Dictionary<string, string> { { "kind", "plan" } }).Response.Files.Single();

            Assert.Equal(folder, file.parentId);
            // Unlike on a download, PostFile's own response lists the metadata under its plain
            // name.
            Assert.Equal("plan", file.Attributes.Single(a => a.name == "kind").value);
            Assert.Equal(new[] { file.id }, ListedFileIds(folder));
        }

        [Fact]
        public void PostFileAddsSeveralNewFiles()
        {
            string folder = NewFolder();

            var files = _storage.PostFile(Token, new[] { LocalFile("c.txt", "c"), LocalFile("d.txt", "d") }, folder).Response.Files;

            // The response keeps the order of the uploaded paths, while the listing is compared
            // sorted because its order is not asserted.
            Assert.Equal(new[] { "c.txt", "d.txt" }, files.Select(f => f.name));
            Assert.Equal(files.Select(f => f.id).OrderBy(i => i), ListedFileIds(folder).OrderBy(i => i));
        }

        [Fact]
        public void PutFolderReturnsTheExistingFolderOfThatName()
        {
            string parent = NewFolder();

            var first = _storage.PutFolder(Token, "docs", new Dictionary<string, string> { { "v", "1" } }, parent).Response.Folders.Single();
            // A second PutFolder with the same name and parent returns the existing folder, even
            // without metadata.
            var second = _storage.PutFolder(Token, "docs", null, parent).Response.Folders.Single();

            Assert.Equal(first.id, second.id);
            Assert.Equal(parent, second.parentId);
        }

        [Fact]
        public void PostFolderCreatesASubfolder()
        {
            string parent = NewFolder();

            var folder = _storage.PostFolder(Token, "sub", null, parent).Response.Folders.Single();

            Assert.Equal(new[] { "sub", parent }, new[] { folder.name, folder.parentId });
            Assert.Equal(folder.id, _storage.List(Token, parent).Response.Folders.Single().id);
        }

        [Fact]
        public void DeletedFileIsGoneAndItsDownloadIsNotFound()
        {
            string folder = NewFolder();
            _storage.PutFile(Token, LocalFile("e.txt", "e"), folder, "delete-file", null);

            // The delete response names the deleted file.
            Assert.Equal("delete-file", _storage.DeleteFile(Token, folder, "delete-file").Response.Files.Single().id);

            Assert.Empty(ListedFileIds(folder));
            WebHeaderCollection headers;
            Assert.Throws<NotFoundException>(() => _storage.GetFile(Token, folder, "delete-file", out headers));
        }

        [Fact]
        public void DesktopConsumerChecksItsArgumentsFirst()
        {
            WebHeaderCollection headers;
            // Each bad argument raises an exception: an empty token or null ids and names give
            // ArgumentException, and a null path array gives ArgumentNullException.
            Assert.Throws<ArgumentException>(() => _storage.GetFile("", null, "f", out headers));
            Assert.Throws<ArgumentException>(() => _storage.DeleteFile(Token, null, null));
            Assert.Throws<ArgumentNullException>(() => _storage.PostFile(Token, (string[])null, null));
            Assert.Throws<ArgumentException>(() => _storage.PutFolder(Token, null, null, null));
            Assert.Throws<ArgumentException>(() => _storage.PostFolder(Token, "", null, null));
            // A local file that does not exist surfaces as a ProtocolException wrapping the
            // FileNotFoundException.
            var missing = Assert.Throws<ProtocolException>(() => _storage.PutFile(Token, Path.Combine(_dir, "missing.txt"), null, "f", null));
            Assert.IsType<FileNotFoundException>(missing.InnerException);
            // A consumer chain with no DesktopConsumer is rejected with the message "ConsumerType
            // must be set.".
            var noConsumer = new DesktopStorageConsumer(new A360DesktopConsumer(null), User, Service);
            Assert.Equal("ConsumerType must be set.", Assert.Throws<ArgumentException>(() => noConsumer.PostFile(Token, "x.txt", null, null)).Message);
        }

        [Fact]
        public void ProviderListsTheFolderContentMatchingTheFilter()
        {
            string folder = NewFolder();
            _storage.PutFile(Token, LocalFile("f.json", "{}"), folder, "list-json", null);
            _storage.PutFile(Token, LocalFile("g.txt", "g"), folder, "list-txt", null);
            _storage.PutFolder(Token, "h.json", null, folder);

            // Of the two files and one folder, the "*.json" filter keeps the file "f.json" (id
            // "list-json") and the folder "h.json", and ItemsPerPage counts both.
            var content = _provider.ListContent(User, Service, folder, "*.json");

            Assert.Equal(2, content.ItemsPerPage);
            // Files.FileDom holds the matching files as a JArray of JSON objects.
            Assert.Equal("list-json", (string)((JArray)content.Files.FileDom).Single()["id"]);
            Assert.Equal("h.json", content.Folders.FolderItems.Single().Name);
        }

        [Fact]
        public void ProviderListOfAnUnknownFolderIsNotFound()
        {
            // Listing a folder id the server does not know raises NotFoundException instead of
            // returning an empty result.
            Assert.Throws<NotFoundException>(() => _provider.ListContent(User, Service, "no-such-folder", null));
        }

        [Fact]
        public void ProviderDeleteIsTrueWhenDeletedOrAlreadyGone()
        {
            string folder = NewFolder();
            _storage.PutFile(Token, LocalFile("i.txt", "i"), folder, "provider-delete", null);

            Assert.True(_provider.DeleteFile(User, Service, folder, "provider-delete"));
            Assert.Empty(ListedFileIds(folder));
            // A second delete of the same file still returns true.
            Assert.True(_provider.DeleteFile(User, Service, folder, "provider-delete"));
        }

        [Fact]
        public void ProviderDeleteIsFalseOnAnotherFailure()
        {
            string folder = NewFolder();
            _storage.PutFile(Token, LocalFile("j.txt", "j"), folder, "kept-file", null);

            // A provider signing with an unknown key gets false rather than an exception, and the
            // file is left in place.
            Assert.False(new StorageProviderforTS(_server.Client("unknown-key")).DeleteFile(User, Service, folder, "kept-file"));
            Assert.Equal(new[] { "kept-file" }, ListedFileIds(folder));
        }

        [Fact]
        public void UtilsReadTheFileIdsOutOfAJobsMetadata()
        {
            // The job's metadata carries the file names under json_file_Id and imx_file_Id, which
            // the two Utils methods read.
            var job = new Job { Metadata = JObject.Parse("{\"json_file_Id\":\"grid.json\",\"imx_file_Id\":\"grid.imx\"}") };

            Assert.Equal("grid.json", TELSARA.Provider.Utils.GetJsonFileName(job.Metadata));
            Assert.Equal("grid.imx", TELSARA.Provider.Utils.GetImxFileName(job.Metadata));
        }
    }
}

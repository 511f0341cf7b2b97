// Example for the TELSARA libraries: given a server's URL (stubs/TelsaraServer stands in for the
// real services), it runs each request once and prints what comes back.
// Run: TelsaraExample.exe http://127.0.0.1:PORT [consumerKey consumerSecret]
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using DotNetOpenAuth.OAuth;
using DotNetOpenAuth.OAuth.ChannelElements;
using Newtonsoft.Json.Linq;
using TELSARA.Computing;
using TELSARA.Computing.Models;
using TELSARA.Computing.Requests;
using TELSARA.Identity;
using TELSARA.Provider.Storage;
using TELSARA.Storage;
using TELSARA.Storage.Responses;
using TELSARA.Storage.Utils;

namespace TelsaraExample
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: TelsaraExample.exe http://127.0.0.1:PORT [consumerKey consumerSecret]");
                return 2;
            }
            string url = args[0].TrimEnd('/');
            // Key and secret come from the command line only when both follow the URL, that is
            // with at least three arguments. Otherwise both built-in example values are used.
            string key = args.Length > 2 ? args[1] : "telsara-example-key";
            string secret = args.Length > 2 ? args[2] : "telsara-example-secret";
            var client = new HydrogenClient(url, key, secret);
            // The tick count makes the worker id differ from one run to the next, so a worker left
            // behind by an earlier run is not met again.
            string workerId = "example-worker-" + DateTime.UtcNow.Ticks;

            // The worker requests run in order on the one id: register, heartbeat, read back, list
            // its family, then unregister as the last of them.
            var registered = client.Execute(new WorkerRegisterRequest(workerId, "example-family") { Metadata = new { purpose = "example" } });
            Console.WriteLine("register worker {0}: {1}, state {2}", workerId, registered.Outcome, registered.State);
            // The heartbeat reports the worker as stopping, with load 1 of capacity 4, and prints
            // the state the server answers with.
            var beat = client.Execute(new WorkerHeartbeatRequest(workerId) { State = WorkerState.Stopping, Statistics = new WorkerStatistics { Load = 1, Capacity = 4 } });
            Console.WriteLine("heartbeat: {0}, state {1}", beat.Outcome, beat.State);
            var worker = client.Execute(new WorkerGetByIdRequest(workerId)).Worker;
            Console.WriteLine("worker {0}: family {1}, state {2}, updated {3:u}, owner {4}", worker.Id, worker.Family, worker.State, worker.UpdatedAt, worker.Owner.LoginName);
            var family = client.Execute(new WorkerGetByFamilyRequest("example-family"));
            Console.WriteLine("family example-family: {0} page(s), workers {1}", family.Pages, string.Join(", ", family.Workers.Select(w => w.Id)));
            client.Execute(new WorkerUnregisterRequest(workerId));
            Console.WriteLine("unregister worker {0}: done", workerId);

            // Only the channel's version is sent, set to "2". The outcome and diagnostic of the
            // update are printed.
            var channel = client.Execute(new ChannelMetadataUpdateRequest("render-channel", new ChannelMetaData { Version = "2" }));
            Console.WriteLine("channel render-channel metadata: {0}, {1}", channel.Outcome, channel.Diagnostic);

            Console.WriteLine("create action: {0}", client.Execute(new ActionCreateRequest("example-action", "print") { Metadata = new { copies = 1 } }).Outcome);
            // The update changes the code of the action just created, from "print" to
            // "print-twice". The get that follows prints whichever code the server then holds.
            Console.WriteLine("update action: {0}", client.Execute(new ActionUpdateRequest("example-action", "print-twice")).Outcome);
            var action = client.Execute(new ActionGetRequest("example-action"));
            Console.WriteLine("action {0}: code {1}, metadata {2}", action.Id, action.Code, action.Metadata.ToString(Newtonsoft.Json.Formatting.None));

            var feed = client.Execute(new ProvisionerGetFeedRequest("render-farm", "scaling"));
            // Newlines and spaces are removed from each feed's content, so every feed prints on
            // one line. Spaces inside the values go too.
            Console.WriteLine("feed scaling of render-farm: {0}", string.Join(", ", feed.Feeds.Select(f => f.Id + " " + f.Content.ToString().Replace(Environment.NewLine, "").Replace(" ", ""))));
            Console.WriteLine("update provisioner render-farm: {0}", client.Execute(new ProvisionerUpdateRequest("render-farm", "farm-key-2", "farm-secret-2")).Outcome);
            // The delete is wrapped so that a repeat run, when "spare-farm" is already gone, still
            // goes on to the storage part. Any other exception ends the program.
            try
            {
                client.Execute(new ProvisionerDeleteRequest("spare-farm"));
                Console.WriteLine("delete provisioner spare-farm: done");
            }
            catch (TELSARA.Computing.Exceptions.ProvisionerDoesNotExistException)
            {
                Console.WriteLine("delete provisioner spare-farm: ProvisionerDoesNotExistException (deleted by an earlier run)");
            }

            Storage(client, url, key, secret);
            return 0;
        }

        /// <summary>The storage service: XML through DesktopStorageConsumer, JSON through StorageProviderforTS.</summary>
        private static void Storage(HydrogenClient client, string url, string key, string secret)
        {
            // One user, service and access token are shared by every storage call below, both the
            // consumer ones and the provider ones.
            const string user = "U100", service = "telsara", token = "example-access-token";
            // The static service URL is pointed at the same server before the storage consumer is
            // built and used.
            StorageRestClient.ServiceUrl = url;
            var tokens = new InMemoryTokenManager(key, secret);
            // The access token and its secret are stored in the token manager that the consumer
            // chain is built on.
            tokens.StoreAccessToken(token, "example-token-secret");
            var storage = new DesktopStorageConsumer(new A360DesktopConsumer(new DesktopConsumer(tokens)), user, service);
            string local = Path.Combine(Path.GetTempPath(), "telsara-example.txt");
            File.WriteAllText(local, "hello from the TELSARA example");

            // The first folder of the response is kept. Its id is the parent of every file call
            // that follows.
            var folder = storage.PutFolder(token, "example-folder", null, null).Response.Folders[0];
            Console.WriteLine("put folder {0}: id {1}", folder.name, folder.id);
            var put = storage.PutFile(token, local, folder.id, "example-file", new Dictionary<string, string> { { "author", "example" } }).Response.Files[0];
            Console.WriteLine("put file {0}: id {1}, {2} bytes, {3}", put.name, put.id, put.fileSize, put.mimeType);
            // The same local file is posted twice, so the response lists two files.
            var posted = storage.PostFile(token, new[] { local, local }, folder.id).Response.Files;
            Console.WriteLine("post files: ids {0}", string.Join(", ", posted.Select(f => f.id)));
            var listed = storage.List(token, folder.id).Response;
            Console.WriteLine("list {0}: {1}", folder.name, string.Join(", ", listed.Files.Select(f => f.id + " " + f.name)));
            WebHeaderCollection headers;
            // The file's body comes back as bytes, and its name and attributes come back in the
            // response headers. StorageItem reads them from those headers.
            byte[] bytes = storage.GetFile(token, folder.id, put.id, out headers);
            var item = new StorageItem(headers);
            // File.WriteAllText wrote the text as UTF-8, so decoding with UTF-8 gives the original
            // sentence back.
            Console.WriteLine("get file {0}: name {1}, {2}, \"{3}\"", item.Id, item.Name, string.Join(", ", item.Attributes.Select(a => a.name + "=" + a.value)), System.Text.Encoding.UTF8.GetString(bytes));
            // Only the two posted files are deleted. The put file stays for the provider calls
            // below.
            foreach (var file in posted)
            {
                storage.DeleteFile(token, folder.id, file.id);
            }
            Console.WriteLine("delete files {0}: done", string.Join(", ", posted.Select(f => f.id)));

            var provider = new StorageProviderforTS(client);
            var content = provider.ListContent(user, service, folder.id, "*.txt");
            Console.WriteLine("provider list {0} (*.txt): {1} item(s) {2}", folder.id, content.ItemsPerPage, ((JToken)content.Files.FileDom).ToString(Newtonsoft.Json.Formatting.None));
            Console.WriteLine("provider delete {0}: {1}", put.id, provider.DeleteFile(user, service, folder.id, put.id));
            // The second delete of the same id shows what the provider returns for a file it
            // already removed.
            Console.WriteLine("provider delete {0} again: {1}", put.id, provider.DeleteFile(user, service, folder.id, put.id));

            // The job's metadata carries the ids of the put file and of an image. The two Utils
            // helpers print what they derive from that metadata.
            var job = new Job { Id = "example-job", Metadata = JObject.FromObject(new { json_file_Id = put.id, imx_file_Id = "example-image" }) };
            Console.WriteLine("job {0}: json file {1}, imx file {2}", job.Id, TELSARA.Provider.Utils.GetJsonFileName(job.Metadata), TELSARA.Provider.Utils.GetImxFileName(job.Metadata));
        }
    }
}

// Example for the TELSARA libraries: given a server's URL (stubs/TelsaraServer stands in for the
// real services), it runs each request once and prints what comes back.
// Run: TelsaraExample.exe http://127.0.0.1:PORT [consumerKey consumerSecret]
using System;
using System.Linq;
using TELSARA.Computing;
using TELSARA.Computing.Models;
using TELSARA.Computing.Requests;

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
            string key = args.Length > 2 ? args[1] : "telsara-example-key";
            string secret = args.Length > 2 ? args[2] : "telsara-example-secret";
            var client = new HydrogenClient(url, key, secret);
            string workerId = "example-worker-" + DateTime.UtcNow.Ticks;

            var registered = client.Execute(new WorkerRegisterRequest(workerId, "example-family") { Metadata = new { purpose = "example" } });
            Console.WriteLine("register worker {0}: {1}, state {2}", workerId, registered.Outcome, registered.State);
            var beat = client.Execute(new WorkerHeartbeatRequest(workerId) { State = WorkerState.Stopping, Statistics = new WorkerStatistics { Load = 1, Capacity = 4 } });
            Console.WriteLine("heartbeat: {0}, state {1}", beat.Outcome, beat.State);
            var worker = client.Execute(new WorkerGetByIdRequest(workerId)).Worker;
            Console.WriteLine("worker {0}: family {1}, state {2}, updated {3:u}, owner {4}", worker.Id, worker.Family, worker.State, worker.UpdatedAt, worker.Owner.LoginName);
            var family = client.Execute(new WorkerGetByFamilyRequest_CheatSheet("example-family"));
            Console.WriteLine("family example-family: {0} page(s), workers {1}", family.Pages, string.Join(", ", family.Workers.Select(w => w.Id)));
            client.Execute(new WorkerUnregisterRequest(workerId));
            Console.WriteLine("unregister worker {0}: done", workerId);

            var channel = client.Execute(new ChannelMetadataUpdateRequest("render-channel", new ChannelMetaData { Version = "2" }));
            Console.WriteLine("channel render-channel metadata: {0} ({1})", channel.Outcome, channel.Diagnostic);

            Console.WriteLine("create action: {0}", client.Execute(new ActionCreateRequest("example-action", "print") { Metadata = new { copies = 1 } }).Outcome);
            Console.WriteLine("update action: {0}", client.Execute(new ActionUpdateRequest("example-action", "print-twice")).Outcome);
            var action = client.Execute(new ActionGetRequest("example-action"));
            Console.WriteLine("action {0}: code {1}, metadata {2}", action.Id, action.Code, action.Metadata.ToString(Newtonsoft.Json.Formatting.None));

            var feed = client.Execute(new ProvisionerGetFeedRequest("render-farm", "scaling"));
            Console.WriteLine("feed scaling of render-farm: {0}", string.Join(", ", feed.Feeds.Select(f => f.Id + " " + f.Content.ToString().Replace(Environment.NewLine, "").Replace(" ", ""))));
            Console.WriteLine("update provisioner render-farm: {0}", client.Execute(new ProvisionerUpdateRequest("render-farm", "farm-key-2", "farm-secret-2")).Outcome);
            try
            {
                client.Execute(new ProvisionerDeleteRequest("spare-farm"));
                Console.WriteLine("delete provisioner spare-farm: done");
            }
            catch (TELSARA.Computing.Exceptions.ProvisionerDoesNotExistException)
            {
                Console.WriteLine("delete provisioner spare-farm: ProvisionerDoesNotExistException (deleted by an earlier run)");
            }
            return 0;
        }
    }
}

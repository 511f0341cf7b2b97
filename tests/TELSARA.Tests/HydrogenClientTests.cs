/*
 * Drives each Hydrogen request type through HydrogenClient.Execute against the in-process server
 * that TelsaraServerFixture starts. It checks both the parsed responses and how failing HTTP
 * statuses become typed exceptions. xUnit shares one fixture, and so one server and its data,
 * across all tests of the class. Tests that create workers or families therefore use Guid-based
 * ids, and each fixed id such as "action-create" or "spare-farm" is used by one test only.
 */
using System;
using System.Linq;
using Newtonsoft.Json.Linq;
using TELSARA.Computing;
using TELSARA.Computing.Exceptions;
using TELSARA.Computing.Models;
using TELSARA.Computing.Requests;
using TELSARA.Computing.WebExceptionHandlers;
using Xunit;

namespace TELSARA.Tests
{
    /// <summary>Each Hydrogen request through HydrogenClient.Execute against stubs/TelsaraServer.</summary>
    public class HydrogenClientTests : IClassFixture<TelsaraServerFixture>
    {
        private readonly TelsaraServerFixture _server;
        private readonly HydrogenClient _client;

        /// <summary>
        /// xUnit calls this once per test with the same fixture, so each test gets its own client
        /// but talks to the same server.
        /// </summary>
        public HydrogenClientTests(TelsaraServerFixture server)
        {
            _server = server;
            _client = server.Client();
        }

        /// <summary>
        /// Registers a worker under a fresh "worker-" plus 32-hex-digit id, so repeated calls never
        /// collide on the shared server, and returns that id; the response is discarded.
        /// </summary>
        private string Register(string family = "test-family")
        {
            string id = "worker-" + Guid.NewGuid().ToString("N");
            _client.Execute(new WorkerRegisterRequest(id, family));
            return id;
        }

        [Fact]
        public void RegisterWorkerReturnsItRunningWithFamilyAndMetadata()
        {
            // Metadata is given as an anonymous object and comes back as a JObject, read with the
            // same lower-case key.
            var response = _client.Execute(new WorkerRegisterRequest("worker-register", "render") { Metadata = new { zone = "a" } });

            Assert.Equal("success", response.Outcome);
            Assert.Equal(WorkerState.Running, response.State);
            Assert.Equal("worker-register", response.Worker.Id);
            Assert.Equal("render", response.Worker.Family.ToString());
            Assert.Equal("a", (string)((JObject)response.Worker.Metadata)["zone"]);
            Assert.Equal("example.user", response.Worker.Owner.LoginName);
        }

        [Fact]
        public void HeartbeatReportsTheNewStateAndStatistics()
        {
            string id = Register();

            var response = _client.Execute(new WorkerHeartbeatRequest(id) { State = WorkerState.Stopping, Statistics = new WorkerStatistics { Load = 3, Capacity = 8 } });

            // Unlike the register response, the heartbeat response's State is compared as the
            // string "Stopping".
            Assert.Equal("Stopping", response.State);
            // The statistics are read back with a separate get, whose Statistics is a JObject
            // keyed in lower case: Load = 3 comes back as "load": 3.
            Assert.Equal(3, (int)((JObject)_client.Execute(new WorkerGetByIdRequest(id)).Worker.Statistics)["load"]);
        }

        [Fact]
        public void UnregisterRemovesTheWorker()
        {
            string id = Register();

            Assert.NotNull(_client.Execute(new WorkerUnregisterRequest(id)));
            // The default handler maps no 404: the client returns null for a worker that is gone.
            Assert.Null(_client.Execute(new WorkerGetByIdRequest(id)));
        }

        [Fact]
        public void GetWorkerByIdParsesEpochDateAndStateName()
        {
            // The window is widened by a second on each side, so a timestamp stored with coarser
            // precision than DateTime.UtcNow still falls inside it.
            DateTime before = DateTime.UtcNow.AddSeconds(-1);
            string id = Register();
            _client.Execute(new WorkerHeartbeatRequest(id) { State = WorkerState.Stopped });

            Worker worker = _client.Execute(new WorkerGetByIdRequest(id)).Worker;

            Assert.Equal(id, worker.Id);
            Assert.Equal(WorkerState.Stopped, worker.State);
            Assert.Equal(DateTimeKind.Utc, worker.UpdatedAt.Kind);
            Assert.InRange(worker.UpdatedAt, before, DateTime.UtcNow.AddSeconds(1));
        }

        [Fact]
        public void GetWorkersByFamilyListsOnlyThatFamily()
        {
            // The family is unique to this test, so the listing holds just the two workers
            // registered in it; the third Register call goes to "test-family" and must not appear.
            string family = "family-" + Guid.NewGuid().ToString("N");
            string[] ids = { Register(family), Register(family) };
            Register();

            var response = _client.Execute(new WorkerGetByFamilyRequest(family));

            Assert.Equal(1, response.Pages);
            // Both sides are sorted because the order of the listing is not asserted.
            Assert.Equal(ids.OrderBy(i => i), response.Workers.Select(w => w.Id).OrderBy(i => i));
        }

        [Fact]
        public void ChannelMetadataUpdateSucceedsForASeededChannel()
        {
            // The tracker and bypass values are set on the request, yet the last assertion shows
            // they do not end up among its form parameters.
            var request = new ChannelMetadataUpdateRequest("render-channel", new ChannelMetaData { Version = "2" }) { XAdsTracker = "t-1", XAdsBypass = true };
            var response = _client.Execute(request);

            Assert.Equal("success", response.Outcome);
            // The server echoes the metadata in Diagnostic, serialized with the lower-case key
            // "version".
            Assert.Contains("\"version\":\"2\"", response.Diagnostic);
            Assert.Empty(request.GetFormParameters());
        }

        /// <summary>A request the server answers with 406, mapped by a job handler.</summary>
        private class NotAcceptedRequest : ChannelMetadataUpdateRequest
        {
            private readonly IWebExceptionHandler _handler;
            /// <summary>
            /// Metadata is null and Validate is emptied, so the request passes client-side
            /// validation and reaches the server, which answers 406; the injected handler alone
            /// decides which exception that becomes.
            /// </summary>
            public NotAcceptedRequest(IWebExceptionHandler handler) : base("render-channel", null) { _handler = handler; }
            public override void Validate() { }
            public override IWebExceptionHandler GetWebExceptionHandler() { return _handler; }
        }

        [Fact]
        public void JobHandlersTurnA406IntoExcessiveLoad()
        {
            // Both job handlers map the 406 to HydrogenApiException carrying
            // ErrorMessages.ExcessiveLoad, while the default WebExceptionHandler maps the same
            // status to InvalidUrlException.
            foreach (var handler in new IWebExceptionHandler[] { new JobRequestWebExceptionHandler(), new JobSubmitWebExceptionHandler() })
            {
                var error = Assert.Throws<HydrogenApiException>(() => _client.Execute(new NotAcceptedRequest(handler)));
                Assert.Equal(ErrorMessages.ExcessiveLoad, error.Message);
            }
            Assert.Throws<InvalidUrlException>(() => _client.Execute(new NotAcceptedRequest(new WebExceptionHandler())));
        }

        [Fact]
        public void CreatedActionIsReadBack()
        {
            // Metadata is sent as an anonymous object; on the ActionGetRequest result it is read
            // dynamically, so copies needs the cast to int.
            Assert.Equal("success", _client.Execute(new ActionCreateRequest("action-create", "print") { Metadata = new { copies = 2 } }).Outcome);

            var action = _client.Execute(new ActionGetRequest("action-create"));

            Assert.Equal("action-create", action.Id);
            Assert.Equal("print", action.Code);
            Assert.Equal(2, (int)action.Metadata.copies);
        }

        [Fact]
        public void UpdatedActionKeepsItsMetadataAndTakesTheNewCode()
        {
            _client.Execute(new ActionCreateRequest("action-update", "print") { Metadata = new { copies = 2 } });

            // The update carries only the new code, and the metadata set at creation must survive
            // it.
            Assert.Equal("success", _client.Execute(new ActionUpdateRequest("action-update", "plot")).Outcome);

            var action = _client.Execute(new ActionGetRequest("action-update"));
            Assert.Equal("plot", action.Code);
            Assert.Equal(2, (int)action.Metadata.copies);
        }

        [Fact]
        public void ProvisionerUpdateSucceedsForASeededProvisioner()
        {
            var response = _client.Execute(new ProvisionerUpdateRequest("render-farm", "farm-key", "farm-secret") { Metadata = new { region = "b" } });

            Assert.Equal("success", response.Outcome);
        }

        [Fact]
        public void ProvisionerDeleteRemovesItSoASecondDeleteIsTyped()
        {
            // Only this test deletes "spare-farm", because the server lasts for the whole class;
            // the second delete finds nothing and maps to ProvisionerDoesNotExistException.
            Assert.NotNull(_client.Execute(new ProvisionerDeleteRequest("spare-farm")));

            Assert.Throws<ProvisionerDoesNotExistException>(() => _client.Execute(new ProvisionerDeleteRequest("spare-farm")));
        }

        [Fact]
        public void ProvisionerFeedReturnsTheSeededEntries()
        {
            var response = _client.Execute(new ProvisionerGetFeedRequest("render-farm", "scaling"));

            Assert.Equal(new[] { "scaling-1", "scaling-2" }, response.Feeds.Select(f => f.Id));
            Assert.All(response.Feeds, f => Assert.Equal("render-farm", f.ProvisionerId));
            Assert.All(response.Feeds, f => Assert.Equal("scaling", f.FeedId));
        }

        [Fact]
        public void WorkerHandlersTurnStatusesIntoTypedExceptions()
        {
            string id = Register();
            // Registering an existing id again raises DuplicateWorkerException; after a Stopped
            // heartbeat, a heartbeat without a state raises WorkerStateConflictException.
            Assert.Throws<DuplicateWorkerException>(() => _client.Execute(new WorkerRegisterRequest(id, "test-family")));
            _client.Execute(new WorkerHeartbeatRequest(id) { State = WorkerState.Stopped });
            Assert.Throws<WorkerStateConflictException>(() => _client.Execute(new WorkerHeartbeatRequest(id)));

            // Heartbeat and unregister for an unknown id both map to WorkerDoesNotExistException,
            // whereas WorkerGetByIdRequest returns null.
            Assert.Throws<WorkerDoesNotExistException>(() => _client.Execute(new WorkerHeartbeatRequest("no-such-worker")));
            Assert.Throws<WorkerDoesNotExistException>(() => _client.Execute(new WorkerUnregisterRequest("no-such-worker")));
        }

        [Fact]
        public void ProvisionerUpdateOfAnUnknownProvisionerIsTyped()
        {
            Assert.Throws<ProvisionerDoesNotExistException>(() => _client.Execute(new ProvisionerUpdateRequest("no-such-farm", "k", "s")));
        }

        [Fact]
        public void UnknownConsumerKeyGivesInvalidOAuthCredentials()
        {
            // A client signing with a key the server does not know gets
            // InvalidOAuthCredentialsException, even though the fixture's secret is still used.
            Assert.Throws<InvalidOAuthCredentialsException>(() => _server.Client("unknown-key").Execute(new ProvisionerGetFeedRequest("render-farm", "scaling")));
        }
    }
}

// Stand-in for the Hydrogen REST API: workers, actions, channels and provisioners kept in memory,
// answered in the JSON shapes of the client's responses (dates as epoch milliseconds, worker
// states as their enum names).
using System;
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json.Linq;

namespace TelsaraServer
{
    public partial class Server
    {
        private const int WorkersPerPage = 10;
        private static readonly string[] WorkerStates = { "Running", "Stopping", "Stopped" };

        private readonly Dictionary<string, JObject> _workers = new Dictionary<string, JObject>();
        private readonly Dictionary<string, JObject> _actions = new Dictionary<string, JObject>();
        private readonly Dictionary<string, JObject> _channels = new Dictionary<string, JObject>();
        private readonly Dictionary<string, JObject> _provisioners = new Dictionary<string, JObject>();

        private static JObject Success()
        {
            return new JObject { ["outcome"] = "success" };
        }

        private JObject RegisterWorker(Call call, string id)
        {
            if (_workers.ContainsKey(id))
            {
                throw new HttpError(409, "worker " + id + " is already indexed");
            }
            var worker = new JObject
            {
                ["id"] = id,
                ["family"] = call.Param("worker-family"),
                ["state"] = "Running",
                ["updated at"] = Now(),
                ["semantics"] = ParseJson(call.Param("worker-semantics")),
                ["metadata"] = ParseJson(call.Param("worker-metadata")),
                ["prefix"] = call.Header("x-ads-worker-prefix"),
                ["owner"] = new JObject { ["user"] = call.Consumer["user"], ["login"] = call.Consumer["login"], ["service"] = call.Consumer["service"] },
            };
            _workers[id] = worker;
            JObject reply = Success();
            reply["state"] = worker["state"];
            reply["worker"] = worker;
            return reply;
        }

        /// <summary>The item of that id, or 404.</summary>
        private static JObject Find(Dictionary<string, JObject> items, string kind, string id)
        {
            JObject item;
            if (!items.TryGetValue(id, out item))
            {
                throw new HttpError(404, kind + " " + id + " does not exist");
            }
            return item;
        }

        private JObject Worker(string id)
        {
            return Find(_workers, "worker", id);
        }

        /// <summary>409 once the worker has reported itself stopped; else takes its new state and statistics.</summary>
        private JObject Heartbeat(Call call, string id)
        {
            JObject worker = Worker(id);
            if ((string)worker["state"] == "Stopped")
            {
                throw new HttpError(409, "worker " + id + " is stopped");
            }
            string state = call.Param("worker-state");
            if (state != null)
            {
                worker["state"] = WorkerStates.FirstOrDefault(s => s.Equals(state, StringComparison.OrdinalIgnoreCase)) ?? throw new HttpError(400, "unknown worker state " + state);
            }
            if (call.Param("worker-statistics") != null)
            {
                worker["statistics"] = ParseJson(call.Param("worker-statistics"));
            }
            worker["updated at"] = Now();
            JObject reply = Success();
            reply["state"] = worker["state"];
            return reply;
        }

        private JObject UnregisterWorker(string id)
        {
            Worker(id);
            _workers.Remove(id);
            return Success();
        }

        private JObject GetWorker(string id)
        {
            return new JObject { ["worker"] = Worker(id) };
        }

        /// <summary>One page (x-ads-query-page, from 1) of the workers of a family.</summary>
        private JObject WorkersOfFamily(Call call, string family)
        {
            List<JObject> members = _workers.Values.Where(w => (string)w["family"] == family).ToList();
            int page;
            if (!int.TryParse(call.Header("x-ads-query-page"), out page) || page < 1)
            {
                page = 1;
            }
            return new JObject
            {
                ["pages"] = Math.Max(1, (members.Count + WorkersPerPage - 1) / WorkersPerPage),
                ["workers"] = new JArray(members.Skip((page - 1) * WorkersPerPage).Take(WorkersPerPage)),
            };
        }

        private JObject UpdateChannelMetadata(Call call, string id)
        {
            JObject channel = Find(_channels, "channel", id);
            JToken metadata = ParseJson(call.Param("channel-metadata")) ?? throw new HttpError(406, "channel-metadata parameter required");
            channel["metadata"] = metadata;
            JObject reply = Success();
            reply["diagnostic"] = "metadata of channel " + id + " is now " + metadata.ToString(Newtonsoft.Json.Formatting.None);
            return reply;
        }

        /// <summary>POST creates (409 when it exists, unless x-ads-force is true); PUT updates (404 when it does not).</summary>
        private JObject SetAction(Call call, string id)
        {
            JObject action;
            bool exists = _actions.TryGetValue(id, out action);
            if (call.Method == "PUT" && !exists)
            {
                throw new HttpError(404, "action " + id + " does not exist");
            }
            if (call.Method == "POST" && exists && call.Header("x-ads-force") != "true")
            {
                throw new HttpError(409, "action " + id + " already exists");
            }
            if (call.Method == "POST" || !exists)
            {
                action = _actions[id] = new JObject { ["id"] = id };
            }
            if (call.Param("action-code") != null) action["code"] = call.Param("action-code");
            if (call.Param("action-metadata") != null) action["metadata"] = ParseJson(call.Param("action-metadata"));
            return Success();
        }

        private JObject GetAction(string id)
        {
            return Find(_actions, "action", id);
        }

        private JObject Provisioner(string id)
        {
            return Find(_provisioners, "provisioner", id);
        }

        private JObject UpdateProvisioner(Call call, string id)
        {
            JObject provisioner = Provisioner(id);
            if (call.Param("provisioner-consumer-key") != null) provisioner["consumer key"] = call.Param("provisioner-consumer-key");
            if (call.Param("provisioner-consumer-secret") != null) provisioner["consumer secret"] = call.Param("provisioner-consumer-secret");
            if (call.Param("provisioner-metadata") != null) provisioner["metadata"] = ParseJson(call.Param("provisioner-metadata"));
            if (call.Param("provisioner-context") != null) provisioner["context"] = ParseJson(call.Param("provisioner-context"));
            return Success();
        }

        private JObject DeleteProvisioner(string id)
        {
            Provisioner(id);
            _provisioners.Remove(id);
            return Success();
        }

        private JObject GetFeed(string provisionerId, string feedId)
        {
            var entries = Provisioner(provisionerId)["feeds"]?[feedId] as JArray ?? throw new HttpError(404, "feed " + feedId + " does not exist");
            var feed = new JArray();
            foreach (JObject entry in entries)
            {
                var copy = (JObject)entry.DeepClone();
                copy["provisioner id"] = provisionerId;
                copy["feed id"] = feedId;
                feed.Add(copy);
            }
            return new JObject { ["pages"] = 1, ["feed"] = feed };
        }
    }
}

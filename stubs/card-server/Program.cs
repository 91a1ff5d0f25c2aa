// A plain stand-in for the card game's server, not the server itself: it keeps in memory what it is posted,
// so that 001_CardServer can be tried and tested. Listens on http://localhost:5000 unless --urls says otherwise.
using System.Text.Json.Nodes;

var app = WebApplication.Create(args);
var stats = new Dictionary<string, JsonObject>();
var changes = new List<JsonObject>();

// POST /stats stores a player's stats; GET /stats?player=NAME answers them, 404 for a player it doesn't know.
app.MapPost("/stats", (JsonObject body) => { lock (stats) stats[(string)body["player"]] = body; });
app.MapGet("/stats", (string player) => { lock (stats) return stats.TryGetValue(player, out var found) ? Results.Json(found) : Results.NotFound(); });

// POST /update appends a game change and numbers it 1, 2, ...; GET /update answers the first change after the given changelog.
app.MapPost("/update", (JsonObject body) => { lock (changes) { changes.Add(body); body["changelog"] = changes.Count; } });
app.MapGet("/update", (string player, int changelog) =>
{
    lock (changes) return Results.Json(changelog < changes.Count ? changes[changelog] : new JsonObject { ["Type"] = "UpToDate" });
});

app.Run();

/*
 * Starts the stub card server once for the test class, sets CARD_SERVER, and waits until the
 * server answers. Each test posts data to that server, then calls Player or Program and checks
 * what was written to the console. The server keeps every post for the whole run, so later tests
 * see what earlier ones stored.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Card_Server;
using Xunit;

namespace CardServer.Tests
{
    // Starts the stand-in card server as the README does, on a free loopback port, and points CARD_SERVER at it.
    public class StandInServer : IDisposable
    {
        readonly HttpClient client = new HttpClient();
        readonly Process server;

        public StandInServer()
        {
            // Port 0 lets the OS pick a free port. The listener is stopped so that the server
            // process can bind that port.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            // Climbs from the test output directory to the stub project.
            string project = Path.Combine(AppContext.BaseDirectory, "../../../../../stubs/card-server");
            server = Process.Start("dotnet", $"run --project {project} -- --urls http://127.0.0.1:{port}");
            client.BaseAddress = new Uri($"http://127.0.0.1:{port}/");
            // This must be set before any Player is constructed, because each Player reads it in
            // its field initializer.
            Environment.SetEnvironmentVariable("CARD_SERVER", client.BaseAddress.ToString());
            // GetAsync throws only when the connection fails, so any answer counts as ready. The
            // filter lets the exception escape after about 240 half-second retries.
            for (int attempt = 0; ; attempt++)
            {
                try { client.GetAsync("stats").Wait(); return; }
                catch when (attempt < 240) { Thread.Sleep(500); }
            }
        }

        public void Post(string path, string json)
        {
            client.PostAsync(path, new StringContent(json, Encoding.UTF8, "application/json")).Result.EnsureSuccessStatusCode();
        }

        public void Dispose()
        {
            // Passing true kills the whole process tree, including the server that dotnet run
            // launched.
            server.Kill(true);
        }
    }

    // Program's own player catches up with every change a test posts, so the tests hold in any order.
    public class PlayerTests : IClassFixture<StandInServer>
    {
        readonly StandInServer server;
        readonly StringWriter output = new StringWriter();

        public PlayerTests(StandInServer server)
        {
            this.server = server;
            // Each test gets a fresh instance, so output holds only that test's console writes.
            Console.SetOut(output);
        }

        [Fact]
        public async Task StatsOfAStoredPlayerAreFetchedAndShown()
        {
            server.Post("stats", "{\"player\":\"PlayerOne\",\"games_played\":12,\"games_won\":5,\"daily_spin\":true}");
            var player = new Player("PlayerOne");
            await player.GetPlayerStats();
            Assert.Equal(12, player.stats.games_played);
            // Fields that were not posted print their defaults, and each line ends with "\n".
            Assert.Contains("games_won: 5\npresidentent_wins: 0\ncoins: 0\ndaily_spin: True\n", output.ToString());
        }

        [Fact]
        public async Task APlayerTheServerDoesNotKnowFails()
        {
            await Assert.ThrowsAsync<HttpRequestException>(() => new Player("Nobody").GetPlayerStats());
        }

        [Fact]
        public void TheTimerPrintsAPostedChange()
        {
            server.Post("update", "{\"Type\":\"Joined\",\"Players\":[\"Ann\",\"Bob\"]}");
            // Runs one timer tick directly, with no sender or event args.
            Program.OnTimerElapsed(null, null);
            Assert.Equal("Ann\nBob\n", output.ToString());
        }

        [Fact]
        public void ChangesAreFetchedInOrderThenUpToDate()
        {
            server.Post("update", "{\"Type\":\"DealedCards\",\"cards\":[3,17,40]}");
            server.Post("update", "{\"Type\":\"CardsThrown\",\"cards\":[5]}");
            // After these calls, the output holds only the cards of the two posted changes, in
            // posting order.
            Program.updateAll();
            Program.updateAll();
            Program.updateAll();
            Assert.Equal("3\n17\n40\n5\n", output.ToString());
            var player = new Player("PlayerOne");
            // A new player starts at changelog 0 and receives the first change ever posted, which
            // the server numbered 1.
            Assert.Equal(1, Program.update(player).changelog);
            Assert.Equal(1, player.changelog);
        }
    }
}

/*
 * Fetches a player's stats and game changes from the card server as JSON over HTTP. The server
 * address comes from the CARD_SERVER environment variable, or localhost:5000 when it is unset.
 * GetPlayerStats stores the stats and prints each public field as "name: value". forceUpdate asks
 * for the change after the player's changelog and hands any real change to Program.updateCalled.
 * GetUpdate blocks until forceUpdate finishes.
 */
using System;
using System.Net.Http;
using System.Threading.Tasks;
using Newtonsoft.Json;

namespace Card_Server
{
    public class Player
    {
        /// <summary>
        /// One client is shared by every Player, so requests reuse its connections.
        /// </summary>
        static readonly HttpClient client = new HttpClient();

        public string name;
        public PlayerStats stats;
        public int changelog;
        /// <summary>
        /// This is read when each Player is constructed, so a later change to CARD_SERVER affects
        /// only Players created afterwards.
        /// </summary>
        readonly Uri server = new Uri(Environment.GetEnvironmentVariable("CARD_SERVER") ?? "http://localhost:5000/");

        public Player(string name)
        {
            this.name = name;
        }

        public async Task GetPlayerStats()
        {
            // GetStringAsync throws HttpRequestException on a non-success status, such as the 404
            // for an unknown player.
            stats = JsonConvert.DeserializeObject<PlayerStats>(await client.GetStringAsync(new Uri(server, "stats?player=" + Uri.EscapeDataString(name))));
            foreach (var field in typeof(PlayerStats).GetFields())
            {
                Console.WriteLine(field.Name + ": " + field.GetValue(stats));
            }
        }

        public void GetUpdate()
        {
            forceUpdate().Wait();
        }

        public async Task<UpdatedValues> forceUpdate()
        {
            UpdatedValues update = JsonConvert.DeserializeObject<UpdatedValues>(await client.GetStringAsync(new Uri(server, "update?player=" + Uri.EscapeDataString(name) + "&changelog=" + changelog)));
            // The changelog moves forward only on a real change. For example, a player at 0
            // receives change 1 and moves to 1; the next call answers UpToDate and leaves it at 1.
            if (update.Type != UpdatedValues.ValuesTypes.UpToDate)
            {
                changelog = update.changelog;
                Program.updateCalled(update);
            }
            return update;
        }
    }
}

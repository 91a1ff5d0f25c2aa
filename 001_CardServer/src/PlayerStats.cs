/*
 * Holds one player's statistics as public fields: games played and won, coins, daily spin state,
 * streak and time played.
 */
namespace Card_Server
{
    public class PlayerStats
    {
        public string player;
        public int games_played;
        public int games_won;
        public int presidentent_wins;
        public int coins;
        public bool daily_spin;
        public string date_last_spin;
        public uint time_played;

        public uint spin_streak;
    }
}

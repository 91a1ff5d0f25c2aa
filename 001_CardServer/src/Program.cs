/*
 * Loads the stats of one fixed test player, then calls its GetUpdate every second on a timer until
 * a key is pressed. updateCalled prints an update's cards or player names, chosen by its type, and
 * update blocks on a forced refresh.
 */
using System;
using System.Threading.Tasks;

namespace Card_Server
{
    class Program
    {
        static Player testPlayer = new Player("PlayerOne");

        static void Main(string[] args)
        {
            // Blocks until the stats load, so the timer starts only afterwards; a failure surfaces
            // here as an AggregateException.
            testPlayer.GetPlayerStats().Wait();
            // Elapsed fires every 1000 ms on a thread-pool thread, so GetUpdate calls can overlap
            // if one runs longer than the interval.
            System.Timers.Timer timer = new System.Timers.Timer(1000);
            timer.Elapsed += OnTimerElapsed;
            timer.Start();
            Console.WriteLine("Press any key to continue...");
            // Once a key is read, Main returns and the process exits, which stops the timer.
            Console.ReadKey(true);
        }

    

        public static void OnTimerElapsed(object obj, System.Timers.ElapsedEventArgs args)
        {
            testPlayer.GetUpdate();
        }
        public static void updateCalled(UpdatedValues update)
        {
            // Fault, UpToDate, ChatMessage and RemoveCards have no case, so updates of those types
            // print nothing.
            switch (update.Type)
            {
                case UpdatedValues.ValuesTypes.DealedCards:
                    for (int i = 0; i < update.cards.Length; i++)
                    {
                        Console.WriteLine(update.cards[i]);
                    }
                    break;

                case UpdatedValues.ValuesTypes.CardsThrown:
                    for (int i = 0; i < update.cards.Length; i++)
                    {
                        Console.WriteLine(update.cards[i]);
                    }
                    break;

                case UpdatedValues.ValuesTypes.Joined:
                    for (int i = 0; i < update.Players.Length; i++)
                    {
                        Console.WriteLine(update.Players[i]);
                    }
                    break;

                case UpdatedValues.ValuesTypes.Left:
                    for (int i = 0; i < update.Players.Length; i++)
                    {
                        Console.WriteLine(update.Players[i]);
                    }
                    break;
                case UpdatedValues.ValuesTypes.Passed:
                    Console.WriteLine(update.Type);
                    break;
            }

        }
        public static UpdatedValues update(Player player)
        {
            Task<UpdatedValues> val = player.forceUpdate();
            // After Wait returns, Result is available at once and does not block again.
            val.Wait();
            return val.Result;
        }
        public static void updateAll()
        {
            update(testPlayer);
        }
    }

    
}

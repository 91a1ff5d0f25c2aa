using System;

namespace Card_Server
{
    public class UpdatedValues
    {
        //cards list
        public byte[] cards;
        //players list
        public string[] Players;
        //dealer ID
        public int Dealer;
        //players which calld fault
        public int Player_Called_Fault;
        //next player ID
        public int nextPlayer;
        //date of modification
        public string date;
        public int changelog;
        //amount of cards
        public int Amount;
        //player ID
        public int player;

        public string From;

        public string Message;
        public ValuesTypes Type;
        public enum ValuesTypes
        {
            DealedCards,Joined,Left,CardsThrown,Passed,Fault,UpToDate, ChatMessage,RemoveCards
        }
    }
}

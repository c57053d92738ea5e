/*
 * Pairs a client socket with a piece of command text in one object.
 */
using System.Net.Sockets;

namespace RevitTCPServerPlugin
{
    public class ServerMessage
    {
        public System.Net.Sockets.Socket client;
        public string commandPart;

        public ServerMessage(Socket client, string commandPart)
        {
            this.client = client;
            this.commandPart = commandPart;
        }
    }
}

/*
 * Runs a TCP server that accepts clients on a background thread and gives each client its own
 * worker thread. Start binds to all local addresses on the given port and launches listen, which
 * checks for pending connections every half second, raises OnClientConnected and starts work for
 * each accepted socket. work polls its socket, copies each received chunk into a new array and
 * raises OnDataReceived on that worker thread. It stops when the peer closes, the IsConnected
 * probe fails or active is cleared. Stop clears active, stops the listener and blocks until every
 * client thread has ended.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace RevitTCPServerPlugin
{
    public class TcpServer
    {
        /// <summary>
        /// Handlers get the bytes of one Receive call, so a sender's message may arrive split over
        /// several events or joined with the next.
        /// </summary>
        public delegate void DataReceived(Socket client, byte[] data);

        public delegate void ClientConnected(Socket client);

        public delegate void ClientDisconnected(Socket client);

        public event ClientConnected OnClientConnected;

        public event DataReceived OnDataReceived;

        public event ClientDisconnected OnClientDisconnected;

        private Thread listeningThread;
        private List<Thread> clientThreads;
        private TcpListener listener;
        /// <summary>
        /// Run flag read by the listening and worker threads; clearing it makes their loops exit.
        /// </summary>
        private bool active;
        public int port;
        /// <summary>
        /// Size of each worker's receive buffer and the most bytes a single OnDataReceived call can
        /// carry.
        /// </summary>
        private int bufferSize;

        public TcpServer(int port, int bufferSize)
        {
            this.port = port;
            this.bufferSize = bufferSize;
            clientThreads = new List<Thread>();
            RevitTCPServerPlugin.Log("Current Port: " + port);
        }

        /// <summary>
        /// Starts server.
        /// </summary>
        public void Start(int backlog)
        {
            // Set before the listening thread starts so its loop does not exit at once; reset to
            // false if binding or starting fails.
            active = true;

            try
            {
                IPEndPoint server = new IPEndPoint(IPAddress.Any, port);
                listener = new TcpListener(server);
                // backlog caps how many connections may wait in the queue before listen accepts
                // them.
                listener.Start(backlog);

                listeningThread = new Thread(listen);
                listeningThread.Start();

                RevitTCPServerPlugin.Log("Server has been started.");
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("An error occurred at TCPServer.Start().", e);
                active = false;
            }
        }

        /// <summary>
        /// Stops server.
        /// </summary>
        public void Stop()
        {
            try
            {
                active = false;
                if (listener != null)
                    listener.Stop();
                // Blocks the caller until each client thread has finished, including any
                // OnDataReceived handler still running on it.
                StopThreads();
                RevitTCPServerPlugin.Log("Server has been stopped.");
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("An error occurred at TCPServer.Stop().", e);
            }
        }

        private void StopThreads()
        {
            foreach (Thread t in clientThreads)
            {
                // Rechecks every 500 ms with no time limit.
                while (t.IsAlive)
                {
                    System.Threading.Thread.Sleep(500);
                }
            }
        }

        private void listen()
        {
            while (active)
            {
                try
                {
                    // Checking Pending instead of blocking in AcceptSocket lets the loop see
                    // active twice a second, so Stop can end it.
                    if (listener.Pending())
                    {
                        Socket client = listener.AcceptSocket();
                        RevitTCPServerPlugin.Log("AcceptSocket.");

                        // Handlers run on the listening thread before the worker starts, so no
                        // data event for this client can come first.
                        if (OnClientConnected != null)
                            OnClientConnected(client);

                        // Kept in clientThreads so Stop can wait for it.
                        Thread t = new Thread(new ParameterizedThreadStart(work));
                        clientThreads.Add(t);
                        t.Start(client);
                    }                  
                    else
                    {
                        System.Threading.Thread.Sleep(500);
                    }
                }
                catch(Exception e)
                {
                    RevitTCPServerPlugin.Log("Error", e);
                    // Any error while accepting stops the whole server, which also waits for the
                    // client threads from this thread.
                    this.Stop();
                }
                
            }
        }
        

        private void work(object parameter)
        {
            Socket client = (Socket)parameter;
            // No receive timeout; the Poll below limits each wait to 500000 microseconds (half a
            // second), so active is rechecked regularly.
            client.ReceiveTimeout = -1;
            byte[] data = new byte[bufferSize];
            SocketError error = SocketError.Success;

            try
            {
                // IsConnected sends a probe on every pass, so a broken connection ends the loop at
                // the next check.
                while (active && IsConnected(client))
                {
                    int size;
                    try
                    {
                        try
                        {
                            if (!client.Poll(500000, SelectMode.SelectRead))
                                continue;
                            // Errors usually come back through error; a thrown SocketException is
                            // logged and handled as zero bytes.
                            size = client.Receive(data, 0, bufferSize, SocketFlags.None, out error);
                        }
                        catch (SocketException e)
                        {
                            RevitTCPServerPlugin.Log("Error", e);
                            size = 0;
                        }
                        

                        if (error == SocketError.Success && size > 0)
                        {
                            // data is reused for every Receive on this client, so the chunk is
                            // copied to its exact size before the event; otherwise handlers would
                            // see later overwrites or stale bytes past size.
                            byte[] receivedData = new byte[size];
                            Array.Copy(data, receivedData, size);

                            if (OnDataReceived != null)
                            {
                                OnDataReceived(client, receivedData);
                            }
                        }
                        else if (error == SocketError.Success)
                        {
                            // Zero bytes with no error means the peer closed the connection.
                            break;
                        }
                        else
                        {
                            // Any other receive error waits 100 ms and retries while the probe
                            // still succeeds.
                            Thread.Sleep(100);
                        }
                    }
                    catch (SocketException ex)
                    {
                        RevitTCPServerPlugin.Log("An error occurred at TCPServer.work().", ex);
                    }
                }
            }
            finally
            {
                // Runs however the loop exits, so the socket is always closed when the thread
                // ends.
                try
                {
                    // Shutdown can throw on a broken socket; it is logged so Close still runs.
                    client.Shutdown(SocketShutdown.Both);
                }
                catch (SocketException e)
                {
                    RevitTCPServerPlugin.Log("Error", e);
                }
                client.Close();
            }
        }


        /// <summary>
        /// Probes the connection with a zero-byte Send: success or native error code 10035 counts
        /// as connected, and any other socket error counts as disconnected.
        /// </summary>
        private bool IsConnected(Socket client)
        {
            try
            {
                byte[] tmp = new byte[1];
                client.Send(tmp, 0, SocketFlags.None);
                return true;
            }
            catch (SocketException e)
            {
                RevitTCPServerPlugin.Log("Error", e);
                if (e.NativeErrorCode.Equals(10035))
                    return true;
                else
                    return false;
            }
        }

        private void DisconnectClient(Socket client)
        {
            if (OnClientDisconnected != null)
                OnClientDisconnected(client);
        }
    }
}

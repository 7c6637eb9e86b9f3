/*
 * TCP client connection to Host:Port that sends commands as ASCII and passes received data to the
 * events inherited from ConnectionEvents. The socket is connected on demand, either by SendCommand
 * when there is no connected socket or by Open, through ConnectSocket. ConnectSocket resolves the
 * host and, once connected, starts an asynchronous read loop in AsyncReadCallBack that delivers at
 * most 256 bytes per chunk. Changing Host or Port takes effect only on the next connect.
 */
namespace JalreLix.Communications.TCP
{
    using System;
    using System.ComponentModel;
    using System.IO;
    using System.Net;
    using System.Net.NetworkInformation;
    using System.Net.Sockets;
    using System.Text;

    using JalreLix.Communications.FileTransfer;

    public class TCPConnection : ConnectionEvents, IConnection, INotifyPropertyChanged
    {
        /// <summary>
        /// The constructor always overwrites this default.
        /// </summary>
        private int _port = 80;

        private string _host;

        private Mode _mode;

        public int Port
        {
            get { return _port; }
            set { _port = value; }
        }

        public string Host
        {
            get { return _host; }
            set { _host = value; }
        }

        /// <summary>
        /// Resolves Host on each read and returns the first address as text, or null when there is
        /// none or resolution throws.
        /// </summary>
        public string IPAddress
        {
            get
            {
                try
                {
                    if (Dns.GetHostAddresses(Host).Length > 0)
                        return Dns.GetHostAddresses(Host)[0].ToString();
                    else
                        return null;
                }
                catch
                {
                    return null;
                }
            }
        }

        public string Name
        {
            get
            {
                // For example "server1 Port: 23".
                return this.Host + " Port: " + Port;
            }
        }

        private Socket _senderSocket;
        internal Socket Socket
        {
            get { return _senderSocket; }
            // Only stores the socket; an existing socket is not closed when it is replaced.
            set
            {
                if (value != _senderSocket)
                {
                    _senderSocket = value;
                }
            }
        }

        public Mode Mode
        {
            get { return _mode; }
            set { _mode = value; }
        }

        public TCPConnection(string host, int port)
        {
            this.Port = port;
            this.Host = host;
        }

        /// <summary>
        /// Dns.GetHostEntry is not wrapped, so an unresolvable host throws to the caller. Addresses
        /// are tried in order, and any exception on one ends the search: it is rethrown as a new
        /// Exception carrying the original's message and inner exception.
        /// </summary>
        private Socket ConnectSocket(string server, int port)
        {
            Socket s = null;
            IPHostEntry hostEntry = null;

            // Get host related information.
            hostEntry = Dns.GetHostEntry(server);

            foreach (IPAddress address in hostEntry.AddressList)
            {
                try
                {
                    IPEndPoint ipe = new IPEndPoint(address, port);

                    // The socket family follows the address, so both IPv4 and IPv6 addresses can
                    // be used.
                    Socket tempSocket = new Socket(ipe.AddressFamily, SocketType.Stream, ProtocolType.Tcp);
                    tempSocket.Connect(ipe);

                    if (tempSocket.Connected)
                    {
                        s = tempSocket;

                        // Get ready to receive, just because the host will send it's greeting.
                        State state = new State();
                        state.data = new byte[256];
                        state.skt = s;

                        // Posted right after connecting, so data the host sends first is not
                        // missed.
                        s.BeginReceive(state.data, 0, state.data.Length, 0,
                            new AsyncCallback(AsyncReadCallBack), state);

                        break;
                    }
                }
                catch (Exception e)
                {
                    throw new Exception(e.Message, e.InnerException);
                }
            }

            return s;
        }

        /// <summary>
        /// A minimal HTTP/1.1 request for "/"; "Connection: Close" makes the server close after the
        /// response, and the zero-byte read that follows ends the read loop. The response arrives
        /// through OnStringReceived in chunks.
        /// </summary>
        public void GetHTML()
        {
            string getIndexCommand = "GET / HTTP/1.1\r\n";
            getIndexCommand += "Host: " + Host + "\r\n";
            getIndexCommand += "Connection: Close\r\n\r\n";
            SendCommand(getIndexCommand);
        }

        /// <summary>
        /// A null command sends nothing. A missing or disconnected socket is replaced with a new
        /// connection first; connect and send failures go to OnError.
        /// </summary>
        public void SendCommand(string command)
        {
            try
            {
                string send_data = command;

                if (send_data != null)
                {
                    // Encoding.ASCII turns characters outside ASCII into '?'.
                    Byte[] send_bytes = Encoding.ASCII.GetBytes(send_data);
                    if (Socket == null || !Socket.Connected)
                    {
                        Socket = ConnectSocket(Host, Port);
                    }
                    Socket.Send(send_bytes, send_bytes.Length, SocketFlags.None);
                    OnStringSent(send_bytes);
                }
            }
            catch (Exception e)
            {
                OnError(e);
            }
        }

        public void SendCommand(byte[] data)
        {
            // Bytes go through ASCII text and back, so any byte above 127 is sent as '?': {0x41,
            // 0xC8} becomes "A?" and is sent as {0x41, 0x3F}.
            SendCommand(Encoding.ASCII.GetString(data));

        }

        /// <summary>
        /// Throws if the socket is still connected; a closed or missing socket is replaced with a
        /// new connection.
        /// </summary>
        public void Open()
        {
            if (Socket == null)
                Socket = ConnectSocket(Host, Port);
            else if (Socket.Connected)
                throw new Exception("Socket Already open!");
            else
                Socket = ConnectSocket(Host, Port);
        }

        public void Close()
        {
            if (Socket != null)
            {
                // The closed socket stays referenced; since it no longer reports Connected, the
                // next SendCommand reconnects.
                Socket.Close();
            }
        }

        public string Ping()
        {
            return JalreLix.Communications.TCP.Ping.PingHost(Host);
        }

        /// <summary>
        /// The next receive is posted before the chunk is raised, so handlers run while the next
        /// read is pending. A read of zero bytes means the peer closed the connection and reading
        /// stops. Exceptions, including those from a closed
        /// socket, end the loop silently.
        /// </summary>
        private void AsyncReadCallBack(IAsyncResult asyncResult)
        {
            try
            {
                State state = (State)asyncResult.AsyncState;
                int bytesRead = state.skt.EndReceive(asyncResult);

                if (bytesRead > 0)
                {
                    // A copy, so handlers own their chunk even though reading continues at once.
                    byte[] received = new byte[bytesRead];
                    Array.Copy(state.data, received, bytesRead);

                    // Overwritten on every chunk; holds only the latest one as text.
                    state.page = System.Text.Encoding.ASCII.GetString(state.data, 0, bytesRead);

                    // A fresh buffer for the next read; received already holds this chunk's bytes.
                    state.data = new byte[256];
                    state.skt.BeginReceive(state.data, 0, state.data.Length,
                        SocketFlags.None, new AsyncCallback(AsyncReadCallBack), state);

                    OnStringReceived(received);
                }
                else
                {
                    // The peer closed the connection; reading stops.
                }
            }
            catch
            {

            }
        }
        // Define the event handlers. 
        public event PropertyChangedEventHandler PropertyChanged;

        private void OnPropertyChanged(string property)
        {
            // Does nothing when there are no subscribers.
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(property));
            }
        }
    }
}

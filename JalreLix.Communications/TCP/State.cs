namespace JalreLix.Communications.TCP
{
    using System.Net.Sockets;

    /// <summary>State of one asynchronous read: its buffer, its socket and the last text read.</summary>
    internal class State
    {
        public byte[] data;
        public Socket skt;
        public string page;
    }

    public static class Ping
    {
        /// <summary>Pings the host once and says how it went.</summary>
        public static string PingHost(string host)
        {
            using (System.Net.NetworkInformation.Ping ping = new System.Net.NetworkInformation.Ping())
            {
                System.Net.NetworkInformation.PingReply reply = ping.Send(host, 3000);
                return string.Format("Reply from {0}: {1}, time={2}ms", reply.Address, reply.Status, reply.RoundtripTime);
            }
        }
    }
}

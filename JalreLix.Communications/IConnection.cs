namespace JalreLix.Communications
{
    using System;

    public delegate void StringReceivedHandler(object sender, DataSent_or_ReceivedEventArgs e);
    public delegate void StringSentHandler(object sender, DataSent_or_ReceivedEventArgs e);
    public delegate void ErrorReceiveHandler(object sender, Exception error);

    /// <summary>A transport that sends text or bytes and hands back what arrives.</summary>
    public interface IConnection
    {
        string Name { get; }
        void Open();
        void Close();
        void SendCommand(string data);
        void SendCommand(byte[] data);
        event StringReceivedHandler DataReceived;
        event StringSentHandler DataSent;
        event ErrorReceiveHandler Error;
    }

    /// <summary>The raw bytes sent or received, and when.</summary>
    public class DataSent_or_ReceivedEventArgs : EventArgs
    {
        public DataSent_or_ReceivedEventArgs(byte[] data, DateTime time)
        {
            DataChars = data;
            Time = time;
        }

        public byte[] DataChars { get; private set; }
        public DateTime Time { get; private set; }
    }

    /// <summary>The events of an IConnection and the raisers its implementations call.</summary>
    public abstract class ConnectionEvents
    {
        public event StringReceivedHandler DataReceived;
        public event StringSentHandler DataSent;
        public event ErrorReceiveHandler Error;

        protected void OnStringReceived(byte[] data)
        {
            if (DataReceived != null)
                DataReceived(this, new DataSent_or_ReceivedEventArgs(data, DateTime.Now));
        }

        protected void OnStringSent(byte[] data)
        {
            if (DataSent != null)
                DataSent(this, new DataSent_or_ReceivedEventArgs(data, DateTime.Now));
        }

        protected void OnError(Exception error)
        {
            if (Error != null)
                Error(this, error);
        }
    }
}

namespace JalreLix.Communications.FileTransfer
{
    using System;
    using System.ComponentModel;

    /// <summary>
    /// Who owns the connection: the application's own text protocol (Communication, Normal) or a
    /// file transfer (Bootload while a bootload waits for the receiver, FileTransfer once it runs).
    /// </summary>
    public enum Mode
    {
        Normal,
        FileTransfer,
        Communication,
        Bootload,
    }

    public delegate void ProgressEventHandler(object sender, XModemProgressEventArgs e);

    /// <summary>A byte pipe that an XModem transfer can own.</summary>
    public interface IXModemConnection : IConnection, INotifyPropertyChanged
    {
        Mode Mode { get; set; }
        XModem XModem { get; }
        void StartTransfer(string fileName, double timeOutseconds, EventHandler CompleteHandler, ProgressEventHandler ProgressHandler, EventHandler CanceledHandler, XModem.FailedHandler FailedHandler);
        void StopTransfer();
    }

    public class XModemProgressEventArgs : EventArgs
    {
        public XModemProgressEventArgs(bool complete, int totalBlocks, int lastBlockIndex, bool errorReceived, int consecutiveErrors, string progress)
        {
            Complete = complete;
            NumberofBlocks = totalBlocks;
            CurrentBlockNumber = lastBlockIndex;
            ErrorReceived = errorReceived;
            ConsecutiveErrors = consecutiveErrors;
            Progress = progress;
        }

        public bool Complete { get; private set; }
        public int NumberofBlocks { get; private set; }
        public int CurrentBlockNumber { get; private set; }
        public bool ErrorReceived { get; private set; }
        public int ConsecutiveErrors { get; private set; }
        public string Progress { get; private set; }
    }

    public class FailureEventArgs : EventArgs
    {
        public enum FailType
        {
            Receiver_ABORTED,
            Received_More_than_10_NAKS_in_a_row,
            NeverStarted,
            NoProgress_After_20_Sec,
        }

        public FailureEventArgs(FailType reason)
        {
            Reason = reason;
        }

        public FailType Reason { get; private set; }
    }
}

/*
 * Sends one file to a receiver over an IXModemConnection, using an XModem-style handshake driven
 * by the bytes the receiver sends back. The file is cut into 128-byte blocks when the object is
 * built or when FileName is set. StartTransfer then subscribes to DataReceived and arms the
 * timers. Each received byte moves a small state machine: 'C' and NAK resend the current block,
 * ACK advances LastBlockIndex, and a CAN byte fails the transfer. After the last block is
 * acknowledged EOT is sent, and the ACK to it raises Complete; completion, failure and cancel all
 * run CleanUp, which returns the connection to Normal mode, unsubscribes and disposes the timers.
 */
using System;
using System.Collections.Generic;

using System.IO.Ports;
using System.Threading;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.IO;
using System.Timers;


namespace JalreLix.Communications.FileTransfer
{
    public class XModem : INotifyPropertyChanged
    {
        /// <summary>
        /// Control bytes of the handshake; XModem_DataReceived matches the same values as literals,
        /// while sending uses EOT and ABORT from here.
        /// </summary>
        internal enum ControlChars
        {
            SOH = 0x01,
            EOT = 0x04,
            ACK = 0x06,
            ABORT = 0x18,
            NAK = 0x15,
            C = 67,
        }

        /// <summary>
        /// Blocks of the file in send order; LastBlockIndex indexes into this list to pick the
        /// block to send.
        /// </summary>
        private List<Block> _blocks = new List<Block>();

        #region INotify Member

        public event PropertyChangedEventHandler PropertyChanged;
        protected void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion


        string _filename;
        
        /// <summary>
        /// The block SendBlock transmits next, chosen by each 'C', ACK or NAK and cleared on
        /// cancel.
        /// </summary>
        Block _blockupfordeliver;
        /// <summary>
        /// Set once the ACK for the final block arrives; from then on SendBlock sends EOT instead
        /// of data, and the following ACK ends the transfer.
        /// </summary>
        bool _complete = false;
        int _consecutive_error_count = 0;
        IXModemConnection _connection;
        System.Timers.Timer _timerNeverStart;
        System.Timers.Timer _timerNoProgress;
        /// <summary>
        /// Value of LastBlockIndex seen at the previous no-progress tick.
        /// </summary>
        int _LastProgressNumber;
        /// <summary>
        /// Start timeout in seconds; -1 means StartTransfer creates no start timer.
        /// </summary>
        double _timeOut = -1;
        bool _inProgress = false;

        public string Progress
        {
            get
            {
                // Only while the connection is in FileTransfer mode, for example "Packet: 3 of 10.
                // Error Count: 0"; otherwise an empty string.
                if (_connection != null && _connection.Mode == Mode.FileTransfer)
                {
                    return String.Format( "Packet: {0} of {1}. Error Count: {2}", LastBlockIndex, TotalBlocks , ConsecutiveErrors); 
                }
                else
                {
                    return "";
                }
            }

        }

        public long TotalFileSize_kB
        { 
            get 
            {
                // Reads the size from disk on every call and divides by 1000 with integer
                // division, so a 2,999-byte file reports 2.
                FileInfo nuggets = new FileInfo(FileName);
                return nuggets.Length/1000; 
            } 
        }

        public long TotalTransfered_kB 
        {
            get 
            {
                // Estimated from acknowledged blocks at 128 bytes each: 20 blocks give 2560 / 1000
                // = 2.
                if (_blocks.Count > 0)
                    return LastBlockIndex * 128 / 1000;
                else
                    return 0;
            }
        }

        public long TotalRemaining_kB 
        {
            get { return TotalFileSize_kB - TotalTransfered_kB; }
                   
        }

        public int TotalBlocks 
        { 
            get { return _blocks.Count; } 
        }
        
        public int ConsecutiveErrors 
        {
            get { return _consecutive_error_count; }
        }

        /// <summary>
        /// Counts 'C' requests received after block 0; reset to 0 on cancel.
        /// </summary>
        int _numberofTrys = 0;
        
        /// <summary>
        /// Number of blocks acknowledged so far, which is also the list index of the block to send
        /// next; the setter raises PropertyChanged.
        /// </summary>
        public int LastBlockIndex 
        { 
            get 
            { return _lastblockindex; }
            internal set
            {
                _lastblockindex = value;
                OnPropertyChanged("LastBlockIndex");
            }
        }
        
        /// <summary>
        /// Last received byte that led to a send; bytes ignored by the switch leave it unchanged,
        /// so noise between two NAKs still lets them count as consecutive.
        /// </summary>
        char _lastdataParsed;
        int _lastblockindex = 0;

        public string FileName
        {
            get { return _filename; }
            internal set 
            {
                // Changing the file is refused during a transfer, because _blocks would be
                // replaced under the running block index.
                if (_connection == null || _connection.Mode != Mode.FileTransfer)
                {
                    _filename = value;
                    _blocks = GetBlocks(); 
                    OnPropertyChanged("FileName");
                }
            }
        }

        public bool InProgress
        {
            get { return _inProgress; }
            internal set
            {
                _inProgress = value;
                OnPropertyChanged("InProgress");
            }
        }

        public XModem() { }

        /// <summary>
        /// The caller's handlers are attached before XModem_Canceled, so on cancel they run first
        /// and the CAN bytes follow. The file is read into blocks before the connection is checked,
        /// so a bad file name throws first; timeoutInterval is in seconds.
        /// </summary>
        public XModem(string filename, IXModemConnection connection, double timeoutInterval, EventHandler CompleteHandler, EventHandler CanceledHandler, ProgressEventHandler ProgressHandler, FailedHandler FailedHandler)
        {
            
            Complete+=CompleteHandler;
            ProgressEvent += ProgressHandler;
            Canceled += CanceledHandler; 
            Failed += FailedHandler;
            
            Canceled += new EventHandler(XModem_Canceled);
            _filename = filename;
            _blocks = GetBlocks();

            if (connection == null)
                throw new NullReferenceException("The parameter \"Connection\" can not be NULL!");
            _connection = connection;
            _timeOut = timeoutInterval;
        }

        /// <summary>
        /// Same as the other constructor but with no caller handlers; events can be subscribed
        /// afterwards.
        /// </summary>
        public XModem(string filename, IXModemConnection connection, double timeoutInterval)
            
        {
            
            Canceled += new EventHandler(XModem_Canceled);
            _filename = filename;
            _blocks = GetBlocks();
            if (connection == null)
                throw new NullReferenceException("The parameter \"connection\" can not be NULL!");
            _connection = connection;
            _timeOut = timeoutInterval;
                
        }

        List<Block> GetBlocks()
        {

            FileInfo nuggets = new FileInfo(_filename);
            int i = 0;
            // Block count is Length / 128 + 1, so a 300-byte file yields blocks of 128, 128 and 44
            // bytes with indexes 0 to 2, and an empty file yields one zero-length block.
            long fileSize = nuggets.Length / 128 + 1;
            List<Block> tempblocks = new List<Block>((int)fileSize);
            using (FileStream fs = new FileStream(_filename, FileMode.Open, FileAccess.Read))
            {
                long position = 0;
                long remainingsize = nuggets.Length;
                while (i != fileSize)
                {
                    byte[] blockData; 
                    
                    // Only the final block can be shorter than 128 bytes; it is not padded here.
                    if (remainingsize < 128)
                    {
                        blockData = new byte[remainingsize];
                    }
                    else
                    {
                        blockData = new byte[128];
                    }
                    fs.Read(blockData, 0, blockData.Length);
                    
                    //adjust the position of the remaining bytes in the filestream.
                    position += blockData.Length;
                    remainingsize -= blockData.Length;
                    
                    //Create and add the new block.
                    tempblocks.Add(new Block(blockData, i));
                    i += 1;                               
                }
            }
            return tempblocks;
        }

        private void SendBlock(bool errorReceived)
        {
            // After the last block is acknowledged, a single EOT byte goes out instead of data.
            if (_complete)
            {
                byte[] data = { (byte)ControlChars.EOT};
                _connection.SendCommand(data);
                
            }
            else
            {

                _connection.SendCommand(_blockupfordeliver.BlockData);
            }
            // Every send, EOT resends included, raises ProgressEvent with the current counters.
            OnProgressEvent(errorReceived);
        }

         private void CleanUp()
        {
            if (_connection != null)
            {
                _connection.Mode = Mode.Normal;
                
                // Removing a new delegate for the same method detaches the handler attached in
                // StartTransfer.
                _connection.DataReceived -= new StringReceivedHandler(XModem_DataReceived);
            }
            // The timers are null if StartTransfer was never called.
            if (_timerNoProgress != null)
            {
                _timerNoProgress.Stop();
                _timerNoProgress.Dispose();
            }
            if (_timerNeverStart != null)
            {
                _timerNeverStart.Stop();
                _timerNeverStart.Dispose();
            }
            InProgress = false;
        }

        public void CancelTransfer()
        {
            // Runs CleanUp first, then the Canceled event, whose handler XModem_Canceled sends the
            // CAN bytes to the receiver.
            OnCanceled();
        }

        
        public void StartTransfer()
        {
            if (_timeOut != -1)
            {
                // One-shot timer after _timeOut seconds, converted to milliseconds, that fails the
                // transfer if no 'C' has arrived by then.
                _timerNeverStart = new System.Timers.Timer(_timeOut * 1000);
                _timerNeverStart.AutoReset = false;
                _timerNeverStart.Elapsed += new ElapsedEventHandler(_timer_Elapsed);
                _timerNeverStart.Start();
            }

            //We don't need want to start receiving events until the file transfer gets going.
            _connection.DataReceived += new StringReceivedHandler(XModem_DataReceived);
            // Ticks every 20 seconds but is only started by the first ACK in XModem_DataReceived.
            _timerNoProgress = new System.Timers.Timer(20000);
            _timerNoProgress.AutoReset = true;
            _timerNoProgress.Elapsed += new ElapsedEventHandler(_timerNoProgress_Elapsed);


        }

        #region Public Events

        public event EventHandler Canceled;
        public event EventHandler Complete;
        public event ProgressEventHandler ProgressEvent;
        public event FailedHandler Failed;
        
        public delegate void FailedHandler(object sender, FailureEventArgs e);

        #endregion
        
        
        #region Protected Event Methods

        private void OnCanceled()
        {
            CleanUp();
            if (Canceled != null)
                Canceled(this, new EventArgs());
        }

        private void OnComplete()
        {
            CleanUp();
            //Because complete really should be more of a "Success" event
            //We don't want to write to the connection here.
            //What we want to do now is raise the event.
            if (Complete != null)
                Complete(this, new EventArgs());
        }

        private void OnFailed(FailureEventArgs.FailType failureReason)
        {
            // CleanUp runs before the Failed handlers see the reason.
            CleanUp();
            if (Failed != null)
                Failed(this, new FailureEventArgs(failureReason));
        }

        private void OnProgressEvent(bool errorreceived)
        {
            if (ProgressEvent != null)
                ProgressEvent(this, new XModemProgressEventArgs(_complete, TotalBlocks, LastBlockIndex, errorreceived, ConsecutiveErrors, Progress));
        }
        #endregion

         #region Public Event Handlers

        /// <summary>
        /// Runs after CleanUp through the Canceled event; resets LastBlockIndex to 0, which also
        /// raises PropertyChanged, and clears the try count.
        /// </summary>
        void XModem_Canceled(object sender, EventArgs e)
        {
            //This is the all CAN condition. 0x18 0x18 0x18.
            _connection.SendCommand(new byte[] { (byte)ControlChars.ABORT, (byte)ControlChars.ABORT, (byte)ControlChars.ABORT });
            _blockupfordeliver = null;
            LastBlockIndex = 0;
            _connection.DataReceived -= new StringReceivedHandler(XModem_DataReceived);
            InProgress = false;
            _numberofTrys = 0;
        }

        void XModem_DataReceived(object sender, DataSent_or_ReceivedEventArgs e)
        {
            bool errorReceived = false;
            bool raiseEvent;
            
            // Handles every byte of the received chunk in order, since several responses can
            // arrive in one event.
            for (int i = 0; i < e.DataChars.Length; i++)
            {
                raiseEvent = false;
                errorReceived = false;
                switch ((char)e.DataChars[i])
                {
                    case 'C':

                        // 'C' at block 0 is the receiver's start request: it switches the
                        // connection into FileTransfer mode once, which also makes InProgress true
                        // and satisfies the start timer.
                        if (LastBlockIndex == 0)
                        {
                            if (_connection.Mode != Mode.FileTransfer)
                            {
                                _connection.Mode = Mode.FileTransfer;
                                InProgress = true;
                            }
                            _blockupfordeliver = _blocks[LastBlockIndex];
                            
                            
                        }
                        else
                        {
                            // A 'C' after block 0 repeats the current block without advancing.
                            _numberofTrys++;
                            _blockupfordeliver = _blocks[LastBlockIndex];//don't increment block number, send again.
                        }

                        raiseEvent = true;
                        break;
                    case (char)0x06:
                        // The ACK confirms the block just sent, so the index moves to the next
                        // one; the no-progress timer starts on the first ACK.
                        LastBlockIndex += 1;
                        if (!_timerNoProgress.Enabled)
                            _timerNoProgress.Start();
                        if (LastBlockIndex < _blocks.Count)
                        {
                            _blockupfordeliver = _blocks[LastBlockIndex];
                        }
                        else
                        {
                            // With 3 blocks, the ACK that makes LastBlockIndex 3 sets _complete
                            // and EOT is sent; the next ACK finds _complete already set, raises
                            // Complete and leaves the rest of the chunk unread.
                            if (_complete)
                            {
                               
                                OnComplete();
                                return;
                            }
                            if (!_complete)
                                _complete = true;
                        }
                        raiseEvent = true;
                        break;
                    case (char)0x15:
                        // After EOT has gone out, a NAK makes SendBlock send EOT again.
                        if (!_complete)
                        {
                            _blockupfordeliver = _blocks[LastBlockIndex];
                        }
                        errorReceived = true;
                        raiseEvent = true;
                        break;
                    //Triple canceled
                    case (char)0x18:
                        // A single CAN byte fails the transfer and stops parsing the chunk, so
                        // nothing is sent back.
                        OnFailed(FailureEventArgs.FailType.Receiver_ABORTED);
                        raiseEvent = true;
                        return;

                    // Other bytes send nothing and leave _lastdataParsed and the error count
                    // unchanged.
                    default:
                        break;
                }
                if (raiseEvent)
                {
                    // Only a NAK right after a NAK raises the count; the first NAK of a run resets
                    // it to 0, so the twelfth NAK in a row makes it 11 and fails.
                    if (((char)e.DataChars[i] == (char)0x15) && (_lastdataParsed == (char)0x15))
                    {
                        _consecutive_error_count += 1;
                        if (_consecutive_error_count > 10)
                        {
                            //Raise a failed event.
                            OnFailed(FailureEventArgs.FailType.Received_More_than_10_NAKS_in_a_row);
                            // This break leaves the for loop, so no block is sent after the
                            // failure and the remaining bytes are ignored.
                            break;
                        }
                    }
                    else
                    { _consecutive_error_count = 0; }
                    _lastdataParsed = (char)e.DataChars[i];
                    // Once _complete is set, only an ACK or a NAK sends anything, and what SendBlock
                    // sends then is EOT.
                    if (!_complete) SendBlock(errorReceived);
                    else
                    {
                        if ((char)e.DataChars[i] == (char)0x06 || (char)e.DataChars[i] == (char)0x15)
                        {
                            SendBlock(errorReceived);
                        }
                    }
                }
            }
        }

        void _timer_Elapsed(object sender, ElapsedEventArgs e)
        {
            // InProgress turns true only on the first 'C' at block 0, so without one the transfer
            // fails as never started.
            if (!InProgress)
                OnFailed(FailureEventArgs.FailType.NeverStarted);
        }

        void _timerNoProgress_Elapsed(object sender, ElapsedEventArgs e)
        {
            // Fails when LastBlockIndex has not moved since the previous tick, so a stall is
            // caught 20 to 40 seconds after the last ACK.
            if (_LastProgressNumber == LastBlockIndex && InProgress == true)
            {
                OnFailed(FailureEventArgs.FailType.NoProgress_After_20_Sec);
                return;
            }

            // Records the index for comparison at the next tick.
            _LastProgressNumber = LastBlockIndex; 
        }

        #endregion
    }
}

/*
 * Wraps a serial port as a connection that sends text or bytes and passes what arrives to the
 * events inherited from ConnectionEvents. Port parameters come from a SerialSettings object: Init
 * subscribes to its change event, so each change to a port-affecting setting closes, reconfigures
 * and reopens the port through SetPort. Incoming bytes reach port_DataReceived either from the
 * port's DataReceived event or, under Mono, from a background polling thread that stops once
 * Dispose sets the disposed flag. File transfers use an XModem object created anew for each
 * transfer. SetPort, both SendCommand overloads and a refused StartTransfer report errors through
 * OnError, while Open and Close let exceptions propagate.
 */
namespace JalreLix.Communications.Serial
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.IO.Ports;
    using System.Runtime.CompilerServices;
    using System.Text;

    using JalreLix.Communications.FileTransfer;

    public class SerialConnection : ConnectionEvents, IXModemConnection, IConnection, IDisposable, INotifyPropertyChanged
    {
        /// <summary>
        /// Assigned only in Init, which also subscribes to its ComSettingsChange event.
        /// </summary>
        private SerialSettings _comSettings;

        private Mode _mode;

        /// <summary>
        /// Created with the instance and never replaced; SetPort reconfigures this same object each
        /// time.
        /// </summary>
        private SerialPort port = new SerialPort();

        /// <summary>
        /// Replaced by StartTransfer for each new transfer, so it holds the latest transfer,
        /// finished or not.
        /// </summary>
        private XModem _xmodem = new XModem();

        /// <summary>
        /// Guards Ports2Try in TryNewPort.
        /// </summary>
        private object locker = new object();

        /// <summary>
        /// Port names still to be tried by TryNewPort; refilled from the system's port list
        /// whenever it is empty.
        /// </summary>
        private Queue<string> Ports2Try = new Queue<string>();

        /// <summary>
        /// True under Mono, whose SerialPort has no DiscardNull and never raises DataReceived;
        /// there PollPort reads the port instead.
        /// </summary>
        private static readonly bool OnMono = Type.GetType("Mono.Runtime") != null;

        /// <summary>
        /// Set by Dispose; PollPort checks it before each poll.
        /// </summary>
        private bool disposed;

        /// <summary>
        /// Each constructor ends in Init, which opens the port at once using the given or default
        /// settings.
        /// </summary>
        public SerialConnection()
        {
            this.Init(new SerialSettings());
        }

        public SerialConnection(string portName, int BaudRate)
        {
            this.Init(new SerialSettings(portName, BaudRate));
        }

        public SerialConnection(int BaudRate)
        {
            this.Init(new SerialSettings(BaudRate));
        }

        public SerialConnection(SerialSettings settings)
        {
            this.Init(settings);
        }

        public SerialSettings CommSettings
        {
            get
            {
                return this._comSettings;
            }
        }

        public void Dispose()
        {
            // Set before closing, so the Mono polling thread leaves its loop on its next check.
            this.disposed = true;
            try
            {
                this.port.Close();
                this.port.Dispose();
            }
            catch
            {
            }
        }

        private void Init(SerialSettings settings)
        {
            this._comSettings = settings;
            // From here on, any change to a port-affecting setting reopens the port.
            this._comSettings.ComSettingsChange += new SerialSettings.ComSettingsChanged(this._comSettings_ComSettingsChange);
            this.SetPort();
            this.port.DataReceived += new SerialDataReceivedEventHandler(this.port_DataReceived);
            // A background thread, so it does not keep the process alive.
            if (OnMono) new System.Threading.Thread(this.PollPort) { IsBackground = true }.Start();
            this.Mode = Mode.Normal;
        }

        private void port_DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            byte[] buffer;
            // Sized to the bytes waiting at this moment; anything arriving later is picked up by
            // the next event or poll.
            buffer = new byte[this.port.BytesToRead];
            port.Read(buffer, 0, buffer.Length);
            OnStringReceived(buffer);
        }

        /// <summary>
        /// Started by Init under Mono only: hands what arrives to port_DataReceived, as the
        /// DataReceived event does on Windows, until Dispose.
        /// </summary>
        private void PollPort()
        {
            while (!this.disposed)
            {
                try
                {
                    // Event args are passed as null; port_DataReceived does not read them.
                    // Exceptions are swallowed, so one failed read does not end the loop.
                    if (this.port.IsOpen && this.port.BytesToRead > 0) this.port_DataReceived(this.port, null);
                }
                catch
                {
                }
                // Waits 10 ms between polls.
                System.Threading.Thread.Sleep(10);
            }
        }

        private void _comSettings_ComSettingsChange(object sender, EventArgs e)
        {
            this.SetPort();
        }

        private void SetPort()
        {
            try
            {
                // Closing first is needed because SerialPort refuses a new PortName while open.
                this.port.Close();
                // Keeps null bytes in received data instead of dropping them.
                if (!OnMono) this.port.DiscardNull = false;
                this.port.BaudRate = this._comSettings.BaudRate;
                this.port.DataBits = ((int)this._comSettings.DataBits);
                this.port.Handshake = this._comSettings.Handshake;
                this.port.Parity = this._comSettings.Parity;
                this.port.StopBits = this._comSettings.StopBits;
                this.port.PortName = this._comSettings.PortName;
                port.Open();
            }
            catch (Exception e)
            {
                // If a setter or Open fails, the port is left closed.
                OnError(e);
            }
        }

        /// <summary>
        /// Each call switches the settings' PortName to the next queued name, which reopens the
        /// port there through ComSettingsChange. With ports COM1 and COM2 present, the first call
        /// queues both and recurses to take COM1, the second takes COM2, and the third refills the
        /// queue. With no ports found nothing changes. The recursive call under the same lock works
        /// because C# locks are reentrant.
        /// </summary>
        public void TryNewPort()
        {
        string[] portsavailable;
        lock (locker)
            {
            if (Ports2Try.Count > 0)
            {
                    CommSettings.PortName = Ports2Try.Dequeue();
                }
            else
                {
                    portsavailable = System.IO.Ports.SerialPort.GetPortNames();
                    foreach (string port in portsavailable)
                    { Ports2Try.Enqueue(port); }
                    if (Ports2Try.Count > 0)
                    {
                        TryNewPort();
                    }
                }
            }
        }
        // Define the event handlers. 
        public event PropertyChangedEventHandler PropertyChanged;

        private void OnPropertyChanged(string property)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(property));
            }
        }

        /// <summary>
        /// Opens the port first if it is closed; OnStringSent receives the ASCII bytes of the
        /// command.
        /// </summary>
        public void SendCommand(string command)
        {
            try
            {
                if (!port.IsOpen)
                {
                    Open();
                }

                port.Write(command);
                OnStringSent(Encoding.ASCII.GetBytes(command));
            }
            catch (Exception e)
            {
                OnError(e);
            }
        }

        public void SendCommand(byte[] data)
        {
            try
            {
                if (!port.IsOpen)
                {
                    port.Open();
                }

                port.Write(data, 0, data.Length);
                OnStringSent(data);
            }
            catch (Exception e)
            {
                OnError(e);
            }
        }

        public string Name
        {
            get { return _comSettings.ToString(); }
        }

        /// <summary>
        /// SerialPort.Open throws if the port is already open; unlike SendCommand, this method does
        /// not catch it.
        /// </summary>
        public void Open()
        {
            if (port != null) port.Open();
        }

        public void Close()
        {
            if (port != null) port.Close();
        }

        public void StartTransfer(string fileName)
        {
            StartTransfer(fileName, 100, null, null, null, null);
        }

        /// <summary>
        /// Starts only when no transfer is in progress; otherwise the error is reported and the
        /// running transfer continues. The new XModem is assigned before it starts, so
        /// PropertyChanged for XModem is raised first.
        /// </summary>
        public void StartTransfer(string fileName, double timeOutseconds, EventHandler CompleteHandler, ProgressEventHandler ProgressHandler, EventHandler CanceledHandler, XModem.FailedHandler FailedHandler)
        {
            if ((XModem == null || !XModem.InProgress))
            {
                XModem = new XModem(fileName, this, timeOutseconds, CompleteHandler, CanceledHandler, ProgressHandler, FailedHandler);
                XModem.StartTransfer();
            }
            else
            {
                OnError(new Exception("File Transfer In Progress. Please call IXModem.StopTransfer() or wait until transfer is complete!"));
            }
        }

        public void StopTransfer()
        {
            if (XModem != null)
            {
                XModem.CancelTransfer();
            }
        }

        public XModem XModem
        {
            get { return _xmodem; }
            set
            {
                // Raises PropertyChanged even when the same object is assigned again.
                _xmodem = value;
                OnPropertyChanged("XModem");
            }
        }

        public Mode Mode
        {
            get { return _mode; }
            set
            {
                _mode = value;
                OnPropertyChanged("Mode");
            }
        }
    }
}

/*
 * Holds serial port parameters and announces changes two ways: PropertyChanged for bound views,
 * and ComSettingsChange for the settings that configure the port itself: port name, baud rate,
 * stop bits, parity, handshake and data bits. SerialConnection listens to ComSettingsChange and
 * reopens its port on each event. TimeOut, TimeOut_Packets, DataMode and ShowTrasferDataThru raise
 * only PropertyChanged and leave the port untouched. Every constructor goes through Init, which
 * defaults the port name to "COM3" and, in the parameterless constructor, the baud rate to 19200.
 */
namespace JalreLix.Communications.Serial
{
    using System;
    using System.IO.Ports;
    using System.Xml.Serialization;
    using System.ComponentModel;

    public class SerialSettings : INotifyPropertyChanged
    {
        /// <summary>
        /// Define the event handlers. 
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        private void OnPropertyChanged(string property)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(property));
            }
        }

        public delegate void ComSettingsChanged(object sender, System.EventArgs e);

        /// <summary>
        /// Excluded from XML serialization; index 5 (19200) is the default baud rate.
        /// </summary>
        [XmlIgnore]
        public int[] BaudRates = {
            1200,
            2400,
            4800,
            9600,
            14400,
            19200,
            28800,
            38400,
            57600,
            76800,
            115200
         };

        private int _baudRate;

        private StopBits _stopbits;

        private Parity _parity;

        private Handshake _handshake;

        private DataBits _databits;

        private string _portName;

        private int _timeout;

        private int _timeoutpackets;

        private DataMode _dataMode;

        /// <summary>
        /// Init resets this to false, so a constructed object starts with false.
        /// </summary>
        private bool _showTransferData = true;

        public SerialSettings()
        {
            // BaudRates[5] is 19200.
            Init("COM3", BaudRates[5]);
        }

        public SerialSettings(string portName, int BaudRate)
        {
            Init(portName, BaudRate);
        }

        public SerialSettings(int BaudRate)
        {
            Init("COM3", BaudRate);
        }

        static public string[] GetAvaiblePorts()
        {
            return System.IO.Ports.SerialPort.GetPortNames();
        }

        /// <summary>
        /// During construction no handler can be attached yet, so the change events raised here
        /// reach nobody; SerialConnection.Init applies the values by calling SetPort itself.
        /// </summary>
        private void Init(string portName, int Baud)
        {
            BaudRate = Baud;
            DataBits = JalreLix.Communications.Serial.DataBits.Eight;
            Handshake = Handshake.None;
            Parity = Parity.None;
            StopBits = StopBits.One;
            // Set on the backing fields, so no PropertyChanged is raised for these two.
            _timeoutpackets = 5;
            _timeout = 1500;
            PortName = portName;
            ShowTrasferDataThru = false;
            DispatchEventComSettingsChanged();
        }

        public string PortName
        {
            get { return _portName; }
            set
            {
                // No validation and no equality check: assigning even the current name raises
                // ComSettingsChange, so a listening connection reopens its port.
                _portName = value;
                DispatchEventComSettingsChanged();
                OnPropertyChanged("PortName");
            }
        }

        /// <summary>
        /// Sets the mode we are sending data as.
        /// </summary>
        public DataMode DataMode
        {
            get { return _dataMode; }
            set
            {
                // Raises only PropertyChanged, so the port is not reconfigured.
                _dataMode = value;
                OnPropertyChanged("DataMode");
            }
        }

        /// <summary>
        /// Controls the baud rate of the serial port
        /// </summary>
        public int BaudRate
        {
            get { return _baudRate; }
            set
            {
                _baudRate = value;
                // The connection's port is reconfigured before PropertyChanged observers run, as
                // in each port-affecting setter.
                DispatchEventComSettingsChanged();
                OnPropertyChanged("BaudRate");
            }
        }

        /// <summary>
        /// Controls the Stop Bit property for the serial port.
        /// </summary>
        public StopBits StopBits
        {
            get { return _stopbits; }
            set
            {
                _stopbits = value;
                DispatchEventComSettingsChanged();
                OnPropertyChanged("StopBits");
            }
        }

        /// <summary>
        /// This Sets the Parity Level of the serial Port.
        /// </summary>
        public Parity Parity
        {
            get { return _parity; }
            set
            {
                _parity = value;
                DispatchEventComSettingsChanged();
                OnPropertyChanged("Parity");
            }
        }

        /// <summary>
        /// This Sets the Handshaking of the Serial Port.
        /// </summary>
        public Handshake Handshake
        {
            get
            {
                return _handshake;
            }

            set
            {
                _handshake = value;
                DispatchEventComSettingsChanged();
                OnPropertyChanged("Handshake");
            }
        }

        /// <summary>
        /// This property is used to Control the data bits associated with the serial port.
        /// </summary>
        public DataBits DataBits
        {
            get { return _databits; }
            set
            {
                _databits = value;
                DispatchEventComSettingsChanged();
                OnPropertyChanged("DataBits");
            }
        }

        /// <summary>
        /// Not part of the port configuration: no ComSettingsChange.
        /// </summary>
        public int TimeOut
        {
            get { return _timeout; }
            set
            {
                _timeout = value;
                OnPropertyChanged("TimeOut");
            }
        }

        public int TimeOut_Packets
        {
            get { return _timeoutpackets; }
            set
            {
                _timeoutpackets = value;
                OnPropertyChanged("TimeOut_Packets");
            }
        }

        public bool ShowTrasferDataThru
        {
            get { return _showTransferData; }
            set
            {
                _showTransferData = value;
                OnPropertyChanged("ShowTransferDataThru");
            }
        }

        /// <summary>
        /// Used as SerialConnection.Name; for example "Port: COM3 at 19200 Baud ", trailing space
        /// included.
        /// </summary>
        public override string ToString()
        {
            string ReturnString = "Port: " + PortName + " at ";
            ReturnString += BaudRate.ToString() + " Baud ";
            return ReturnString;
        }

        /// <summary>
        /// Does nothing when no one has subscribed; each call passes a fresh EventArgs.
        /// </summary>
        private void DispatchEventComSettingsChanged()
        {
            if (this.ComSettingsChange != null)
            {
                this.ComSettingsChange(this, new EventArgs());
            }
        }

        public event ComSettingsChanged ComSettingsChange;
    }
}

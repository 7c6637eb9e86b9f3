// A plain stand-in for the lighting gateway (the serial ZigBee gateway with its text console)
// and the lighting devices behind it, for running and testing JetStream without the hardware.
// It reads the program's commands on standard input and writes the gateway's frames on
// standard output; start.sh puts it on a pseudo-terminal. It answers from its own state (the
// network it is on, the devices that have joined, what was written to each device), never from
// a fixed transcript. The frames are the ones JetStream's parser reads (009 Parser.ParseData.vb) and its
// libraries write (010 GulfStreamCL.vb, 002 Comm.vb).

using System;
using System.Collections.Generic;
using System.Globalization;

namespace JetStream.Controller
{
    internal static class Program
    {
        private const string Usage =
            "Controller.exe [options]  (a plain stand-in for the lighting gateway and its devices)\n" +
            "  --devices LIST       simulated devices, by name or type number, NAME:COUNT for several;\n" +
            "                       names: dimmer dimmer3 keypad keypad3 relay relay3 lamp appliance\n" +
            "                       tabletop usbbridge rs232 ethernet remote sensor\n" +
            "                       (default dimmer,dimmer3,keypad,keypad3,tabletop,rs232)\n" +
            "  --joined             the devices start on the gateway's network (no discovery needed)\n" +
            "  --no-network         the gateway starts on no network\n" +
            "  --join-interval MS   time between two devices' join messages (default 1500)\n" +
            "  --location LAT,LON,ZONE  where the bridges are: latitude and longitude, N/S or E/W,\n" +
            "                       degrees in 3 digits and minutes in 2, and the time zone's number\n" +
            "                       (default N04045,W07359,12: New York, zone 12 = GMT -05:00)\n" +
            "  --press N:B          the device that answers the find-device broadcast: button B of\n" +
            "                       device N, both counted from 1 (default the first joined dimmer,\n" +
            "                       keypad, relay, module or table top, button 1)\n" +
            "  --report-interval MS time between two reports of each remote and sensor (default 4000)\n" +
            "  --log FILE           log of the bytes received and sent (default standard error)\n" +
            "  --save-port PORT     save PORT as the program's CommPort setting and exit\n";

        private static readonly Dictionary<string, int> TypeNames = new Dictionary<string, int>
        {
            { "dimmer", 0 }, { "dimmer3", 1 }, { "keypad", 2 }, { "keypad3", 3 }, { "relay", 4 },
            { "relay3", 5 }, { "lamp", 6 }, { "appliance", 7 }, { "tabletop", 8 }, { "usbbridge", 41 },
            { "rs232", 42 }, { "ethernet", 43 }, { "remote", 9 }, { "sensor", 62 },
        };

        private static int Main(string[] args)
        {
            var options = new Options();
            try
            {
                for (int i = 0; i < args.Length; i++)
                {
                    switch (args[i])
                    {
                        case "--devices": options.DeviceTypes = ParseDevices(args[++i]); break;
                        case "--joined": options.Joined = true; break;
                        case "--no-network": options.OnNetwork = false; break;
                        case "--join-interval": options.JoinInterval = int.Parse(args[++i], CultureInfo.InvariantCulture); break;
                        case "--location": options.Location = ParseLocation(args[++i]); break;
                        case "--press": options.Press = ParsePress(args[++i]); break;
                        case "--report-interval": options.ReportInterval = int.Parse(args[++i], CultureInfo.InvariantCulture); break;
                        case "--log": options.LogFile = args[++i]; break;
                        case "--save-port": options.SavePort = args[++i]; break;
                        case "--help": Console.Error.Write(Usage); return 0;
                        default: throw new ArgumentException("unknown option " + args[i]);
                    }
                }
            }
            catch (Exception e)
            {
                Console.Error.WriteLine(e.Message);
                Console.Error.Write(Usage);
                return 2;
            }

            if (options.SavePort != null)
            {
                // The setting that JetStream's LoadRegSettings reads (GetSetting, under Mono kept
                // in ~/.mono/registry).
                Microsoft.VisualBasic.Interaction.SaveSetting("Suite_JetStream", "Startup", "CommPort", options.SavePort);
                Console.Error.WriteLine("CommPort saved: " + options.SavePort);
                return 0;
            }

            var log = new Log(options.LogFile);
            var link = new Link(Console.OpenStandardInput(), Console.OpenStandardOutput(), log);
            var gateway = new Gateway(options, link, log);
            link.Run(gateway);
            return 0;
        }

        private static List<int> ParseDevices(string list)
        {
            var types = new List<int>();
            foreach (string item in list.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string[] parts = item.Trim().Split(':');
                int type;
                if (!TypeNames.TryGetValue(parts[0].ToLowerInvariant(), out type))
                    type = int.Parse(parts[0], CultureInfo.InvariantCulture);
                int count = parts.Length > 1 ? int.Parse(parts[1], CultureInfo.InvariantCulture) : 1;
                for (int i = 0; i < count; i++)
                    types.Add(type);
            }
            return types;
        }

        /// <summary>N:B, both counted from 1, as device index and button index from 0.</summary>
        private static int[] ParsePress(string text)
        {
            string[] parts = text.Split(':');
            if (parts.Length != 2)
                throw new ArgumentException("--press takes DEVICE:BUTTON");
            return new[] { int.Parse(parts[0], CultureInfo.InvariantCulture) - 1, int.Parse(parts[1], CultureInfo.InvariantCulture) - 1 };
        }

        /// <summary>LAT,LON,ZONE as a bridge keeps them: 6 characters each of latitude and longitude, the time zone byte.</summary>
        private static string[] ParseLocation(string text)
        {
            string[] parts = text.Split(',');
            if (parts.Length != 3 || parts[0].Length != 6 || parts[1].Length != 6)
                throw new ArgumentException("--location takes LAT,LON,ZONE, e.g. N04045,W07359,12");
            byte.Parse(parts[2], CultureInfo.InvariantCulture);
            return parts;
        }
    }

    internal sealed class Options
    {
        public List<int> DeviceTypes = new List<int> { 0, 1, 2, 3, 8, 42 };
        public bool Joined;
        public bool OnNetwork = true;
        public int JoinInterval = 1500;
        public string[] Location = { "N04045", "W07359", "12" }; // the bridges' latitude, longitude, time zone
        public int[] Press;               // device and button index, or null for the first device with buttons
        public int ReportInterval = 4000;
        public string LogFile;
        public string SavePort;
    }
}

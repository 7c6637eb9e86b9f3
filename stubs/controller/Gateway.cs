// A plain stand-in for the lighting gateway: its text console (hardware info, network state,
// scans, forming, joining and leaving a network, permit joining), the relay of unicasts and
// broadcasts to the simulated devices and of their reports and button presses, and its
// bootloader (XModem-CRC uploads of its own firmware and of a device's). Commands end in CR;
// every frame it writes ends in CR LF.

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace JetStream.Controller
{
    /// <summary>
    /// Splits the program's bytes into console lines at CR, or at an LF that does not follow a CR,
    /// and passes each to Command, or to the bootloader menu while inBootloader is set. While an
    /// XModem receiver exists, bytes go to it instead, and Tick hands the finished upload to
    /// UploadDone. Later replies are queued with link.After, and scans and permit-joining stamp
    /// those callbacks with a round number. So stopScan, a new scan, a new permit or leaving the
    /// network silences callbacks still queued. Leaving also clears each device's Joined flag,
    /// which unicasts, report-in answers, reports and button presses check before sending.
    /// </summary>
    internal sealed class Gateway
    {
        private const string Name = "STANDIN";
        private const string Firmware = "01.04.02";   // hex pairs
        private const string Mac = "000D6F0000A1B2C3";

        private static readonly Regex UnicastPattern = new Regex(
            @"^(?:sendUnicast|s)\s+(\S+)\s+(\d+)\s+(\d+)\s+0x([0-9A-Fa-f]{1,4})\s+(?:\{([0-9A-Fa-f]*)\}|""([^""]*)"")");
        private static readonly Regex BroadcastPattern = new Regex(
            @"^sendBroadcast\s+(\d+)\s+(\d+)\s+0x([0-9A-Fa-f]{1,4})\s+\{([0-9A-Fa-f]*)\}");
        private static readonly Regex NetworkPattern = new Regex(
            @"^(formNetwork|joinNetwork)\s+(\S+)\s+(\S+)\s+""([^""]*)""\s*(-?\d+)?");
        private static readonly Regex QuotedPattern = new Regex(@"^(\S+)\s+(\d+)\s+""([^""]*)""");

        private readonly Options options;
        private readonly Link link;
        private readonly Log log;
        private readonly List<Device> devices = new List<Device>();
        private readonly List<Network> neighbours = new List<Network>();
        private readonly StringBuilder line = new StringBuilder();
        private bool lastWasCr;

        private Network network;          // the network the gateway is on, or null
        private string nodeFunction = "coordinator";
        private int power = 3;
        private bool permitJoining;
        private int joinRound;            // ends the join messages of an earlier permit
        private int scanRound;            // ends the records of a stopped scan

        private bool inBootloader;        // the gateway's own bootloader menu
        private bool promptShown;
        private XModemReceiver receiver;
        private Device uploadTarget;      // null while the gateway's own firmware is uploaded

        public Gateway(Options options, Link link, Log log)
        {
            this.options = options;
            this.link = link;
            this.log = log;
            for (int i = 0; i < options.DeviceTypes.Count; i++)
                devices.Add(new Device(i, options.DeviceTypes[i], log) { Joined = options.Joined, Captured = options.Joined, Location = options.Location });
            // Remotes and sensors are on the network from the start; they report every interval.
            foreach (Device d in devices.FindAll(d => d.Reports))
                d.Joined = options.OnNetwork;
            if (options.ReportInterval > 0 && devices.Exists(d => d.Reports))
                link.After(options.ReportInterval, SendReports);
            if (options.OnNetwork)
                network = new Network(11, 0x1A2B, Hex(Link.Bytes("JETSTRM1")), 0, 40);
            neighbours.Add(new Network(15, 0x2B3C, Hex(Link.Bytes("JETSTRM2")), 1, 45));
            neighbours.Add(new Network(20, 0x3C4D, Hex(Link.Bytes("NEIGHBOR")), 0, 70));
            log.Line(string.Format("gateway {0} {1}, {2}, {3} device(s){4}", Firmware, Mac,
                network == null ? "on no network" : "on " + network, devices.Count, options.Joined ? ", all joined" : ""));
            foreach (Device d in devices)
                log.Line("  " + d);
        }

        /// <summary>Bytes from the program: commands, or an upload while the receiver runs.</summary>
        public void Receive(byte[] chunk)
        {
            int i = 0;
            while (i < chunk.Length)
            {
                if (receiver != null)
                {
                    i += receiver.Feed(chunk, i);
                    Tick();
                    continue;
                }
                byte b = chunk[i++];
                if (b == 13 || (b == 10 && !lastWasCr))
                {
                    string command = line.ToString();
                    line.Length = 0;
                    Command(command);
                }
                else if (b != 10)
                {
                    line.Append((char)b);
                }
                lastWasCr = b == 13;
            }
        }

        public void Tick()
        {
            if (receiver == null)
                return;
            receiver.Tick();
            if (!receiver.Active)
            {
                UploadDone(receiver);
                receiver = null;
            }
        }

        private void Command(string command)
        {
            string text = command.Trim();
            if (inBootloader)
            {
                BootloaderMenu(text);
                return;
            }
            if (text.Length == 0)
                return;
            string word = text.Split(' ')[0];
            switch (word)
            {
                case "getHardwareInfo":
                    link.Send("^\x02 " + Firmware + " " + Mac + " " + Name + "\r\n");
                    break;
                case "getNetworkState":
                    if (network == null)
                        link.Send("^\x03 nopan\r\n");
                    else
                        link.Send(string.Format("^\x03 {0} 0x{1:X2} 0x{2:X4} {3} 0 {4}\r\n",
                            nodeFunction, network.Channel, network.PanId, power, network.ExtPanId));
                    break;
                case "startScan":
                    Scan(text);
                    break;
                case "stopScan":
                    scanRound++;
                    log.Line("scan stopped");
                    break;
                case "formNetwork":
                case "joinNetwork":
                    FormOrJoin(text);
                    break;
                case "leave":
                    if (network == null)
                    {
                        link.Send("^\x0F 70\r\n");
                        break;
                    }
                    LeaveNetwork();
                    link.Send("^\x0F 91\r\n");
                    break;
                case "permitJoining":
                    PermitJoining(text);
                    break;
                case "sendUnicast":
                case "s":
                    Unicast(text);
                    break;
                case "sendBroadcast":
                    Broadcast(text);
                    break;
                case "QUERYNEIGHBORS":
                    foreach (Device d in devices)
                        if (d.Joined && network != null)
                            link.Send("QQ " + d.MakoId + " " + d.EmberId + "\r\n");
                    break;
                case "beginBootloader":
                case "b":
                    BeginBootloader(text);
                    break;
                case "Announce":
                case "printroute":
                case "App":
                case "nwk_address":
                    log.Line("(" + word + ": nothing to answer)");
                    break;
                default:
                    log.Line("(unknown command)");
                    break;
            }
        }

        // ---- network ----

        private void Scan(string text)
        {
            string[] parts = text.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            int type, high, low;
            if (parts.Length < 4 || !int.TryParse(parts[1], out type) || !int.TryParse(parts[2], out high) || !int.TryParse(parts[3], out low))
            {
                log.Line("(startScan: bad arguments)");
                return;
            }
            int mask = (high << 16) | low;
            int round = ++scanRound;
            int delay = 0;
            if (type == 0)
            {
                for (int channel = 11; channel <= 26; channel++)
                {
                    if ((mask & (1 << channel)) == 0)
                        continue;
                    string record = string.Format("^\n 0x{0:X2}  0x{1:X2}\r\n", Energy(channel), channel);
                    link.After(delay += 40, () => { if (round == scanRound) link.Send(record); });
                }
                link.After(delay + 40, () => { if (round == scanRound) link.Send("^\n Finished\r\n"); });
            }
            else
            {
                foreach (Network n in neighbours)
                {
                    if ((mask & (1 << n.Channel)) == 0)
                        continue;
                    string record = string.Format("^\v 0x{0:X2} -{1:D2}dB 0x{2:X4} 0x{3} {4}\r\n",
                        n.Channel, n.Rssi, n.PanId, n.ExtPanId, n.PermitJoining);
                    link.After(delay += 60, () => { if (round == scanRound) link.Send(record); });
                }
                link.After(delay + 60, () => { if (round == scanRound) link.Send("^\r Finished\r\n"); });
            }
        }

        /// <summary>Noise on a channel: a floor, plus the networks heard on it.</summary>
        private int Energy(int channel)
        {
            int energy = 0x20 + (channel * 7) % 16;
            foreach (Network n in neighbours)
                if (n.Channel == channel)
                    energy += 0x50;
            if (network != null && network.Channel == channel)
                energy += 0x40;
            return Math.Min(energy, 0xFF);
        }

        private void FormOrJoin(string text)
        {
            Match m = NetworkPattern.Match(text);
            int channel, pan;
            if (!m.Success || !TryNumber(m.Groups[2].Value, out channel) || !TryNumber(m.Groups[3].Value, out pan))
            {
                log.Line("(bad network arguments)");
                link.Send(m.Groups[1].Value == "joinNetwork" ? "^\x0F AD\r\n" : "^\x0F AB\r\n");
                return;
            }
            int newPower = m.Groups[5].Success ? int.Parse(m.Groups[5].Value, CultureInfo.InvariantCulture) : 3;
            string extPanId = ExtPanId(m.Groups[4].Value);
            Network target;
            if (m.Groups[1].Value == "formNetwork")
            {
                target = new Network(channel, pan, extPanId, 0, 40);
                nodeFunction = "coordinator";
            }
            else
            {
                target = neighbours.Find(n => n.PanId == pan && n.Channel == channel);
                if (target == null)
                {
                    link.Send("^\x0F AD\r\n");
                    return;
                }
                if (target.PermitJoining == 0)
                {
                    link.Send("^\x0F 94\r\n");
                    return;
                }
                nodeFunction = "router";
            }
            if (network != null)
                LeaveNetwork();
            neighbours.Remove(target);
            network = target;
            power = newPower;
            log.Line("now on " + network + " as " + nodeFunction);
            link.Send("^\x0F 90\r\n");
        }

        /// <summary>The network stays around the gateway; its devices are no longer reached.</summary>
        private void LeaveNetwork()
        {
            neighbours.Add(network);
            log.Line("left " + network);
            network = null;
            permitJoining = false;
            joinRound++;
            foreach (Device d in devices)
                d.Joined = d.Captured = false;
        }

        private void PermitJoining(string text)
        {
            if (network == null)
            {
                link.Send("^\x0F 70\r\n");
                return;
            }
            string[] parts = text.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            int value;
            permitJoining = parts.Length > 1 && TryNumber(parts[1], out value) && value != 0;
            int round = ++joinRound;
            if (!permitJoining)
            {
                link.Send("^\x08\r\n");
                return;
            }
            link.Send("^\x07\r\n");
            int delay = 0;
            // Each device not yet captured by the program sends its join message, one after another.
            foreach (Device d in devices)
            {
                if (d.Captured || d.Reports)
                    continue;
                Device device = d;
                link.After(delay += options.JoinInterval, () =>
                {
                    if (round != joinRound || device.Captured)
                        return;
                    device.Joined = true;
                    log.Line(device.Label + " joins");
                    link.Send(device.Frame(1, device.JoinPayload()));
                });
            }
        }

        // ---- device messages ----

        private void Unicast(string text)
        {
            Match m = UnicastPattern.Match(text);
            if (!m.Success)
            {
                log.Line("(unicast not understood)");
                return;
            }
            Device device = devices.Find(d => string.Equals(d.MakoId, m.Groups[1].Value, StringComparison.OrdinalIgnoreCase));
            if (device == null || !device.Joined || network == null)
            {
                log.Line("(no device " + m.Groups[1].Value + " on the network)");
                return;
            }
            int cluster = int.Parse(m.Groups[4].Value, NumberStyles.HexNumber);
            byte[] body = m.Groups[5].Success ? FromHex(m.Groups[5].Value) : Link.Bytes(m.Groups[6].Value);
            bool reliable = m.Groups[2].Value == "1";
            foreach (KeyValuePair<int, byte[]> reply in device.Unicast(cluster, body, reliable))
                link.Send(device.Frame(reply.Key, reply.Value));
        }

        private void Broadcast(string text)
        {
            Match m = BroadcastPattern.Match(text);
            if (!m.Success || network == null)
            {
                log.Line(network == null ? "(no network)" : "(broadcast not understood)");
                return;
            }
            int cluster = int.Parse(m.Groups[3].Value, NumberStyles.HexNumber);
            byte[] body = FromHex(m.Groups[4].Value);
            switch (cluster)
            {
                case 14:
                case 29:
                    // Report-in: each device answers with its name, spaced by the delay in the body.
                    int spacing = Math.Max(Device.U16(body, 0), 10);
                    int delay = 0;
                    foreach (Device d in devices)
                    {
                        if (!d.Joined || d.Reports)
                            continue;
                        Device device = d;
                        link.After(delay += spacing, () =>
                        {
                            if (device.Joined && network != null)
                                link.Send(device.Frame(8, device.NamePayload()));
                        });
                    }
                    break;
                case 5:
                case 6:
                    Device.ApplyScene(devices, Device.U16(body, 0) & 0x3FFF, cluster == 5);
                    break;
                case 0:
                    log.Line("(end of discovery, project device count " + Device.U16(body, 4) + ")");
                    break;
                case 38:
                    FindDevice();
                    break;
                default:
                    log.Line("(broadcast " + cluster + ": nothing to answer)");
                    break;
            }
        }

        /// <summary>
        /// The find-device broadcast: a second later a person presses a button (--press, else
        /// button 1 of the first device with buttons), and the device answers with command 39
        /// and the button, counted from 0.
        /// </summary>
        private void FindDevice()
        {
            Device pressed;
            int button = 0;
            if (options.Press != null)
            {
                pressed = options.Press[0] >= 0 && options.Press[0] < devices.Count ? devices[options.Press[0]] : null;
                button = options.Press[1];
            }
            else
            {
                pressed = devices.Find(d => d.Joined && d.Buttons > 0);
            }
            if (pressed == null || !pressed.Joined || button < 0 || button >= pressed.Buttons)
            {
                log.Line("(find device: no such device button on the network)");
                return;
            }
            link.After(1000, () =>
            {
                if (!pressed.Joined || network == null)
                    return;
                log.Line(pressed.Label + " button " + (button + 1) + " pressed");
                link.Send(pressed.Frame(39, new[] { (byte)button }));
            });
        }

        /// <summary>Each remote and sensor on the network reports its settings, then again after the interval.</summary>
        private void SendReports()
        {
            foreach (Device d in devices)
            {
                if (!d.Reports || !d.Joined || network == null)
                    continue;
                KeyValuePair<int, byte[]> report = d.Report();
                log.Line(d.Label + " reports");
                link.Send(d.Frame(report.Key, report.Value));
            }
            link.After(options.ReportInterval, SendReports);
        }

        // ---- bootloader ----

        private void BeginBootloader(string text)
        {
            Match m = QuotedPattern.Match(text);
            if (!m.Success)
            {
                log.Line("(bootloader command not understood)");
                return;
            }
            string mode = m.Groups[2].Value;
            if (m.Groups[1].Value == "beginBootloader" && mode == "1")
            {
                inBootloader = true;
                promptShown = false;
                log.Line("gateway enters its bootloader");
                return;
            }
            Device target = mode == "3" ? uploadTarget : devices.Find(d => d.EmberId == m.Groups[3].Value.ToUpperInvariant());
            if (target == null || !target.Joined || network == null || receiver != null)
            {
                log.Line("(no device to bootload)");
                return;
            }
            if (m.Groups[1].Value == "b")
                link.Send("Attempting to bootload remote node.\r\n");
            StartUpload(target);
        }

        private void BootloaderMenu(string choice)
        {
            switch (choice)
            {
                case "1":
                    link.Send("begin upload\r\n");
                    promptShown = false;
                    StartUpload(null);
                    break;
                case "2":
                    inBootloader = false;
                    log.Line("gateway leaves its bootloader and runs");
                    break;
                default:
                    // An empty line (or anything else) shows the prompt, once until the next choice.
                    if (!promptShown)
                        link.Send("BL >\r\n");
                    promptShown = true;
                    break;
            }
        }

        private void StartUpload(Device target)
        {
            uploadTarget = target;
            log.Line("XModem-CRC receiver started for " + (target == null ? "the gateway" : target.Label));
            receiver = new XModemReceiver(link, log);
        }

        private void UploadDone(XModemReceiver done)
        {
            string target = uploadTarget == null ? "the gateway" : uploadTarget.Label;
            if (done.Succeeded)
            {
                log.Line(string.Format("image for {0} received: {1} bytes in {2} blocks", target, done.Image.Length, done.Blocks));
                link.Send("Serial upload complete\r\n");
            }
            else
            {
                log.Line("upload for " + target + " failed");
                link.Send("Serial upload abort\r\n");
            }
        }

        // ---- helpers ----

        private static bool TryNumber(string text, out int value)
        {
            if (text.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
                return int.TryParse(text.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out value);
            return int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out value);
        }

        /// <summary>joinNetwork sends the extended PAN ID as 16 hex digits, formNetwork as text.</summary>
        private static string ExtPanId(string given)
        {
            if (Regex.IsMatch(given, "^[0-9A-Fa-f]{16}$"))
                return given.ToUpperInvariant();
            return Hex(Link.Bytes(given.PadRight(8).Substring(0, 8)));
        }

        public static string Hex(byte[] bytes)
        {
            var text = new StringBuilder();
            foreach (byte b in bytes)
                text.Append(b.ToString("X2"));
            return text.ToString();
        }

        private static byte[] FromHex(string hex)
        {
            var bytes = new byte[hex.Length / 2];
            for (int i = 0; i < bytes.Length; i++)
                bytes[i] = byte.Parse(hex.Substring(2 * i, 2), NumberStyles.HexNumber);
            return bytes;
        }
    }

    internal sealed class Network
    {
        public readonly int Channel;
        public readonly int PanId;
        public readonly string ExtPanId;
        public readonly int PermitJoining;
        public readonly int Rssi;           // as heard by the gateway in an active scan, -dB

        public Network(int channel, int panId, string extPanId, int permitJoining, int rssi)
        {
            Channel = channel;
            PanId = panId;
            ExtPanId = extPanId;
            PermitJoining = permitJoining;
            Rssi = rssi;
        }

        public override string ToString()
        {
            return string.Format("channel {0} PAN 0x{1:X4} extended PAN {2}", Channel, PanId, ExtPanId);
        }
    }
}

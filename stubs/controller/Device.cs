// A plain stand-in for one lighting device behind the gateway (dimmer, keypad, table top, bridge
// ...). It keeps what the program writes to it, per cluster (and per button, scene or event
// where a cluster holds several), acknowledges each write, and answers each read from what it
// keeps, in the layouts JetStream's parser reads. Level unicasts and scene broadcasts change its
// level. A car remote or a sensor sends reports of its settings instead, and takes new ones.

using System;
using System.Collections.Generic;
using System.Linq;

namespace JetStream.Controller
{
    internal sealed class Device
    {
        private const int Ack = 65535;
        private const int Nack = 65534;
        private const int RemoteTableSize = 8;
        private const int ThirdPartyTableSize = 3;

        private static readonly HashSet<int> ReadClusters = new HashSet<int>
            { 6, 10, 12, 16, 20, 24, 27, 35, 44, 47, 51, 258, 264, 268, 270, 274 };

        public readonly int Index;
        public readonly int Type;
        public readonly string MakoId;
        public readonly byte[] Eui;
        public bool Joined;
        public bool Captured;             // the program acknowledged its join (capture ack 0001)
        public int Level;
        public string[] Location;         // a bridge's latitude, longitude and time zone (--location)

        private readonly Log log;
        private readonly byte fwMajor;
        private readonly byte fwMinor;
        private readonly bool router;
        private int deviceId;
        private readonly Dictionary<int, byte[]> written = new Dictionary<int, byte[]>();
        private readonly Dictionary<int, SortedDictionary<int, byte[]>> tables = new Dictionary<int, SortedDictionary<int, byte[]>>();
        private readonly List<byte[]> remotes = new List<byte[]>();
        private readonly List<byte[]> thirdParties = new List<byte[]>();
        private DateTime clock = DateTime.Now;
        private DateTime clockSetAt = DateTime.Now;

        public Device(int index, int type, Log log)
        {
            Index = index;
            Type = type;
            this.log = log;
            MakoId = "0x" + (0x1001 + index).ToString("X4");
            // Every device gets the same EUI except for the last byte, which is Index + 1, so
            // device 0 ends in 01 and device 4 in 05; real IEEE EUI-64 addresses are assigned to
            // each device at the factory and are not derived from a position in a list.
            Eui = new byte[] { 0x00, 0x0D, 0x6F, 0x00, 0x00, 0x4A, 0x53, (byte)(index + 1) };
            fwMajor = IsBridge ? (byte)2 : (byte)1;
            fwMinor = 4;
            router = !(type == 2 || type == 3 || type == 8 || Reports);
        }

        public string EmberId { get { return Gateway.Hex(Eui); } }

        public string Label { get { return TypeName + " " + (Index + 1) + " (" + MakoId + ")"; } }

        private bool IsBridge { get { return Type == 41 || Type == 42 || Type == 43; } }

        /// <summary>A car remote or a sensor: it reports its settings, and is not captured.</summary>
        public bool Reports { get { return Type == 9 || Type == 62 || Type == 63; } }

        /// <summary>The buttons that a find-device broadcast can be answered from.</summary>
        public int Buttons
        {
            get
            {
                switch (Type)
                {
                    case 0: case 2: case 4: case 6: case 7: return 1;
                    case 1: case 3: case 5: return 3;
                    case 8: return 8;
                    default: return 0;
                }
            }
        }

        private string TypeName
        {
            get
            {
                switch (Type)
                {
                    case 0: return "Dimmer";
                    case 1: return "3-button dimmer";
                    case 2: return "Keypad";
                    case 3: return "3-button keypad";
                    case 4: return "Relay";
                    case 5: return "3-button relay";
                    case 6: return "Lamp module";
                    case 7: return "Appliance module";
                    case 8: return "Table top";
                    case 9: return "Car remote";
                    case 62:
                    case 63: return "Sensor";
                    case 41: return "USB bridge";
                    case 42: return "RS232 bridge";
                    case 43: return "Ethernet bridge";
                    default: return "Device type " + Type;
                }
            }
        }

        public override string ToString()
        {
            return Label + ", EUI " + EmberId;
        }

        /// <summary>A device message frame: fixed columns, the payload from column 35, CR LF.</summary>
        public byte[] Frame(int commandId, byte[] payload)
        {
            string head = string.Format("^\x0C {0} 0001  {1:X4}  {2:X6}  0000 ", MakoId, payload.Length, commandId);
            var frame = new List<byte>(Link.Bytes(head));
            frame.AddRange(payload);
            frame.Add(13);
            frame.Add(10);
            // The parser ends a frame at the first CR LF and takes "^" with a control byte, d or f
            // as the start of another frame: such pairs in the payload are broken up.
            for (int i = head.Length; i < frame.Count - 2; i++)
            {
                if (frame[i] == 13 && frame[i + 1] == 10)
                {
                    frame[i + 1] = 11;
                    log.Line("(payload CR LF sent as CR VT)");
                }
                if (frame[i] == (byte)'^' && (frame[i + 1] < 32 || frame[i + 1] == (byte)'d' || frame[i + 1] == (byte)'f'))
                {
                    frame[i] = (byte)'_';
                    log.Line("(payload ^ before a marker sent as _)");
                }
            }
            return frame.ToArray();
        }

        /// <summary>Join (command 1): type, firmware, router flag, EUI.</summary>
        public byte[] JoinPayload()
        {
            var payload = new List<byte> { (byte)Type, fwMajor, fwMinor, (byte)(router ? 1 : 0) };
            payload.AddRange(Eui);
            return payload.ToArray();
        }

        /// <summary>Report-in (command 8): the 32-character name.</summary>
        public byte[] NamePayload()
        {
            byte[] name;
            return written.TryGetValue(7, out name) ? Fit(name, 32, 32) : Fit(Link.Bytes(TypeName + " " + (Index + 1)), 32, 32);
        }

        /// <summary>
        /// A remote's report (command 517): name(32), then the scene ID(2) of each of its three
        /// buttons; a sensor's (523): type, contact type, master ID(2), its EUI, supervision
        /// seconds(2). Both as last written to it (clusters 516 and 524).
        /// </summary>
        public KeyValuePair<int, byte[]> Report()
        {
            byte[] settings;
            if (Type == 9)
            {
                settings = Get(516) ?? Link.Bytes(TypeName + " " + (Index + 1));
                return Reply(517, Fit(settings, 32, 32).Concat(Fit(settings.Skip(32).ToArray(), 6, 0)).ToArray());
            }
            // 524: 01, contact type, master ID(2), the ID as the program keeps it, seconds(2).
            settings = Get(524) ?? new byte[] { 1, 0, 0, 0, 0, 240 };
            var report = new List<byte> { (byte)Type, Fit(settings, 2, 0)[1] };
            report.AddRange(Fit(settings.Skip(2).ToArray(), 2, 0));
            report.AddRange(Eui);
            report.AddRange(Fit(settings.Skip(settings.Length - 2).ToArray(), 2, 0));
            return Reply(523, report.ToArray());
        }

        /// <summary>Handles a unicast and returns the replies (command id, payload).</summary>
        public List<KeyValuePair<int, byte[]>> Unicast(int cluster, byte[] body, bool reliable)
        {
            var replies = new List<KeyValuePair<int, byte[]>>();
            if (ReadClusters.Contains(cluster))
            {
                replies.Add(Read(cluster, body));
                return replies;
            }
            if (!reliable && cluster == 2)
            {
                SetLevel(U16(body, 0));
                return replies;
            }
            int refused = Write(cluster, body);
            if (reliable)
                replies.Add(refused == 0
                    ? new KeyValuePair<int, byte[]>(Ack, Be16(cluster))
                    : new KeyValuePair<int, byte[]>(Nack, Be16(cluster).Concat(Be16(refused)).ToArray()));
            if (cluster == 40)
                Reset();
            return replies;
        }

        // ---- writes ----

        /// <summary>Keeps a write; returns 0, or the NACK value when a table is full.</summary>
        private int Write(int cluster, byte[] body)
        {
            switch (cluster)
            {
                case 2:
                    if (U16(body, 0) == 1)
                    {
                        deviceId = U16(body, 2);
                        Captured = true;
                        log.Line(Label + " captured as device " + deviceId);
                    }
                    else
                    {
                        log.Line(Label + " not captured, leaves the network");
                        Joined = false;
                        Captured = false;
                    }
                    return 0;
                case 15: Table(15)[body.Length > 0 ? body[0] : 0] = body; return 0;
                case 22: Table(22)[U16(body, 20)] = body; return 0;
                case 23: Table(22).Remove(U16(body, 0)); return 0;
                case 26: Table(26)[U16(body, 0)] = body; return 0;
                case 43:
                case 46:
                case 256:
                case 266:
                    Table(cluster)[U16(body, 0)] = body; return 0;
                case 262: Table(262)[U16(body, 22)] = body; return 0;
                case 263: Table(262).Remove(U16(body, 0)); return 0;
                case 32: return AddTo(remotes, body, RemoteTableSize, 8);
                case 33: remotes.RemoveAll(e => e.SequenceEqual(body)); return 0;
                case 34: remotes.Clear(); return 0;
                case 49: return AddTo(thirdParties, body, ThirdPartyTableSize, 9);
                case 50: thirdParties.RemoveAll(e => e.SequenceEqual(body)); return 0;
                case 257: SetClock(body); return 0;
                case 37: log.Line(Label + " flashes to identify itself"); return 0;
                case 516:
                case 524:
                    written[cluster] = body;
                    log.Line(Label + " takes its new settings");
                    return 0;
                case 40: return 0;
                default: written[cluster] = body; return 0;
            }
        }

        private static int AddTo(List<byte[]> list, byte[] eui, int size, int fullValue)
        {
            if (list.Any(e => e.SequenceEqual(eui)))
                return 0;
            if (list.Count >= size)
                return fullValue;
            list.Add(eui);
            return 0;
        }

        private void Reset()
        {
            log.Line(Label + " deleted: back to factory settings, leaves the network");
            written.Clear();
            tables.Clear();
            remotes.Clear();
            thirdParties.Clear();
            deviceId = 0;
            Level = 0;
            Joined = false;
            Captured = false;
        }

        // ---- reads ----

        private KeyValuePair<int, byte[]> Read(int cluster, byte[] body)
        {
            int key = U16(body, 0);
            byte[] record;
            switch (cluster)
            {
                case 6:
                    return Reply(6, Config());
                case 10:
                    return Reply(10, Fit(Get(9), 32, 32));
                case 12:
                    return Reply(12, Fit(Get(11), 32, 32));
                case 16:
                    if (!Table(15).TryGetValue(key, out record))
                        record = new byte[] { (byte)key };
                    return Reply(17, Fit(record, 28, 0));
                case 20:
                    if (!Table(22).TryGetValue(key, out record))
                        return Reply(Nack, Be16(20).Concat(Be16(1)).ToArray());
                    return Reply(21, SceneRecord(key, record));
                case 24:
                    return Reply(25, SceneTable(key));
                case 27:
                    return Reply(28, Status());
                case 35:
                    return Reply(36, EuiList(remotes, key, 4));
                case 44:
                case 47:
                    if (!Table(cluster - 1).TryGetValue(key, out record))
                        record = Be16(key);
                    return Reply(cluster + 1, Fit(record, 18, 0));
                case 51:
                    return Reply(52, EuiList(thirdParties, 0, ThirdPartyTableSize));
                case 258:
                    return Reply(258, Clock());
                case 264:
                    return Reply(265, Continued(Table(262).Values.ToList(), key, 24));
                case 268:
                    return Reply(269, Fit(Get(267) ?? Link.Bytes("        "), 9, 0));
                case 270:
                    return Reply(271, Continued(Table(266).Values.Prepend(new byte[0]).ToList(), key, 46)); // records count from 1
                default: // 274
                    return Reply(275, Fit(Get(273), 4, 0));
            }
        }

        /// <summary>The 24 bytes as written to cluster 5, then type, firmware, EUI, name hashes.</summary>
        private byte[] Config()
        {
            byte[] settings = Get(5);
            if (settings == null)
            {
                settings = IsBridge ? Link.Bytes(Location[0] + Location[1]) : new byte[] { 100 };
                settings = Fit(settings, 24, 0);
                if (IsBridge)
                    settings[15] = byte.Parse(Location[2]);
                settings[IsBridge ? 18 : 20] = (byte)(deviceId >> 8);
                settings[IsBridge ? 19 : 21] = (byte)deviceId;
            }
            var config = new List<byte>(Fit(settings, 24, 0));
            config.AddRange(Be16(Type));
            config.Add(fwMajor);
            config.Add(fwMinor);
            config.AddRange(Eui);
            config.AddRange(Be16(NameHash(Get(9))));
            config.AddRange(Be16(NameHash(Get(11))));
            return config.ToArray();
        }

        private byte[] SceneRecord(int sceneId, byte[] load)
        {
            byte[] record = Fit(load, 28, 0);
            byte[] named;
            if (Table(26).TryGetValue(sceneId, out named))
                Array.Copy(Fit(named, 22, 32), 2, record, 0, 20);
            return record;
        }

        /// <summary>Four scenes from the index on: name hash, ID, level, fade, delay; then the next index or 255.</summary>
        private byte[] SceneTable(int start)
        {
            List<KeyValuePair<int, byte[]>> scenes = Table(22).ToList();
            int next = start + 4 < scenes.Count ? start + 4 : 255;
            var payload = new List<byte>(Be16(next));
            for (int i = start; i < start + 4; i++)
            {
                if (i >= scenes.Count)
                {
                    payload.AddRange(new byte[10]);
                    continue;
                }
                byte[] record = SceneRecord(scenes[i].Key, scenes[i].Value);
                payload.AddRange(Be16(NameHash(record.Take(20).ToArray())));
                payload.AddRange(record.Skip(20).Take(8));
            }
            return payload.ToArray();
        }

        /// <summary>One record of a list, then the index of the next one or 255.</summary>
        private static byte[] Continued(List<byte[]> records, int index, int size)
        {
            byte[] record = index >= 0 && index < records.Count ? records[index] : new byte[0];
            int next = index + 1 < records.Count ? index + 1 : 255;
            return Fit(record, size, 0).Concat(Be16(next)).ToArray();
        }

        private static byte[] EuiList(List<byte[]> list, int start, int count)
        {
            var payload = new List<byte>();
            for (int i = start; i < start + count; i++)
                payload.AddRange(i >= 0 && i < list.Count ? Fit(list[i], 8, 0) : new byte[8]);
            return payload.ToArray();
        }

        /// <summary>Signal, revision, supply voltage, temperature, firmware.</summary>
        private byte[] Status()
        {
            // The supply voltage is one fixed number for every device, and the signal and
            // temperature bytes are worked out from Index instead of being measured. For example,
            // Index 6 gives temperature 24 + 6 % 5 = 25 and signal 0x80 + 40 + 42 % 30 = 0x80 +
            // 52.
            int voltage = 57290;
            int temperature = 24 + Index % 5;
            return new byte[]
            {
                (byte)(0x80 + 40 + (Index * 7) % 30), 0, 1, 0, 0, 0,
                (byte)(voltage >> 8), (byte)voltage, (byte)(temperature >> 8), (byte)temperature, fwMajor, fwMinor,
            };
        }

        // ---- clock (cluster 257 sets it, 258 reads it: 00 ss mm hh weekday DD MM YY, BCD) ----

        private void SetClock(byte[] body)
        {
            try
            {
                body = Fit(body, 8, 0);
                clock = new DateTime(2000 + Bcd(body[7]), Bcd(body[6]), Bcd(body[5]), Bcd(body[3]), Bcd(body[2]), Bcd(body[1]));
                clockSetAt = DateTime.Now;
                log.Line(Label + " clock set to " + clock.ToString("yyyy-MM-dd HH:mm:ss"));
            }
            catch (ArgumentException)
            {
                log.Line(Label + " clock not set: not a date");
            }
        }

        private byte[] Clock()
        {
            DateTime now = clock + (DateTime.Now - clockSetAt);
            return new byte[]
            {
                0, ToBcd(now.Second), ToBcd(now.Minute), ToBcd(now.Hour), ToBcd((int)now.DayOfWeek + 1),
                ToBcd(now.Day), ToBcd(now.Month), ToBcd(now.Year % 100),
            };
        }

        private static int Bcd(byte b)
        {
            return (b >> 4) * 10 + (b & 15);
        }

        private static byte ToBcd(int value)
        {
            return (byte)(((value / 10) << 4) | (value % 10));
        }

        // ---- levels: level unicasts, scenes ----

        private void SetLevel(int level)
        {
            Level = level;
            log.Line(Label + " level " + level);
        }

        /// <summary>Scene on: each device that holds the scene goes to its level for it; off: to 0.</summary>
        public static void ApplyScene(List<Device> devices, int sceneId, bool on)
        {
            foreach (Device d in devices)
            {
                byte[] load;
                if (d.Joined && d.Table(22).TryGetValue(sceneId, out load))
                    d.SetLevel(on ? U16(load, 22) : 0);
            }
        }

        // ---- helpers ----

        private SortedDictionary<int, byte[]> Table(int cluster)
        {
            SortedDictionary<int, byte[]> table;
            if (!tables.TryGetValue(cluster, out table))
                tables[cluster] = table = new SortedDictionary<int, byte[]>();
            return table;
        }

        private byte[] Get(int cluster)
        {
            byte[] body;
            return written.TryGetValue(cluster, out body) ? body : null;
        }

        private static KeyValuePair<int, byte[]> Reply(int commandId, byte[] payload)
        {
            return new KeyValuePair<int, byte[]>(commandId, payload);
        }

        /// <summary>A 16-bit hash of a name field (CRC-16, trailing spaces and NULs left out).</summary>
        private static int NameHash(byte[] name)
        {
            if (name == null)
                return 0;
            int length = name.Length;
            while (length > 0 && (name[length - 1] == 32 || name[length - 1] == 0))
                length--;
            int crc = 0;
            for (int i = 0; i < length; i++)
                crc = XModemReceiver.Crc16Step(crc, name[i]);
            return crc;
        }

        public static int U16(byte[] bytes, int offset)
        {
            return bytes.Length >= offset + 2 ? (bytes[offset] << 8) | bytes[offset + 1] : 0;
        }

        private static byte[] Be16(int value)
        {
            return new[] { (byte)(value >> 8), (byte)value };
        }

        private static byte[] Fit(byte[] bytes, int length, byte fill)
        {
            var result = new byte[length];
            for (int i = 0; i < length; i++)
                result[i] = bytes != null && i < bytes.Length ? bytes[i] : fill;
            return result;
        }
    }
}

// A plain stand-in for the lighting gateway and its devices: the byte link to the program.
// Bytes come in on standard input and frames go out on standard output (start.sh puts both
// behind a pseudo-terminal with socat). Everything runs on one thread: a reader thread only
// hands the chunks it reads to the loop in Run, and timed work is queued with After.

using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading;

namespace JetStream.Controller
{
    internal sealed class Link
    {
        private readonly Stream input;
        private readonly Stream output;
        private readonly Log log;
        private readonly BlockingCollection<byte[]> inbox = new BlockingCollection<byte[]>();
        private readonly List<KeyValuePair<DateTime, Action>> timed = new List<KeyValuePair<DateTime, Action>>();

        public Link(Stream input, Stream output, Log log)
        {
            this.input = input;
            this.output = output;
            this.log = log;
        }

        /// <summary>Writes one frame in one write, as the gateway does.</summary>
        public void Send(byte[] frame)
        {
            output.Write(frame, 0, frame.Length);
            output.Flush();
            log.Bytes(">>", frame, frame.Length);
        }

        public void Send(string text)
        {
            Send(Bytes(text));
        }

        /// <summary>Runs the action on the loop's thread after the given time.</summary>
        public void After(int milliseconds, Action action)
        {
            DateTime due = DateTime.UtcNow.AddMilliseconds(milliseconds);
            int i = timed.Count;
            while (i > 0 && timed[i - 1].Key > due)
                i--;
            timed.Insert(i, new KeyValuePair<DateTime, Action>(due, action));
        }

        /// <summary>Serves the gateway until standard input ends.</summary>
        public void Run(Gateway gateway)
        {
            var reader = new Thread(ReadInput) { IsBackground = true, Name = "input" };
            reader.Start();
            while (true)
            {
                while (timed.Count > 0 && timed[0].Key <= DateTime.UtcNow)
                {
                    Action action = timed[0].Value;
                    timed.RemoveAt(0);
                    action();
                }
                gateway.Tick();
                byte[] chunk;
                if (inbox.TryTake(out chunk, 10))
                {
                    if (chunk.Length == 0)
                        break;
                    log.Bytes("<<", chunk, chunk.Length);
                    gateway.Receive(chunk);
                }
            }
            log.Line("input closed, stopping");
        }

        private void ReadInput()
        {
            var buffer = new byte[4096];
            try
            {
                int n;
                while ((n = input.Read(buffer, 0, buffer.Length)) > 0)
                {
                    var chunk = new byte[n];
                    Array.Copy(buffer, chunk, n);
                    inbox.Add(chunk);
                }
            }
            catch (IOException)
            {
            }
            inbox.Add(new byte[0]);
        }

        /// <summary>One byte per character, as the program's ConvToByte and Chr do.</summary>
        public static byte[] Bytes(string text)
        {
            var bytes = new byte[text.Length];
            for (int i = 0; i < text.Length; i++)
                bytes[i] = (byte)text[i];
            return bytes;
        }

        public static string Text(byte[] bytes, int start, int count)
        {
            var text = new StringBuilder(count);
            for (int i = start; i < start + count; i++)
                text.Append((char)bytes[i]);
            return text.ToString();
        }
    }

    /// <summary>Log of what the stand-in receives and sends, to standard error or a file.</summary>
    internal sealed class Log
    {
        private readonly TextWriter writer;

        public Log(string path)
        {
            writer = path == null ? Console.Error : new StreamWriter(path, true, Encoding.ASCII) { AutoFlush = true };
        }

        public void Line(string text)
        {
            lock (writer)
            {
                writer.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") + " " + text);
                writer.Flush();
            }
        }

        /// <summary>Shows the bytes as text, with control and other bytes as \r, \n or \xNN.</summary>
        public void Bytes(string direction, byte[] bytes, int count)
        {
            var text = new StringBuilder();
            for (int i = 0; i < count; i++)
            {
                byte b = bytes[i];
                if (b == 13) text.Append("\\r");
                else if (b == 10) text.Append("\\n");
                else if (b == (byte)'\\') text.Append("\\\\");
                else if (b >= 32 && b < 127) text.Append((char)b);
                else text.Append("\\x").Append(b.ToString("X2"));
            }
            Line(direction + " " + text);
        }
    }
}

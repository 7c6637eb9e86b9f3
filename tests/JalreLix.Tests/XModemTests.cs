/*
 * Runs the XModem sender against a receiver that lives inside the test, with no real line. Start
 * writes a file whose bytes count up from 0 and starts a transfer over that receiver. Each test
 * then queues answer bytes and pumps them one at a time through Answer, which raises DataReceived.
 * Finally it checks the packets recorded in Sent and the names the transfer's handlers added to
 * events. xUnit builds a new instance for every test, so file, line and events start fresh each
 * time, and Dispose deletes the temporary file.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using JalreLix.Communications;
using JalreLix.Communications.FileTransfer;
using Xunit;

public class XModemTests : IDisposable
{
    /// <summary>
    /// XModem control bytes; the 'C' queued first in each test is the receiver's request for
    /// CRC-checked blocks.
    /// </summary>
    const byte SOH = 0x01, EOT = 0x04, ACK = 0x06, NAK = 0x15, CAN = 0x18;

    /// <summary>
    /// The far end of the line inside the test: it checks each packet an XModem sends it, and
    /// answers through DataReceived with whatever the test lines up.
    /// </summary>
    class Receiver : IXModemConnection
    {
        /// <summary>
        /// Every payload the sender writes is appended in order, so tests pick out packets by their
        /// position.
        /// </summary>
        public readonly List<byte[]> Sent = new List<byte[]>();
        public readonly Queue<byte> Answers = new Queue<byte>();
        /// <summary>
        /// The sender sets Mode; the first test expects it back at Normal once the transfer
        /// completes.
        /// </summary>
        public Mode Mode { get; set; }
        public XModem XModem { get; set; }
        public string Name { get { return "test"; } }
        public event StringReceivedHandler DataReceived;
        public event StringSentHandler DataSent;
        public event ErrorReceiveHandler Error;
        public event PropertyChangedEventHandler PropertyChanged;
        public void Open() { }
        public void Close() { }
        public void SendCommand(string data) { SendCommand(System.Text.Encoding.ASCII.GetBytes(data)); }
        public void SendCommand(byte[] data) { Sent.Add(data); }
        public void StartTransfer(string fileName, double timeOutseconds, EventHandler CompleteHandler, ProgressEventHandler ProgressHandler, EventHandler CanceledHandler, XModem.FailedHandler FailedHandler) { }
        public void StopTransfer() { }

        /// <summary>Hands the receiver's next answer to the sender; false when none is left.</summary>
        public bool Answer()
        {
            if (Answers.Count == 0) return false;
            // The event is raised on the test thread, so the whole exchange runs without threads
            // or timeouts.
            DataReceived(this, new DataSent_or_ReceivedEventArgs(new[] { Answers.Dequeue() }, DateTime.Now));
            return true;
        }
    }

    readonly string file = Path.GetTempFileName();
    readonly Receiver line = new Receiver();
    readonly List<string> events = new List<string>();

    XModem Start(int size)
    {
        // The cast wraps, so a 300-byte file holds 0 to 255 and then 0 to 43.
        File.WriteAllBytes(file, Enumerable.Range(0, size).Select(i => (byte)i).ToArray());
        var xmodem = new XModem(file, line, -1,
            (s, e) => events.Add("complete"), (s, e) => events.Add("canceled"), null,
            (s, e) => events.Add("failed " + e.Reason));
        xmodem.StartTransfer();
        return xmodem;
    }

    public void Dispose() { File.Delete(file); }

    [Fact]
    public void SendsTheFileAsNumberedPaddedCrcBlocksThenEot()
    {
        var xmodem = Start(300);
        line.Answers.Enqueue((byte)'C');
        // 300 bytes need three 128-byte blocks, one ACK each, plus a fourth ACK for the EOT.
        for (int i = 0; i < 4; i++) line.Answers.Enqueue(ACK);
        while (line.Answer()) { }

        Assert.Equal(new[] { "complete" }, events);
        Assert.Equal(4, line.Sent.Count);
        for (int n = 1; n <= 3; n++)
        {
            byte[] packet = line.Sent[n - 1];
            // 133 bytes are SOH, the block number, its complement, 128 data bytes and a two-byte
            // CRC.
            Assert.Equal(133, packet.Length);
            Assert.Equal(new byte[] { SOH, (byte)n, (byte)(255 - n) }, packet.Take(3));
        }
        // CRC-16/XMODEM of the first block's data, the bytes 0 to 127.
        Assert.Equal(new byte[] { 0xE8, 0x0A }, line.Sent[0].Skip(131));
        byte[] data = line.Sent.Take(3).SelectMany(p => p.Skip(3).Take(128)).ToArray();
        Assert.Equal(File.ReadAllBytes(file), data.Take(300));
        // The three blocks carry 384 data bytes, so the last 84 must all be the 0x1A pad.
        Assert.All(data.Skip(300), b => Assert.Equal(0x1A, b));
        Assert.Equal(new[] { EOT }, line.Sent[3]);
        Assert.False(xmodem.InProgress);
        Assert.Equal(Mode.Normal, line.Mode);
    }

    [Fact]
    public void ANakResendsTheSameBlock()
    {
        Start(200);
        line.Answers.Enqueue((byte)'C');
        line.Answers.Enqueue(NAK);
        while (line.Answer()) { }

        Assert.Equal(2, line.Sent.Count);
        // With no answer after the NAK, the transfer stays open and no handler fires.
        Assert.Equal(line.Sent[0], line.Sent[1]);
        Assert.Equal(1, line.Sent[1][1]);
        Assert.Empty(events);
    }

    [Fact]
    public void ANakedEotIsSentAgainAndItsAckCompletes()
    {
        Start(100);
        line.Answers.Enqueue((byte)'C');
        line.Answers.Enqueue(ACK);
        line.Answers.Enqueue(NAK);
        line.Answers.Enqueue(ACK);
        while (line.Answer()) { }

        Assert.Equal(3, line.Sent.Count);
        Assert.Equal(new[] { EOT }, line.Sent[1]);
        Assert.Equal(new[] { EOT }, line.Sent[2]);
        Assert.Equal(new[] { "complete" }, events);
    }

    [Fact]
    public void TwelveNaksInARowFailTheTransfer()
    {
        Start(200);
        line.Answers.Enqueue((byte)'C');
        // The first ten NAKs are tolerated; a later one ends the transfer with the failure reason
        // checked below.
        for (int i = 0; i < 12; i++) line.Answers.Enqueue(NAK);
        while (line.Answer()) { }

        Assert.Equal(new[] { "failed Received_More_than_10_NAKS_in_a_row" }, events);
    }

    [Fact]
    public void ACanFromTheReceiverAbortsTheTransfer()
    {
        var xmodem = Start(200);
        line.Answers.Enqueue((byte)'C');
        line.Answers.Enqueue(ACK);
        line.Answers.Enqueue(CAN);
        while (line.Answer()) { }

        Assert.Equal(new[] { "failed Receiver_ABORTED" }, events);
        // Block 1 is ACKed and block 2 sent; the CAN in answer to block 2 stops the transfer
        // before anything more goes out.
        Assert.Equal(2, line.Sent.Count);
        Assert.False(xmodem.InProgress);
    }

    [Fact]
    public void CancellingSendsThreeCans()
    {
        var xmodem = Start(200);
        line.Answers.Enqueue((byte)'C');
        while (line.Answer()) { }
        // Only block 1 has gone out when the transfer is cancelled.
        xmodem.CancelTransfer();

        Assert.Equal(new[] { "canceled" }, events);
        Assert.Equal(new[] { CAN, CAN, CAN }, line.Sent.Last());
    }
}

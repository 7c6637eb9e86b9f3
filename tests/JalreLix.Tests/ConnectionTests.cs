using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using JalreLix.Communications;
using JalreLix.Communications.Serial;
using JalreLix.Communications.TCP;
using Xunit;

/// <summary>
/// 001's serial and TCP connections against a far end on this machine that answers each line
/// with "reply " and the line: a pseudo-terminal made by socat (under Mono the run needs
/// LD_PRELOAD of the gateway stand-in's modem-line library, as .ci/test sets) and a TcpListener.
/// </summary>
public class ConnectionTests
{
    /// <summary>Sends "hello\n" and returns what DataReceived brings within 5 s.</summary>
    static string Exchange(IConnection connection)
    {
        var received = new StringBuilder();
        var replied = new ManualResetEvent(false);
        connection.DataReceived += (s, e) =>
        {
            lock (received)
            {
                received.Append(Encoding.UTF8.GetString(e.DataChars));
                if (received.ToString().EndsWith("\n")) replied.Set();
            }
        };
        connection.SendCommand("hello\n");
        replied.WaitOne(5000);
        lock (received) return received.ToString();
    }

    [Fact]
    public void SerialConnectionSendsACommandAndReadsTheReply()
    {
        string folder = Path.Combine(Path.GetTempPath(), "jalrelix-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        var far = Process.Start(new ProcessStartInfo("socat", "pty,raw,echo=0,link=" + folder + "/tty \"SYSTEM:while read l; do echo reply $l; done\"") { UseShellExecute = false });
        try
        {
            for (int i = 0; i < 50 && !File.Exists(folder + "/tty"); i++) Thread.Sleep(100);
            var serial = new SerialConnection(folder + "/tty", 115200);
            Assert.Equal("reply hello\n", Exchange(serial));
            serial.Dispose();
        }
        finally
        {
            far.Kill();
            far.WaitForExit();
            Directory.Delete(folder, true);
        }
    }

    [Fact]
    public void TCPConnectionSendsALineAndReadsTheReply()
    {
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        new Thread(() =>
        {
            try
            {
                using (var far = listener.AcceptTcpClient())
                {
                    var reader = new StreamReader(far.GetStream());
                    // The reply carries a byte above 0x7F, and the far end closes once it is sent.
                    new StreamWriter(far.GetStream()) { AutoFlush = true }.Write("reply " + reader.ReadLine() + " \u00b0\n");
                }
            }
            catch (Exception)
            {
            }
        }) { IsBackground = true }.Start();
        var tcp = new TCPConnection("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port);
        var all = new MemoryStream();
        tcp.DataReceived += (s, e) => { lock (all) all.Write(e.DataChars, 0, e.DataChars.Length); };
        Assert.Equal("reply hello \u00b0\n", Exchange(tcp));
        // The far end's close brings nothing more.
        Thread.Sleep(500);
        lock (all) Assert.Equal("reply hello \u00b0\n", Encoding.UTF8.GetString(all.ToArray()));
        tcp.Close();
        listener.Stop();
    }
}

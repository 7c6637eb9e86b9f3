// A plain stand-in for the receiving side of the gateway's bootloader (and of a device's): an
// XModem-CRC receiver. It asks for CRC mode with 'C', checks each block's number, its
// complement and its CRC-16, answers ACK or NAK, gives up after ten errors in a row (CAN CAN),
// and ends on EOT, which it acknowledges.

using System;
using System.IO;

namespace JetStream.Controller
{
    internal sealed class XModemReceiver
    {
        private const byte Soh = 0x01, Eot = 0x04, AckByte = 0x06, NakByte = 0x15, Can = 0x18, CrcRequest = 0x43;
        private const int MaxErrors = 10;
        private const int MaxStartRequests = 20;

        private enum State { Starting, BetweenBlocks, InBlock, Done }

        private readonly Link link;
        private readonly Log log;
        private State state = State.Starting;
        private DateTime deadline = DateTime.UtcNow.AddMilliseconds(300);
        private int startRequests;
        private int expected = 1;
        private int errors;
        private int cancels;
        private byte[] block;
        private int have;

        public readonly MemoryStream Image = new MemoryStream();
        public int Blocks;
        public bool Succeeded;

        public XModemReceiver(Link link, Log log)
        {
            this.link = link;
            this.log = log;
        }

        public bool Active { get { return state != State.Done; } }

        /// <summary>Takes bytes from the offset on; returns how many it used (it stops after EOT).</summary>
        public int Feed(byte[] data, int offset)
        {
            int i = offset;
            while (i < data.Length && Active)
                Take(data[i++]);
            return i - offset;
        }

        /// <summary>Timeouts: 'C' again every 3 s until a block comes, NAK after a silence.</summary>
        public void Tick()
        {
            if (!Active || DateTime.UtcNow < deadline)
                return;
            if (state == State.Starting)
            {
                if (startRequests++ >= MaxStartRequests)
                {
                    log.Line("XModem: no sender");
                    state = State.Done;
                    return;
                }
                link.Send(new[] { CrcRequest });
                deadline = DateTime.UtcNow.AddSeconds(3);
            }
            else
            {
                Error(state == State.InBlock ? "block cut short" : "no block");
            }
        }

        private void Take(byte b)
        {
            if (state == State.InBlock)
            {
                block[have++] = b;
                deadline = DateTime.UtcNow.AddSeconds(1);
                if (have == block.Length)
                    CheckBlock();
                return;
            }
            if (b == Soh)
            {
                block = new byte[128 + 4];
                have = 0;
                state = State.InBlock;
                deadline = DateTime.UtcNow.AddSeconds(1);
                cancels = 0;
            }
            else if (b == Eot && state == State.BetweenBlocks)
            {
                link.Send(new[] { AckByte });
                log.Line("XModem: EOT, transfer complete");
                Succeeded = true;
                state = State.Done;
            }
            else if (b == Can && ++cancels >= 2)
            {
                log.Line("XModem: cancelled by the sender");
                state = State.Done;
            }
        }

        private void CheckBlock()
        {
            int size = block.Length - 4;
            int number = block[0];
            int crc = 0;
            for (int i = 2; i < size + 2; i++)
                crc = Crc16Step(crc, block[i]);
            int sent = (block[size + 2] << 8) | block[size + 3];
            if ((number + block[1]) != 255)
            {
                Error("block number and its complement disagree");
            }
            else if (crc != sent)
            {
                Error(string.Format("block {0}: CRC {1:X4}, expected {2:X4}", number, sent, crc));
            }
            else if (number == (expected & 0xFF))
            {
                Image.Write(block, 2, size);
                Blocks++;
                expected++;
                errors = 0;
                state = State.BetweenBlocks;
                deadline = DateTime.UtcNow.AddSeconds(10);
                link.Send(new[] { AckByte });
            }
            else if (number == ((expected - 1) & 0xFF))
            {
                log.Line("XModem: block " + number + " again, already taken");
                state = State.BetweenBlocks;
                deadline = DateTime.UtcNow.AddSeconds(10);
                link.Send(new[] { AckByte });
            }
            else
            {
                Error("block " + number + " out of sequence, expected " + (expected & 0xFF));
            }
        }

        private void Error(string reason)
        {
            log.Line("XModem: " + reason);
            state = State.BetweenBlocks;
            deadline = DateTime.UtcNow.AddSeconds(10);
            if (++errors >= MaxErrors)
            {
                log.Line("XModem: too many errors, cancelling");
                link.Send(new[] { Can, Can });
                state = State.Done;
                return;
            }
            link.Send(new[] { NakByte });
        }

        /// <summary>CRC-16 as XModem uses it (polynomial 0x1021, start 0), one byte at a time.</summary>
        public static int Crc16Step(int crc, byte b)
        {
            crc ^= b << 8;
            for (int bit = 0; bit < 8; bit++)
                crc = (crc & 0x8000) != 0 ? ((crc << 1) ^ 0x1021) & 0xFFFF : (crc << 1) & 0xFFFF;
            return crc;
        }
    }
}

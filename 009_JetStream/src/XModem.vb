Imports System.IO.Ports

Namespace Global.xmodem

    ''' <summary>
    ''' Synchronous XMODEM sender that the parser uses to upload a firmware file over the gateway's
    ''' own serial port once the bootloader says "begin upload". It waits for the receiver to ask
    ''' for the file ("C" asks for 16-bit CRC blocks, NAK for checksum blocks), sends 128-byte
    ''' blocks padded with Ctrl-Z, resends a block the receiver refuses, and ends with EOT.
    ''' </summary>
    Public Class XModem
        Private Const SOH As Byte = &H1
        Private Const EOT As Byte = &H4
        Private Const ACK As Byte = &H6
        Private Const NAK As Byte = &H15
        Private Const CAN As Byte = &H18
        Private Const CTRLZ As Byte = &H1A
        Private Const BlockSize As Integer = 128
        Private Const MaxRetries As Integer = 25

        Private port As SerialPort

        Public Sub New(ByVal port As SerialPort)
            Me.port = port
        End Sub

        ''' <summary>
        ''' Sends the first srcsz bytes of src. Returns the number of bytes sent, or -1 when the
        ''' receiver cancelled, -2 when it never asked for the file, -4 when a block was refused
        ''' too often and -5 when the end of the transfer was not acknowledged.
        ''' </summary>
        Public Function XmodemTransmit(ByVal src() As Byte, ByVal srcsz As Integer) As Integer
            Dim useCrc As Boolean
            Dim c As Integer
            Dim retry As Integer
            Dim sent As Integer = 0
            Dim blockno As Integer = 1

            For retry = 1 To 16
                c = ReadByte(1000)
                If c = AscW("C"c) Then
                    useCrc = True
                    Exit For
                ElseIf c = NAK Then
                    useCrc = False
                    Exit For
                ElseIf c = CAN Then
                    If ReadByte(1000) = CAN Then
                        WriteByte(ACK)
                        Return -1
                    End If
                End If
            Next
            If retry > 16 Then
                Cancel()
                Return Finished(-2)
            End If

            Dim totalblocks As Integer = (srcsz + BlockSize - 1) \ BlockSize
            Dim totalretries As Integer = 0
            Show(Sub(frm As JetStream.XmodemFrm)
                     frm.StartTimer()
                     frm.UpdateStatus("Transferring")
                 End Sub)
            While sent < srcsz
                Dim packet() As Byte = MakeBlock(src, sent, srcsz, blockno, useCrc)
                For retry = 0 To MaxRetries
                    If retry > 0 Then
                        totalretries += 1
                        Show(Sub(frm As JetStream.XmodemFrm) frm.UpdateRetries(retry, totalretries))
                    End If
                    port.Write(packet, 0, packet.Length)
                    c = ReadByte(10000)
                    If c = ACK Then Exit For
                    If c = CAN AndAlso ReadByte(1000) = CAN Then
                        WriteByte(ACK)
                        Return Finished(-1)
                    End If
                Next
                If retry > MaxRetries Then
                    Cancel()
                    Return Finished(-4)
                End If
                sent += BlockSize
                blockno = (blockno + 1) Mod 256
                Show(Sub(frm As JetStream.XmodemFrm) frm.UpdateProgress(sent \ BlockSize, totalblocks))
            End While

            For retry = 0 To 10
                WriteByte(EOT)
                If ReadByte(2000) = ACK Then Return Finished(srcsz)
            Next
            Return Finished(-5)
        End Function

        ''' <summary>Ends the transfer form's display: the result, the timer stopped, its buttons back.</summary>
        Private Shared Function Finished(ByVal result As Integer) As Integer
            Show(Sub(frm As JetStream.XmodemFrm)
                     frm.UpdateStatus(If(result >= 0, "Transfer complete", "Transfer Failed"))
                     frm.StopTimer()
                 End Sub)
            Return result
        End Function

        ''' <summary>
        ''' Shows the transfer on the firmware update form (XmodemFrm), which marshals the calls to
        ''' its own thread; a form that has been closed is left alone, as the parser does.
        ''' </summary>
        Private Shared Sub Show(ByVal update As Action(Of JetStream.XmodemFrm))
            Try
                update(JetStream.GlobalData.xmodemform)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>SOH, block number and its complement, 128 data bytes, then CRC or checksum.</summary>
        Private Shared Function MakeBlock(ByVal src() As Byte, ByVal offset As Integer, ByVal srcsz As Integer, ByVal blockno As Integer, ByVal useCrc As Boolean) As Byte()
            Dim packet(BlockSize + 3 + If(useCrc, 2, 1) - 1) As Byte
            Dim i As Integer
            Dim sum As Integer = 0
            packet(0) = SOH
            packet(1) = CByte(blockno)
            packet(2) = CByte(255 - blockno)
            For i = 0 To BlockSize - 1
                If offset + i < srcsz Then
                    packet(3 + i) = src(offset + i)
                Else
                    packet(3 + i) = CTRLZ
                End If
                sum = (sum + packet(3 + i)) And &HFF
            Next
            If useCrc Then
                Dim crc As Integer = Crc16(packet, 3, BlockSize)
                packet(3 + BlockSize) = CByte(crc >> 8)
                packet(4 + BlockSize) = CByte(crc And &HFF)
            Else
                packet(3 + BlockSize) = CByte(sum)
            End If
            Return packet
        End Function

        ''' <summary>CRC-16 with polynomial &amp;H1021 and start value 0, as XMODEM-CRC uses.</summary>
        Private Shared Function Crc16(ByVal data() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Dim crc As Integer = 0
            Dim i, b As Integer
            For i = offset To offset + count - 1
                crc = crc Xor (CInt(data(i)) << 8)
                For b = 1 To 8
                    If (crc And &H8000) <> 0 Then
                        crc = ((crc << 1) Xor &H1021) And &HFFFF
                    Else
                        crc = (crc << 1) And &HFFFF
                    End If
                Next
            Next
            Return crc
        End Function

        ''' <summary>One byte from the port, or -1 when none comes within timeout milliseconds.</summary>
        Private Function ReadByte(ByVal timeout As Integer) As Integer
            Dim oldtimeout As Integer = port.ReadTimeout
            Try
                port.ReadTimeout = timeout
                Return port.ReadByte()
            Catch ex As TimeoutException
                Return -1
            Finally
                port.ReadTimeout = oldtimeout
            End Try
        End Function

        Private Sub WriteByte(ByVal value As Byte)
            port.Write(New Byte() {value}, 0, 1)
        End Sub

        Private Sub Cancel()
            port.Write(New Byte() {CAN, CAN, CAN}, 0, 3)
        End Sub
    End Class

End Namespace

Imports System.IO.Ports

Namespace Global.xmodem

    ''' <summary>
    ''' Synchronous XMODEM sender that the parser uses to upload a firmware file over the gateway's
    ''' own serial port once the bootloader says "begin upload". It waits for the receiver to ask
    ''' for the file with "C" (16-bit CRC blocks), sends 128-byte blocks padded with Ctrl-Z (001's
    ''' Block), resends a block the receiver refuses, and ends with EOT.
    ''' </summary>
    Public Class XModem
        Private Const EOT As Byte = &H4
        Private Const ACK As Byte = &H6
        Private Const CAN As Byte = &H18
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
            Dim c As Integer
            Dim retry As Integer
            Dim sent As Integer = 0

            For retry = 1 To 16
                c = ReadByte(1000)
                If c = AscW("C"c) Then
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
            Try
                JetStream.GlobalData.xmodemform.StartTimer()
                JetStream.GlobalData.xmodemform.UpdateStatus("Transferring")
            Catch ex As Exception
            End Try
            While sent < srcsz
                Dim packet() As Byte = MakeBlock(src, sent, srcsz)
                For retry = 0 To MaxRetries
                    If retry > 0 Then
                        totalretries += 1
                        Try
                            JetStream.GlobalData.xmodemform.UpdateRetries(retry, totalretries)
                        Catch ex As Exception
                        End Try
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
                Try
                    JetStream.GlobalData.xmodemform.UpdateProgress(sent \ BlockSize, totalblocks)
                Catch ex As Exception
                End Try
            End While

            For retry = 0 To 10
                WriteByte(EOT)
                If ReadByte(2000) = ACK Then Return Finished(srcsz)
            Next
            Return Finished(-5)
        End Function

        ''' <summary>
        ''' Ends the transfer form's display: the result, the timer stopped, its buttons back. A form
        ''' that has been closed is left alone, as the parser does.
        ''' </summary>
        Private Shared Function Finished(ByVal result As Integer) As Integer
            Try
                If result >= 0 Then
                    JetStream.GlobalData.xmodemform.UpdateStatus("Transfer complete")
                Else
                    JetStream.GlobalData.xmodemform.UpdateStatus("Transfer Failed")
                End If
                JetStream.GlobalData.xmodemform.StopTimer()
            Catch ex As Exception
            End Try
            Return result
        End Function

        ''' <summary>The block at offset: SOH, number, complement, the data padded with Ctrl-Z, CRC-16.</summary>
        Private Shared Function MakeBlock(ByVal src() As Byte, ByVal offset As Integer, ByVal srcsz As Integer) As Byte()
            Dim data(Math.Min(BlockSize, srcsz - offset) - 1) As Byte
            Array.Copy(src, offset, data, 0, data.Length)
            Return New JalreLix.Communications.FileTransfer.Block(data, offset \ BlockSize).BlockData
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

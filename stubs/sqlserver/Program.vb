' Stand-in for a SQL Server, which can't be had here: it answers only the login that
' System.Data.SqlClient sends (TDS PRELOGIN, then LOGIN7) and runs no queries.
' Usage: mono sqlserver.exe PORT   (listens on 127.0.0.1; prints "listening" once it does)
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program
    Private Const PreLogin As Byte = &H12
    Private Const Login7 As Byte = &H10
    Private Const TabularResult As Byte = &H4

    Sub Main(ByVal args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("listening")
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using client
            Try
                Dim stream As NetworkStream = client.GetStream()
                Do
                    Dim type As Byte
                    Dim body As Byte() = ReadMessage(stream, type)
                    If body Is Nothing Then Exit Do
                    Select Case type
                        Case PreLogin
                            ' VERSION and ENCRYPTION options, then the terminator; encryption not supported.
                            Send(stream, {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 0, 0, 0, 0, 0, 0, 2})
                        Case Login7
                            Send(stream, LoginReply(body))
                        Case Else
                            Exit Do
                    End Select
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    ''' <summary>Reads the packets of one message; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim body As New MemoryStream()
        Do
            Dim header As Byte() = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            Dim data As Byte() = ReadExactly(stream, length - 8)
            If data Is Nothing Then Return Nothing
            body.Write(data, 0, data.Length)
            ' Status bit 0 marks the last packet of the message.
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        End While
        Return buffer
    End Function

    Private Sub Send(ByVal stream As Stream, ByVal body As Byte())
        Dim length As Integer = body.Length + 8
        Dim header As Byte() = {TabularResult, 1, CByte(length \ 256), CByte(length Mod 256), 0, 0, 1, 0}
        stream.Write(header, 0, header.Length)
        stream.Write(body, 0, body.Length)
    End Sub

    ''' <summary>LOGINACK, an ENVCHANGE to the database the login asked for, and DONE.</summary>
    Private Function LoginReply(ByVal login As Byte()) As Byte()
        Dim version As UInteger = BitConverter.ToUInt32(login, 4)
        ' The database name: offset and length in characters at bytes 68 and 70, in UCS-2.
        Dim offset As Integer = BitConverter.ToUInt16(login, 68)
        Dim database As String = Encoding.Unicode.GetString(login, offset, BitConverter.ToUInt16(login, 70) * 2)

        Dim reply As New MemoryStream()
        Dim w As New BinaryWriter(reply)

        Dim program As Byte() = Encoding.Unicode.GetBytes("stand-in")
        w.Write(CByte(&HAD))
        w.Write(CUShort(1 + 4 + 1 + program.Length + 4))
        w.Write(CByte(1))
        ' LOGIN7 carries the version least significant byte first, LOGINACK most significant first.
        w.Write(BitConverter.GetBytes(version).Reverse().ToArray())
        w.Write(CByte(program.Length \ 2))
        w.Write(program)
        w.Write(New Byte() {1, 0, 0, 0})

        Dim name As Byte() = Encoding.Unicode.GetBytes(database)
        w.Write(CByte(&HE3))
        w.Write(CUShort(1 + 1 + name.Length + 1))
        w.Write(CByte(1))
        w.Write(CByte(name.Length \ 2))
        w.Write(name)
        w.Write(CByte(0))

        w.Write(CByte(&HFD))
        w.Write(CUShort(0))
        w.Write(CUShort(0))
        ' The row count is 8 bytes from TDS 7.2 on, 4 before.
        w.Write(New Byte(If(version >= &H72090002UI, 7, 3)) {})
        w.Flush()
        Return reply.ToArray()
    End Function
End Module

' Stand-in for the WSMBS Modbus master component, which no package registry serves. It speaks
' Modbus RTU (functions 3 and 16) on the port that PortName names, opened as a stream: a
' pseudo-terminal has no line settings, so BaudRate, Parity and StopBits are kept as set.
Imports System.IO
Imports System.Runtime.InteropServices

Public Enum Result
    NoError = 0
    PortError = 1
    CrcError = 301
    BadResponse = 302
    Timeout = 303
    ExceptionResponse = 304
End Enum

Public Enum Mode
    RTU
End Enum

Public Enum Parity
    Even
End Enum

Public Class WSMBSControl

    Public Mode As Mode
    Public PortName As String
    Public BaudRate As Integer
    Public StopBits As Integer
    Public Parity As Parity
    Public ResponseTimeout As Integer = 1000

    Private port As FileStream
    Private lastError As String = ""

    Private Structure PollFd
        Public fd As Integer
        Public events As Short
        Public revents As Short
    End Structure

    <DllImport("libc")>
    Private Shared Function poll(ByRef fds As PollFd, ByVal nfds As UInteger, ByVal timeout As Integer) As Integer
    End Function

    ' The licence check: this stand-in accepts no key.
    Public Function LicenseKey(ByVal key As String) As Boolean
        Return False
    End Function

    Public Function Open() As Result
        Try
            port = New FileStream(PortName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Catch ex As Exception
            Return Fail(Result.PortError, "Cannot open port " & PortName & ": " & ex.Message)
        End Try
        Return Result.NoError
    End Function

    Public Sub Close()
        If port IsNot Nothing Then port.Close()
        port = Nothing
    End Sub

    Public Sub Dispose()
        Close()
    End Sub

    Public Function GetLastErrorString() As String
        Return lastError
    End Function

    Public Function ReadHoldingRegisters(ByVal slave As Byte, ByVal address As UShort, ByVal quantity As Integer, ByVal registers() As Short) As Result
        Dim reply() As Byte = Nothing
        Dim res = Transact(Header(slave, 3, address, quantity).ToArray(), 5 + 2 * quantity, reply)
        If res = Result.NoError Then
            For n = 0 To quantity - 1
                registers(n) = BitConverter.ToInt16({reply(4 + 2 * n), reply(3 + 2 * n)}, 0)
            Next
        End If
        Return res
    End Function

    Public Function WriteMultipleRegisters(ByVal slave As Byte, ByVal address As UShort, ByVal quantity As Integer, ByVal registers() As Short) As Result
        Dim request = Header(slave, 16, address, quantity)
        request.Add(CByte(2 * quantity))
        For n = 0 To quantity - 1
            request.Add(CByte((registers(n) >> 8) And &HFF))
            request.Add(CByte(registers(n) And &HFF))
        Next
        Return Transact(request.ToArray(), 8, Nothing)
    End Function

    Private Function Header(ByVal slave As Byte, ByVal code As Byte, ByVal address As UShort, ByVal quantity As Integer) As List(Of Byte)
        Return New List(Of Byte) From {slave, code, CByte(address >> 8), CByte(address And &HFF), CByte(quantity >> 8), CByte(quantity And &HFF)}
    End Function

    ' Sends a request and reads its reply of the given length (5 bytes for an exception reply)
    ' within ResponseTimeout milliseconds.
    Private Function Transact(ByVal request() As Byte, ByVal length As Integer, ByRef reply() As Byte) As Result
        If port Is Nothing Then Return Fail(Result.PortError, "Port is not open")
        Dim frame = WithCrc(request)
        Try
            port.Write(frame, 0, frame.Length)
            port.Flush()
        Catch ex As IOException
            Return Fail(Result.PortError, "Cannot write to port " & PortName & ": " & ex.Message)
        End Try
        reply = New Byte(length - 1) {}
        Dim count = 0
        Dim deadline = Environment.TickCount + ResponseTimeout
        Do While count < length AndAlso Not (count >= 5 AndAlso (reply(1) And &H80) <> 0)
            Dim fd As New PollFd With {.fd = port.SafeFileHandle.DangerousGetHandle().ToInt32(), .events = 1}
            Dim wait = deadline - Environment.TickCount
            If wait <= 0 OrElse poll(fd, 1, wait) <= 0 Then
                Return Fail(Result.Timeout, "No reply from slave " & request(0) & " within " & ResponseTimeout & " ms")
            End If
            count += port.Read(reply, count, length - count)
        Loop
        If Not CrcMatches(reply, count) Then Return Fail(Result.CrcError, "CRC error in the reply from slave " & request(0))
        If reply(0) <> request(0) OrElse (reply(1) And &H7F) <> request(1) Then
            Return Fail(Result.BadResponse, "Unexpected reply to slave " & request(0))
        End If
        If (reply(1) And &H80) <> 0 Then
            Return Fail(Result.ExceptionResponse, "Slave " & request(0) & " answered exception code " & reply(2))
        End If
        Return Result.NoError
    End Function

    Private Function Fail(ByVal code As Result, ByVal text As String) As Result
        lastError = text
        Return code
    End Function

End Class

' Stand-in for the slave device (an EM_AWARE or WS&GM unit): serves Modbus RTU on standard input
' and output, functions 3 and 16 on its one configuration register, whose high byte is its slave
' address; silent for every other address. Arguments: the register's number (0 for EM_AWARE, 32
' for WS&GM) and its starting value, e.g. 32 &H73C for slave 7.
Imports System.IO

Module Device

    Sub Main(ByVal args() As String)
        Dim register = CInt(args(0))
        Dim value = CInt(args(1))
        Dim input = Console.OpenStandardInput()
        Dim output = Console.OpenStandardOutput()
        Dim frame(260) As Byte
        ' Both requests are at least 8 bytes long; a write says in byte 6 how many follow.
        Do While ReadBytes(input, frame, 0, 8)
            Dim length = If(frame(1) = 16, 9 + frame(6), 8)
            If Not ReadBytes(input, frame, 8, length - 8) Then Return
            If (frame(1) <> 3 AndAlso frame(1) <> 16) OrElse Not CrcMatches(frame, length) OrElse frame(0) <> value >> 8 Then Continue Do

            Dim reply() As Byte
            If (frame(2) * 256 + frame(3)) <> register OrElse (frame(4) * 256 + frame(5)) <> 1 Then
                reply = {frame(0), CByte(frame(1) Or &H80), 2}
            ElseIf frame(1) = 3 Then
                reply = {frame(0), 3, 2, CByte(value >> 8), CByte(value And &HFF)}
            Else
                value = frame(7) * 256 + frame(8)
                reply = {frame(0), 16, frame(2), frame(3), frame(4), frame(5)}
            End If
            reply = WithCrc(reply)
            output.Write(reply, 0, reply.Length)
            output.Flush()
        Loop
    End Sub

    Function ReadBytes(ByVal input As Stream, ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Boolean
        Do While count > 0
            Dim got = input.Read(buffer, offset, count)
            If got = 0 Then Return False
            offset += got
            count -= got
        Loop
        Return True
    End Function

End Module

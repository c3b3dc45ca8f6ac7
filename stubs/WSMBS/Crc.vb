' CRC-16 of Modbus RTU frames (polynomial &HA001, start &HFFFF); also compiled into the device stand-in.
Friend Module Crc

    Function Crc16(ByVal data() As Byte, ByVal count As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For n = 0 To count - 1
            crc = crc Xor data(n)
            For bit = 1 To 8
                crc = If((crc And 1) <> 0, (crc >> 1) Xor &HA001, crc >> 1)
            Next
        Next
        Return crc
    End Function

    ' True when the last two of count bytes hold the CRC of those before, low byte first.
    Function CrcMatches(ByVal frame() As Byte, ByVal count As Integer) As Boolean
        Dim crc = Crc16(frame, count - 2)
        Return frame(count - 2) = (crc And &HFF) AndAlso frame(count - 1) = (crc >> 8)
    End Function

    Function WithCrc(ByVal frame() As Byte) As Byte()
        Dim crc = Crc16(frame, frame.Length)
        Dim result(frame.Length + 1) As Byte
        frame.CopyTo(result, 0)
        result(frame.Length) = CByte(crc And &HFF)
        result(frame.Length + 1) = CByte(crc >> 8)
        Return result
    End Function

End Module

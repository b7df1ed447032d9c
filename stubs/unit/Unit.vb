' Stand-in for the speed-limiter unit, a device these machines lack. It holds the unit's data block,
' loaded from a hex text file (two hex digits a byte, separated by white space), and speaks the
' unit's serial protocol on standard input and output, which unit.sh joins to a serial line:
' "UNGO" + newline is answered with "lppp", "RX" + newline with the block in one write, and a
' 151-byte block from the program gives the unit its new block (the first 125 bytes), which is
' written back to the same file.
Module Unit

    Sub Main(args As String())
        Dim dataFile As String = args(0)
        Dim input As IO.Stream = Console.OpenStandardInput()
        Dim output As IO.Stream = Console.OpenStandardOutput()
        Dim received As New List(Of Byte)
        Dim buffer(255) As Byte
        Dim count As Integer

        Do
            count = input.Read(buffer, 0, buffer.Length)
            If count = 0 Then Exit Do
            received.AddRange(buffer.Take(count))

            Dim command As String = Text.Encoding.ASCII.GetString(received.ToArray())
            If command = "UNGO" & vbLf Then
                reply(output, Text.Encoding.ASCII.GetBytes("lppp"))
                received.Clear()
            ElseIf command = "RX" & vbLf Then
                reply(output, readBlock(dataFile))
                received.Clear()
            ElseIf received.Count >= 151 Then
                writeBlock(dataFile, received.GetRange(0, 125).ToArray())
                received.RemoveRange(0, 151)
            End If
        Loop
    End Sub

    Sub reply(output As IO.Stream, data As Byte())
        output.Write(data, 0, data.Length)
        output.Flush()
    End Sub

    Function readBlock(dataFile As String) As Byte()
        Dim digits As String() = IO.File.ReadAllText(dataFile).Split(New Char() {" "c, vbTab, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Return digits.Select(Function(pair) Convert.ToByte(pair, 16)).ToArray()
    End Function

    Sub writeBlock(dataFile As String, block As Byte())
        Dim lines As New Text.StringBuilder
        For i As Integer = 0 To block.Length - 1
            lines.Append(block(i).ToString("X2"))
            lines.Append(If(i Mod 16 = 15, vbLf, " "))
        Next
        IO.File.WriteAllText(dataFile, lines.ToString().TrimEnd() & vbLf)
    End Sub

End Module

' Stand-in for the text controller (FW300, FW303 and other types) on the far end of the serial
' line; not the device's firmware. It answers the frames that Serials sends, as worked out from
' Serials and its callers. Start: mono Controller.exe PORT [TYPE], TYPE FW300 if none.
Imports System.IO.Ports

Module Controller
    Private sp As SerialPort
    Private ControllerType As String
    ' FW300/FW303 keep each text by token and language; other types keep it in their EEPROM.
    Private Texte As New Dictionary(Of Integer, Byte())
    Private EEProm(65535) As Byte

    Sub Main(ByVal args As String())
        ControllerType = If(args.Length > 1, args(1), "FW300")
        sp = New SerialPort(args(0), 115200, Parity.None, 8, StopBits.One)
        sp.Open()
        Console.WriteLine("ready " & ControllerType)
        Do
            Answer(ReadFrame())
        Loop
    End Sub

    ' A frame with command 7 (SendText) is 21 bytes long, every other frame 7 bytes.
    Private Function ReadFrame() As Byte()
        Dim Frame(1) As Byte
        Fill(Frame, 0)
        ReDim Preserve Frame(If(Frame(1) = 7, 20, 6))
        Fill(Frame, 2)
        Return Frame
    End Function

    Private Sub Fill(ByVal Buf As Byte(), ByVal Pos As Integer)
        While Pos < Buf.Length
            Pos += sp.Read(Buf, Pos, Buf.Length - Pos)
        End While
    End Sub

    Private Function IsFW300() As Boolean
        Return ControllerType = "FW300" Or ControllerType = "FW303"
    End Function

    Private Function Checksum(ByVal Buf As Byte(), ByVal First As Integer, ByVal Last As Integer) As Byte
        Dim ChkSum As Byte = 0
        For i = First To Last
            ChkSum = ChkSum Xor Buf(i)
        Next
        Return ChkSum
    End Function

    Private Sub Answer(ByVal Frame As Byte())
        Dim Reply As Byte()
        Select Case Frame(1)
            Case 7      'Text schreiben: Adresse, 7, Token, Sprache, 16 Zeichen, Checksumme ab Byte 1
                If Checksum(Frame, 1, 19) <> Frame(20) Then
                    Reply = {1}         'CHKSUM_ERR
                Else
                    Dim Text(15) As Byte
                    Array.Copy(Frame, 4, Text, 0, 16)
                    If IsFW300() Then
                        Texte(Frame(2) * 256 + Frame(3)) = Text
                    Else
                        Array.Copy(Text, 0, EEProm, 1024 + 128 * Frame(2) + 16 * (Frame(3) - 2), 16)
                    End If
                    Reply = {0}
                End If
            Case 8
                If IsFW300() Then   'Text nach Token und Sprache, 21 Bytes mit Checksumme
                    Dim Text As Byte() = Nothing
                    If Not Texte.TryGetValue(Frame(2) * 256 + Frame(3), Text) Then Text = New Byte(15) {}
                    ReDim Reply(20)
                    Array.Copy(Frame, Reply, 4)
                    Array.Copy(Text, 0, Reply, 4, 16)
                    Reply(20) = Checksum(Reply, 0, 19)
                Else                'Byte 2 Bytes aus dem EEPROM ab Adresse Byte 3 (low), Byte 4 (high)
                    ReDim Reply(Frame(2) - 1)
                    Array.Copy(EEProm, Frame(3) + 256 * Frame(4), Reply, 0, Frame(2))
                End If
            Case &H63   'ECHOFRAME
                Reply = Frame
            Case Else   'Steuerungstyp: 16 Zeichen und deren XOR
                ReDim Reply(16)
                System.Text.Encoding.ASCII.GetBytes(ControllerType.PadRight(16).Substring(0, 16), 0, 16, Reply, 0)
                Reply(16) = Checksum(Reply, 0, 15)
        End Select
        sp.Write(Reply, 0, Reply.Length)
    End Sub
End Module

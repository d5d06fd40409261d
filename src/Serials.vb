Imports System.IO.Ports

Public Class Serials
    Public Structure ReadBuffer
        Public Adr As Byte
        Public Cmd As Byte
        Public ID As Byte
        Public ValL As Byte
        Public ValH As Byte
        Public ValU As Byte
    End Structure
    Private ReceiveBuffer As ReadBuffer
    Private MyControllerType As String
    Private MyReadString As String
    Private sp As New SerialPort
    Dim SendBuf(20) As Byte
    Dim RecBuf(20) As Byte
    Private Const ECHOFRAME As Integer = &H63
    Private Const FRAME_OK As Integer = &H0
    Private Const CHKSUM_ERR As Integer = &H1 ' chksum error
    Private Const FRAME_LEN_ERR As Integer = &H2 ' Frame length error
    Private Const FRAME_LEN_GT_BUFFER As Integer = &H3 ' Frame length greater than receive buffer
    Private Const LANGUAGE_ERR As Integer = &H4 ' Language not available

    Private Const ERR_CHECKSUM As Integer = -1
    Private Const ERR_TIMEOUT_EXCEPTION As Integer = -2
    Private Const ERR_TIMEOUT_ACK As Integer = -3
    Private Const ERR_FRAME_LENGHT As Integer = -4
    Private Const ERR_LANGUAGE As Integer = -5
    Private Const ERR_UNKNOWN_ACK As Integer = -6

    Public ReadOnly Property ControllerType() As String
        Get
            ControllerType = MyControllerType
        End Get
    End Property

    Public ReadOnly Property ReadString() As String
        Get
            ReadString = MyReadString
        End Get
    End Property


    Public Property PortName() As String
        Get
            PortName = sp.PortName
        End Get
        Set(ByVal value As String)
            If Not sp.IsOpen() Then
                sp.PortName = value
            Else
                sp.Close()
                sp.PortName = value
                sp.Open()       'Wenn geoeffnet muss neu geoeffnet werden
            End If
        End Set
    End Property


    Public Property Baud() As Integer
        Get
            Baud = sp.BaudRate
        End Get
        Set(ByVal value As Integer)
            sp.BaudRate = value
        End Set
    End Property

    Public Property Parity() As Parity
        Get
            Parity = sp.Parity
        End Get
        Set(ByVal value As Parity)
            sp.Parity = value
        End Set
    End Property
    Public Property StopBits() As StopBits
        Get
            StopBits = sp.StopBits
        End Get
        Set(ByVal value As StopBits)
            sp.StopBits = value
        End Set
    End Property
    Public Sub New()     'Keine Parameter- Einstellungen
        sp.PortName = "COM1"
        sp.BaudRate = 115200
        sp.Parity = IO.Ports.Parity.None
        sp.DataBits = 8
        sp.StopBits = IO.Ports.StopBits.One
    End Sub
    Public Sub New(ByVal PortName As String, ByVal Baudrate As Integer, ByVal Parity As Parity, ByVal Databits As Integer, ByVal Stopbits As StopBits)
        sp.PortName = PortName
        sp.BaudRate = Baudrate
        sp.Parity = Parity
        sp.DataBits = Databits
        sp.StopBits = Stopbits
    End Sub
    Public Function ShowPorts() As String()
        'Sehr dubios, liefert imemr alle Ports incl. USB
        Return (System.IO.Ports.SerialPort.GetPortNames())
    End Function

    ''' <summary>
    ''' Sends a 7-byte frame (address, command, ID, three value bytes, checksum) and reads a 7-byte
    ''' reply. Returns 0 on success or a negative ERR_ code. The port stays open on success and is
    ''' closed on any error, so the next call reopens it.
    ''' </summary>
    Public Function SendCommand(ByVal Adresse As Byte, ByVal Command As Byte, ByVal ParaID As Byte, ByVal Value_L As Byte, ByVal Value_H As Byte, ByVal Value_U As Byte, ByVal Ack As Boolean) As Integer
        'Function for sending commands with 3 bytes parameter to the Controller.
        Dim ChkSum As Byte
        Dim i As Integer

        Try
            sp.ReadTimeout = 200        'Read fuer 200ms abwarten, dann TimeOut Exception
            With sp
                If Not .IsOpen Then .Open()
                SendBuf(0) = Adresse      'Adresse
                SendBuf(1) = Command      'Command
                SendBuf(2) = ParaID       'ID
                SendBuf(3) = Value_L      'Low Byte des Wertes
                SendBuf(4) = Value_H      'High Byte des Wertes
                SendBuf(5) = Value_U      'unused
                ' The checksum is the XOR of bytes 0 to 5. For example, 01 10 05 34 12 00 gives
                ' 32, so the XOR of all seven bytes is 0.
                SendBuf(6) = (SendBuf(0) Xor SendBuf(1) Xor SendBuf(2) Xor SendBuf(3) Xor SendBuf(4) Xor SendBuf(5))
                ' Stale bytes are discarded first so they are not taken as this frame's reply.
                .DiscardInBuffer()
                .Write(SendBuf, 0, 7)
                i = 0
                While i < 7     'Read liefert, was schon da ist; bis alle 7 Bytes da sind
                    i += .Read(RecBuf, i, 7 - i) 'bei Kommsndos nicht warten auf Frage, sondern Antwort
                End While
            End With

            ' A reply is valid when the XOR over all 7 bytes, checksum included, is 0.
            ChkSum = 0
            For i = 0 To 6
                ChkSum = ChkSum Xor RecBuf(i)
            Next i
            If ChkSum = 0 Then
                With ReceiveBuffer
                    .Adr = RecBuf(0)
                    .Cmd = RecBuf(1)
                    .ID = RecBuf(2)
                    .ValL = RecBuf(3)
                    .ValH = RecBuf(4)
                    .ValU = RecBuf(5)
                End With

                Return (0)
            Else
                sp.Close()
                Return (ERR_CHECKSUM)    'checksumm error 
            End If

        Catch ex As TimeoutException
            sp.Close()
            Return (ERR_TIMEOUT_EXCEPTION)           'Timeout errror
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same frame as the 3-byte overload, but the value is split into bytes here.
    ''' </summary>
    Public Function SendCommand(ByVal Adresse As Byte, ByVal Command As Byte, ByVal ParaID As Byte, ByVal Value As Long, ByVal Ack As Boolean) As Integer
        'Function for sending commands with 16 bit Parameter to the Controller.
        Dim ChkSum As Byte
        Dim i As Integer

        Try
            sp.ReadTimeout = 200        'Read fuer 200ms abwarten, dann TimeOut Exception
            With sp
                If Not .IsOpen Then .Open()
                SendBuf(0) = Adresse      'Adresse
                SendBuf(1) = Command      'Command
                SendBuf(2) = ParaID       'ID
                ' For example, Value = &H12345 gives L = &H45, H = &H23 and U = &H01. Bits above
                ' 23 are dropped.
                SendBuf(3) = Value And &HFF 'Low Byte des Wertes
                SendBuf(4) = (Value And &HFF00) / 256 'High Byte des Wertes
                SendBuf(5) = (Value And &HFF0000) / 65536 'unused
                SendBuf(6) = (SendBuf(0) Xor SendBuf(1) Xor SendBuf(2) Xor SendBuf(3) Xor SendBuf(4) Xor SendBuf(5))
                .DiscardInBuffer()
                .Write(SendBuf, 0, 7)
                i = 0
                While i < 7     'Read liefert, was schon da ist; bis alle 7 Bytes da sind
                    i += .Read(RecBuf, i, 7 - i) 'bei Kommsndos nicht warten auf Frage, sondern Antwort
                End While
            End With


            ChkSum = 0
            For i = 0 To 6
                ChkSum = ChkSum Xor RecBuf(i)
            Next i
            If ChkSum = 0 Then
                With ReceiveBuffer
                    .Adr = RecBuf(0)
                    .Cmd = RecBuf(1)
                    .ID = RecBuf(2)
                    .ValL = RecBuf(3)
                    .ValH = RecBuf(4)
                    .ValU = RecBuf(5)
                End With
                Return (0)
            Else
                sp.Close()
                Return (ERR_CHECKSUM)    'checksumm error 
            End If
        Catch ex As TimeoutException
            sp.Close()
            Return (ERR_TIMEOUT_EXCEPTION)           'Timeout errror
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Sends a request frame and reads StrLength characters back. The first 16 of them are kept as
    ''' ControllerType. StrLength must be at most 21, the size of RecBuf. The port is closed on
    ''' every return path.
    ''' </summary>
    Public Function GetString(ByVal Adresse As Byte, ByVal Command As Byte, ByVal SubCommand As Byte, ByVal StrLength As Byte, ByVal ResponseTime As Integer, ByVal TstChkSum As Boolean) As Integer
        'Function for Reading ControllerType, FW Version
        Dim ChkSum As Byte
        Dim i, ret As Integer
        Dim start As Date
        Dim duration As TimeSpan
        Dim RecBuf(20) As Char
        Try
            ' ResponseTime only limits the Read below. The wait for data is the separate loop of
            ' about 20 ms.
            sp.ReadTimeout = ResponseTime        'Read fuer 200ms abwarten, dann TimeOut Exception
            With sp
                If Not .IsOpen Then .Open()
                SendBuf(0) = Adresse      'Adresse
                SendBuf(1) = Command      'Command
                SendBuf(2) = SubCommand      'Command
                SendBuf(3) = 0       'Dummy
                SendBuf(4) = 0      'Dummy Byte des Wertes
                SendBuf(5) = 0      'Dummy
                SendBuf(6) = (SendBuf(0) Xor SendBuf(1) Xor SendBuf(2) Xor SendBuf(3) Xor SendBuf(4) Xor SendBuf(5))
                .DiscardInBuffer()
                .DiscardOutBuffer()
                .Write(SendBuf, 0, 7)
                start = Now()
                Do
                    duration = Now - start
                Loop Until .BytesToRead > StrLength - 1 Or duration.Milliseconds > 20

                If duration.Milliseconds > 20 Then   'Timeout error
                    sp.Close()
                    Return (ERR_TIMEOUT_ACK)           'Timeout errror
                End If
                ' Latin-1 gives each byte the character of the same code, so bytes of &H80 and
                ' above, the checksum among them, keep their value.
                .Encoding = System.Text.Encoding.GetEncoding(28591)
                ret = .Read(RecBuf, 0, StrLength)
            End With

            ChkSum = 0
            ' With TstChkSum False, ChkSum stays 0 and the reply is always accepted.
            If TstChkSum Then
                For i = 0 To StrLength - 1
                    ChkSum = ChkSum Xor Convert.ToByte(RecBuf(i))
                Next i
            End If
            If ChkSum = 0 Then
                MyControllerType = Mid(New String(RecBuf), 1, 16)
                sp.Close()
                Return (0)
            Else
                sp.Close()
                Return (ERR_CHECKSUM)    'checksumm error 
            End If
        Catch ex As TimeoutException
            sp.Close()
            Return (ERR_TIMEOUT_EXCEPTION)           'Timeout errror
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Sends a 21-byte frame: address, command, token, language code, 16 text bytes at 4 to 19, and
    ''' the checksum at 20. The controller answers with a single ACK byte, where 0 means OK.
    ''' </summary>
    Public Function SendText(ByVal Adresse As Byte, ByVal Command As Byte, ByVal Token As Byte, ByVal Sprache As Byte, ByVal Text As String, ByVal ResponseTime As Integer, ByVal TstChkSum As Boolean) As Integer
        'Function for sending Texts to the Controller, always 16 chars.
        'With ControllerTest, max 6 Lines with max 16 chars per line can be sent.
        Dim trcstr As String
        Try
            Dim start As Date
            Dim duration As TimeSpan

            sp.ReadTimeout = ResponseTime        'Read fuer 200ms abwarten, dann TimeOut Exception
            With sp
                If Not .IsOpen Then .Open()
                SendBuf(0) = Adresse      'Adresse
                SendBuf(1) = Command      'Command
                SendBuf(2) = Token      'Index für den Token
                SendBuf(3) = Sprache      'Language code
                ' Text must be at most 16 characters. A 17th character lands on the checksum byte,
                ' and anything longer indexes past SendBuf and throws IndexOutOfRangeException.
                ' Any of the 16 text bytes that Text does not cover keep what an earlier call left
                ' in SendBuf, so Text should be padded to 16 characters.
                For i = 0 To Text.Length - 1
                    SendBuf(4 + i) = Asc(Text.Substring(i, 1))  'Den Textstring ins Sendebuffer eintragen
                Next

                SendBuf(20) = 0
                ' This checksum starts at byte 1, so the address byte is not included.
                For i = 1 To 19
                    SendBuf(20) = SendBuf(20) Xor SendBuf(i)
                Next

                trcstr = ""
                For i = 0 To 20
                    trcstr = trcstr & "  " & SendBuf(i)
                Next
                .DiscardInBuffer()
                .DiscardOutBuffer()

                .Write(SendBuf, 0, 21)
                start = Now()
                Do
                    duration = Now - start
                Loop Until .BytesToRead > 0 Or duration.Milliseconds > 20

                If .BytesToRead > 0 Then
                    .Read(RecBuf, 0, 1)         'Das Ack zur Sicht einlesen
                    ' The controller's positive ACK codes are mapped to the negative ERR_ codes
                    ' returned by this class.
                    If RecBuf(0) = FRAME_OK Then        'Dann alles OK
                    Else                         'Error Code abarbeiten
                        Select Case RecBuf(0)
                            Case CHKSUM_ERR
                                sp.Close()
                                Return (ERR_CHECKSUM)            'checksum error 
                            Case FRAME_LEN_ERR
                                sp.Close()
                                Return (ERR_FRAME_LENGHT)         'Lenght error
                            Case LANGUAGE_ERR
                                sp.Close()
                                Return (ERR_LANGUAGE)            'Language error
                            Case Else
                                sp.Close()
                                Return (ERR_UNKNOWN_ACK)        'Unknown error 
                        End Select

                    End If
                Else
                    sp.Close()                  ' timeout waitin for ACK
                    Return (ERR_TIMEOUT_ACK)           'Timeout errror
                End If
            End With
            Return (0)              'OK
        Catch ex As TimeoutException
            sp.Close()
            Return (ERR_TIMEOUT_EXCEPTION)           'Timeout errror
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Requests one text by token and language. The reply is 21 bytes, with the text at bytes 4 to
    ''' 19 and a checksum covering all 21 bytes. On success the text is in ReadString.
    ''' </summary>
    Public Function ReadText(ByVal Adresse As Byte, ByVal Command As Byte, ByVal Token As Byte, ByVal Sprache As Byte, ByVal ResponseTime As Integer) As Integer
        'Function for reading Texts from the Controller
        'Alwasy 16 chars.
        'With ControllerTest, max 6 lines with max 16 chars each can be read.
        Dim ByteArr(20) As Byte
        Dim ChkSum As Byte
        Dim i As Integer
        Try
            Dim start As Date
            Dim duration As TimeSpan
            sp.ReadTimeout = ResponseTime        'Read fuer 50ms abwarten, dann TimeOut Exception
            With sp
                If Not .IsOpen Then .Open()
                SendBuf(0) = Adresse      'Adresse
                SendBuf(1) = Command      'Command
                SendBuf(2) = Token      'Index für den Token
                SendBuf(3) = Sprache      'Language code
                SendBuf(4) = 0       'Dummy
                SendBuf(5) = 0      'Dummy
                SendBuf(6) = (SendBuf(0) Xor SendBuf(1) Xor SendBuf(2) Xor SendBuf(3) Xor SendBuf(4) Xor SendBuf(5))
                .DiscardInBuffer()
                .DiscardOutBuffer()
                .Write(SendBuf, 0, 7)

                MyReadString = ""
                start = Now()
                Do
                    duration = Now - start
                Loop Until .BytesToRead > 20 Or duration.Milliseconds > 20

                If .BytesToRead > 20 Then
                    .Read(ByteArr, 0, 21)         'Das Ack zur Sicht einlesen
                    ' The port is closed as soon as the frame is read, before the checksum is
                    ' checked.
                    .Close()
                    ChkSum = 0
                    For i = 0 To 20
                        ChkSum = ChkSum Xor ByteArr(i)
                    Next i

                    If ChkSum = 0 Then
                        ' Encoding.Default is the system ANSI code page. With a single-byte code
                        ' page, byte n maps to character n+1, so Mid(…, 5, 16) is bytes 4 to 19.
                        MyReadString = ByteArrayToTextString(ByteArr)       'Wandle zu string
                        MyReadString = Mid(MyReadString, 5, 16)            'keep only the strin itself
                        Return (0)
                    Else
                        Return (ERR_CHECKSUM)    'checksumm error 
                    End If

                ElseIf .BytesToRead = 1 Then
                    .Read(ByteArr, 0, 1)         'Das Ack einlesen
                    If ByteArr(0) = FRAME_OK Then        'Dann alles OK
                    Else
                        Select Case ByteArr(0)
                            Case CHKSUM_ERR
                                sp.Close()
                                Return (ERR_CHECKSUM)            'checksum error 
                            Case FRAME_LEN_ERR
                                sp.Close()
                                Return (ERR_FRAME_LENGHT)         'Lenght error
                            Case LANGUAGE_ERR
                                sp.Close()
                                Return (ERR_LANGUAGE)            'Language error
                            Case Else
                                sp.Close()
                                Return (ERR_UNKNOWN_ACK)        'Unknown error 
                        End Select

                    End If
                Else
                    sp.Close()                  ' timeout waitin for ACK
                    Return (ERR_TIMEOUT_ACK)           'Timeout errror
                End If
            End With
            Return (0)              'OK
        Catch ex As TimeoutException
            sp.Close()
            Return (ERR_TIMEOUT_EXCEPTION)           'Timeout errror
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Reads NumberOfBytes characters from controller memory starting at EEAdresse. The reply
    ''' carries no checksum, and the port stays open on success.
    ''' </summary>
    Public Function ReadText(ByVal Adresse As Byte, ByVal Command As Byte, ByVal NumberOfBytes As Byte, ByVal EEAdresse As Integer) As Integer
        'Function for reading Texts from the EEPROM of the Controller
        'we can read up to max 16 chars at one time.
        'The starting postion in the EE can be choosen with EEAdresse.
        Dim ByteArr(20) As Byte

        Try
            Dim start As Date
            Dim duration As TimeSpan
            sp.ReadTimeout = 50        'Read fuer 50ms abwarten, dann TimeOut Exception
            With sp
                If Not .IsOpen Then .Open()
                SendBuf(0) = Adresse      'Adresse
                SendBuf(1) = Command      'Command
                SendBuf(2) = NumberOfBytes      'Lenght of the string
                ' For example, EEAdresse = &H1234 is sent as low byte &H34 and high byte &H12.
                ' Only the lower 16 bits are used.
                SendBuf(3) = Convert.ToByte(EEAdresse And &HFF) 'Low Byte des Adresswertes
                SendBuf(4) = Convert.ToByte((EEAdresse And &HFF00) / 256) 'High Byte des Addresswertes
                SendBuf(5) = 0      'Dummy
                SendBuf(6) = (SendBuf(0) Xor SendBuf(1) Xor SendBuf(2) Xor SendBuf(3) Xor SendBuf(4) Xor SendBuf(5))
                .DiscardInBuffer()
                .DiscardOutBuffer()
                .Write(SendBuf, 0, 7)

                MyReadString = ""
                start = Now()
                Do
                    duration = Now - start
                Loop Until .BytesToRead > 15 Or duration.Milliseconds > 20

                MyReadString = ""
                If .BytesToRead > 15 Then
                    ' Only 16 of ByteArr's 21 bytes are filled. The other 5 stay 0 and become
                    ' trailing NUL characters, which Mid(…, 1, 16) cuts off.
                    .Read(ByteArr, 0, 16)         'Das Ack zur Sicht einlesen
                    MyReadString = ByteArrayToTextString(ByteArr)       'Wandle zu string
                    MyReadString = Mid(MyReadString, 1, 16)            'keep only the strin itself
                    Return (0)
                Else
                    sp.Close()
                    Return (ERR_TIMEOUT_ACK)           'Timeout errror
                End If


            End With
        Catch ex As TimeoutException
            sp.Close()
            Return (ERR_TIMEOUT_EXCEPTION)           'Timeout errror
        Finally
        End Try
    End Function

    ''' <summary>
    ''' These two helpers use Base64, not raw text. The TextString pair below converts with the ANSI
    ''' code page instead.
    ''' </summary>
    Public Function StringToByteArray(ByRef str As String) As Byte()
        Return System.Convert.FromBase64String(str)
    End Function
    Public Function ByteArrayToString(ByRef Barr As Byte()) As String
        Return System.Convert.ToBase64String(Barr)
    End Function
    Public Function TextStringToByteArray(ByRef str As String) As Byte()
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
        Return encoding.GetBytes(str)
    End Function
    Public Function ByteArrayToTextString(ByRef Barr As Byte()) As String
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
        Return encoding.GetString(Barr)
    End Function
End Class

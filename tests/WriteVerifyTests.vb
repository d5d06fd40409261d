Imports System.IO.Ports

''' <summary>
''' Runs Write &amp; Verify and the Serials class against the Controller program, or against a task
''' playing the far end of the line; the tests check what lands in its text store or EEPROM and how
''' Serials maps replies, error bytes and silence.
''' </summary>
Public Class WriteVerifyTests
    ' Runs Write & Verify on the file against a stand-in of its type, all languages selected;
    ' read back reads one text through the program's own Serials. With Pause, the run is stopped
    ' while the first text waits for its read back, then resumed.
    Private Shared Sub WriteAndVerify(ByVal Type As String, ByVal Path As String, ByVal ReadBack As Action(Of Serials), Optional ByVal Pause As Boolean = False)
        ' Line starts socat and, given Type, the Controller program, and waits for its ready line
        ' before the form opens.
        Using L As New Line(Type)
            WithOpenFile(Path, Sub(Main)
                Main.COM.PortName = L.Port
                Main.Btn_Select.PerformClick()
                If Pause Then
                    ' A Windows Forms timer ticks only while messages are pumped, so its click can
                    ' land only if the run pumps them while waiting; the first click below then
                    ' returns with the run stopped.
                    Dim Stopper As New Timer With {.Interval = 1}
                    AddHandler Stopper.Tick, Sub()
                                                 Stopper.Stop()
                                                 Main.Btn_Write.PerformClick()
                                             End Sub
                    Stopper.Start()
                    Main.Btn_Write.PerformClick()
                    Assert.Equal("stopped", Main.Btn_Write.Text)
                End If
                ' A second click resumes the run and returns once every token is done.
                Main.Btn_Write.PerformClick()
                Assert.Equal("Write&Verify", Main.Btn_Write.Text)
                Assert.Equal("3/3", Main.Lbl_IstSoll.Text)
                ' The read back uses the form's own Serials on the same port after the run.
                ReadBack(Main.COM)
            End Sub)
        End Using
    End Sub

    <Fact>
    Sub Fw300KeepsEveryTextByTokenAndLanguage()
        Dim Path = Csv("panel.csv",
            "FW300;;0;1;2;3",
            "Sprache;0;Deutsch;Österreich;Francais;Italiano",
            "T001;1;Grüße;Grüß Gott;Élevé à;Più",
            "T002;2;Tür zu;Tür zua;Porte fermée;Porta chiusa",
            "T003;3;Öl;Öl;Huile;Olio")
        ' Language 0 is never read. Some accented letters come back as the other codes the program
        ' writes for them, control codes among them, while Ö, É and ß come back unchanged.
        Dim Expected = {
            New String() {Nothing, "Gr" & ChrW(245) & "ß Gott", "Élev" & ChrW(6) & " " & ChrW(2), "Pi" & ChrW(249)},
            New String() {Nothing, "T" & ChrW(245) & "r zua", "Porte ferm" & ChrW(6) & "e", "Porta chiusa"},
            New String() {Nothing, "Öl", "Huile", "Olio"}}
        WriteAndVerify("FW300", Path, Sub(Com)
                                          For Token = 1 To 3
                                              For Language = 1 To 3
                                                  ' For command 8 the FW300 Controller answers with
                                                  ' the request's first four bytes, the 16 stored
                                                  ' characters, and the XOR of bytes 0 to 19.
                                                  Assert.Equal(0, Com.ReadText(0, 8, CByte(Token), CByte(Language), 50))
                                                  Assert.Equal(Expected(Token - 1)(Language).PadRight(16), Com.ReadString)
                                              Next
                                          Next
                                          ' Token 255, language 0 holds the file name without its
                                          ' extension, padded to 16 characters.
                                          Assert.Equal(0, Com.ReadText(0, 8, 255, 0, 50))
                                          Assert.Equal("panel           ", Com.ReadString)
                                      End Sub, Pause:=True)
    End Sub

    <Fact>
    Sub OtherTypesKeepTheTextsInEepromFromLanguageTwo()
        Dim Path = Csv("anlage7.csv",
            "FW200;;0;1;2;3;4",
            "Sprache;0;Deutsch;English;Francais;Italiano;Espanol",
            "T001;1;Grüße;Hello;Fenêtre à;Città;Año",
            "T002;2;Tür zu;Door closed;Porte fermée;Porta chiusa;Puerta cerrada",
            "T003;3;Öl;Oil;Huile;Olio;Aceite")
        ' Other types write from language 2 on, so only languages 2 to 4 are expected.
        Dim Expected = {
            New String() {"Fen" & ChrW(7) & "tre " & ChrW(2), "Citt" & ChrW(224), "A" & ChrW(7) & "o"},
            New String() {"Porte ferm" & ChrW(6) & "e", "Porta chiusa", "Puerta cerrada"},
            New String() {"Huile", "Olio", "Aceite"}}
        WriteAndVerify("FW200", Path, Sub(Com)
                                          For Token = 1 To 3
                                              For Language = 2 To 4
                                                  ' This overload asks for 16 bytes from an address
                                                  ' that the Controller takes as low byte, then high
                                                  ' byte; token 1, language 2 gives 1024 + 128 = 1152
                                                  ' = &H480, sent as &H80 and &H04.
                                                  Assert.Equal(0, Com.ReadText(0, 8, 16, 1024 + 128 * Token + 16 * (Language - 2)))
                                                  Assert.Equal(Expected(Token - 1)(Language - 2).PadRight(16), Com.ReadString)
                                              Next
                                          Next
                                          ' This is the Controller's slot for token 255, language
                                          ' 0: 16 * (0 - 2) = -32, so the address is 1024 + 32640
                                          ' - 32 = 33632.
                                          Assert.Equal(0, Com.ReadText(0, 8, 16, 1024 + 128 * 255 - 32))
                                          Assert.Equal("anlage7         ", Com.ReadString)
                                      End Sub)
    End Sub

    <Fact>
    Sub GetStringReadsTheControllerTypeAndSendCommandGetsItsEcho()
        Using L As New Line("FW303")
            Dim Com As New Serials(L.Port, 115200, Parity.None, 8, StopBits.One)
            ' Command 9 falls into the Controller's type answer of 16 characters plus their XOR,
            ' which is the 17 bytes asked for.
            Assert.Equal(0, Com.GetString(0, 9, 1, 17, 200, True))
            Assert.Equal("FW303".PadRight(16), Com.ControllerType)
            Assert.Equal(0, Com.SendCommand(0, &H63, 5, &H34, &H12, 0, True))
            ' The integer form puts &H12345 into the same three bytes, low byte first, as the next
            ' test's reply confirms.
            Assert.Equal(0, Com.SendCommand(0, &H63, 5, &H12345, True))
        End Using
    End Sub

    ' The far end reads one frame of Length bytes and answers with the parts, 50 ms apart; it
    ' gives the frame.
    Private Shared Function Reply(ByVal FarEnd As SerialPort, ByVal Length As Integer, ByVal ParamArray Parts As Byte()()) As Byte()
        Dim Frame(Length - 1) As Byte
        Dim n = 0
        ' Read can return fewer bytes than asked, so the loop runs until the whole frame is in.
        While n < Length
            n += FarEnd.Read(Frame, n, Length - n)
        End While
        For Each Part In Parts
            ' Comparing references pauses before every part except the first.
            If Part IsNot Parts(0) Then Threading.Thread.Sleep(50)
            FarEnd.Write(Part, 0, Part.Length)
        Next
        Return Frame
    End Function

    ' The controller's end of the line, opened as the program opens its own.
    Private Shared Function Open(ByVal Name As String) As SerialPort
        Open = New SerialPort(Name, 115200, Parity.None, 8, StopBits.One)
        Open.Open()
    End Function

    <Fact>
    Sub SendTextAndReadTextMapTheControllersErrorBytesAndSilence()
        Using L As New Line()
            Dim FarEnd = Open(L.FarEnd)
            Dim Com As New Serials(L.Port, 115200, Parity.None, 8, StopBits.One)
            ' Each pair is a reply byte and the code that both SendText and ReadText must return
            ' for it.
            For Each Case_ In {({1, -1}), ({2, -4}), ({4, -5}), ({9, -6})}
                ' A SendText frame is 21 bytes and a read request is 7; each is answered with the
                ' single byte alone.
                Dim Controller = Task.Run(Sub() Reply(FarEnd, 21, {CByte(Case_(0))}))
                Assert.Equal(Case_(1), Com.SendText(0, 7, 1, 2, "Text".PadRight(16), 50, True))
                Controller.Wait()
                Controller = Task.Run(Sub() Reply(FarEnd, 7, {CByte(Case_(0))}))
                Assert.Equal(Case_(1), Com.ReadText(0, 8, 1, 2, 50))
                Controller.Wait()
            Next
            ' Nothing answers now, and SendText reports that silence as -3.
            Assert.Equal(-3, Com.SendText(0, 7, 1, 2, "Text".PadRight(16), 50, True))
            FarEnd.Close()
        End Using
    End Sub

    <Fact>
    Sub RepliesInPiecesAndBytesFromH80OnAreTakenWhole()
        Using L As New Line()
            Dim FarEnd = Open(L.FarEnd)
            Dim Com As New Serials(L.Port, 115200, Parity.None, 8, StopBits.One)
            ' The echo arrives as three bytes, then four; &H40 is the XOR of the first six bytes:
            ' &H63 Xor 5 = &H66, Xor &H34 = &H52, Xor &H12 = &H40.
            Dim Controller = Task.Run(Sub() Reply(FarEnd, 7, {0, &H63, 5}, {&H34, &H12, 0, &H40}))
            Assert.Equal(0, Com.SendCommand(0, &H63, 5, &H34, &H12, 0, True))
            Controller.Wait()
            ' &H12345 goes out as &H45, &H23, 1; the XOR of 0, &H63, 6, &H45, &H23 and 1 is 2.
            Controller = Task.Run(Sub() Reply(FarEnd, 7, {0, &H63, 6}, {&H45, &H23, 1, 2}))
            Assert.Equal(0, Com.SendCommand(0, &H63, 6, &H12345, True))
            Controller.Wait()
            ' A type with an umlaut: it and the checksum are bytes from &H80 on.
            Dim TypeReply(16) As Byte
            ' Latin-1 makes Ä the single byte &HC4.
            Text.Encoding.GetEncoding(28591).GetBytes("FW303 Ä".PadRight(16), 0, 16, TypeReply, 0)
            ' Byte 16 is still 0 at this point, so the XOR covers just the 16 type bytes.
            TypeReply(16) = TypeReply.Aggregate(Function(a, b) a Xor b)
            Controller = Task.Run(Sub() Reply(FarEnd, 7, TypeReply))
            Assert.Equal(0, Com.GetString(0, 9, 1, 17, 200, True))
            ' Ä coming back shows that each byte from &H80 on is read as the character with that
            ' code.
            Assert.Equal("FW303 Ä".PadRight(16), Com.ControllerType)
            Controller.Wait()
            FarEnd.Close()
        End Using
    End Sub

    <Fact>
    Sub RetryAfterAFailedSendSendsTheTextAgain()
        ' FW300 with languages 0 and 1 and one token, so there is one text to write.
        Dim Path = Csv("kurz.csv", "FW300;;0;1", "Sprache;0;Deutsch;English", "T001;1;Hallo;Hello")
        Dim Messages As New List(Of String)
        Using L As New Line()
            Dim FarEnd = Open(L.FarEnd)
            ' Checksum error, then OK; the text frame from address 0 is itself a valid read back.
            Dim Controller = Task.Run(Sub()
                                          ' The checksum error comes back as -1 in a message box,
                                          ' and Answer replies Retry, so the same text frame
                                          ' arrives again.
                                          Reply(FarEnd, 21, {1})
                                          Dim Frame = Reply(FarEnd, 21, {0})
                                          ' The read request is 7 bytes, and the reply is the
                                          ' 21-byte frame just received.
                                          Reply(FarEnd, 7, Frame)
                                          ' A fourth 21-byte frame is also answered OK before the
                                          ' run ends.
                                          Reply(FarEnd, 21, {0})
                                      End Sub)
            WithOpenFile(Path, Sub(Main)
                Main.COM.PortName = L.Port
                Main.Btn_Select.PerformClick()
                Main.Btn_Write.PerformClick()
                Assert.Equal("Write&Verify", Main.Btn_Write.Text)
            End Sub, Messages, DialogResult.Retry)
            ' The task ends only after all four exchanges, so this proves that the resend and the
            ' read back happened.
            Assert.True(Controller.Wait(5000))
            FarEnd.Close()
        End Using
        Assert.Equal({"Fehler beim Senden: -1"}, Messages)
    End Sub
End Class

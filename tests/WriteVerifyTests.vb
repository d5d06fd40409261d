Imports System.IO.Ports

Public Class WriteVerifyTests
    ' Runs Write & Verify on the file against a stand-in of its type, all languages selected;
    ' read back reads one text through the program's own Serials.
    Private Shared Sub WriteAndVerify(ByVal Type As String, ByVal Path As String, ByVal ReadBack As Action(Of Serials))
        Using L As New Line(Type)
            WithOpenFile(Path, Sub(Main)
                Main.COM.PortName = L.Port
                Main.Btn_Select.PerformClick()
                Main.Btn_Write.PerformClick()
                Assert.Equal("Write&Verify", Main.Btn_Write.Text)
                Assert.Equal("3/3", Main.Lbl_IstSoll.Text)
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
        Dim Expected = {
            New String() {Nothing, "Gr" & ChrW(245) & "ß Gott", "Élev" & ChrW(6) & " " & ChrW(2), "Pi" & ChrW(249)},
            New String() {Nothing, "T" & ChrW(245) & "r zua", "Porte ferm" & ChrW(6) & "e", "Porta chiusa"},
            New String() {Nothing, "Öl", "Huile", "Olio"}}
        WriteAndVerify("FW300", Path, Sub(Com)
                                          For Token = 1 To 3
                                              For Language = 1 To 3
                                                  Assert.Equal(0, Com.ReadText(0, 8, CByte(Token), CByte(Language), 50))
                                                  Assert.Equal(Expected(Token - 1)(Language).PadRight(16), Com.ReadString)
                                              Next
                                          Next
                                          Assert.Equal(0, Com.ReadText(0, 8, 255, 0, 50))
                                          Assert.Equal("panel           ", Com.ReadString)
                                      End Sub)
    End Sub

    <Fact>
    Sub OtherTypesKeepTheTextsInEepromFromLanguageTwo()
        Dim Path = Csv("anlage7.csv",
            "FW200;;0;1;2;3;4",
            "Sprache;0;Deutsch;English;Francais;Italiano;Espanol",
            "T001;1;Grüße;Hello;Fenêtre à;Città;Año",
            "T002;2;Tür zu;Door closed;Porte fermée;Porta chiusa;Puerta cerrada",
            "T003;3;Öl;Oil;Huile;Olio;Aceite")
        Dim Expected = {
            New String() {"Fen" & ChrW(7) & "tre " & ChrW(2), "Citt" & ChrW(224), "A" & ChrW(7) & "o"},
            New String() {"Porte ferm" & ChrW(6) & "e", "Porta chiusa", "Puerta cerrada"},
            New String() {"Huile", "Olio", "Aceite"}}
        WriteAndVerify("FW200", Path, Sub(Com)
                                          For Token = 1 To 3
                                              For Language = 2 To 4
                                                  Assert.Equal(0, Com.ReadText(0, 8, 16, 1024 + 128 * Token + 16 * (Language - 2)))
                                                  Assert.Equal(Expected(Token - 1)(Language - 2).PadRight(16), Com.ReadString)
                                              Next
                                          Next
                                          Assert.Equal(0, Com.ReadText(0, 8, 16, 1024 + 128 * 255 - 32))
                                          Assert.Equal("anlage7         ", Com.ReadString)
                                      End Sub)
    End Sub

    <Fact>
    Sub GetStringReadsTheControllerTypeAndSendCommandGetsItsEcho()
        Using L As New Line("FW303")
            Dim Com As New Serials(L.Port, 115200, Parity.None, 8, StopBits.One)
            Assert.Equal(0, Com.GetString(0, 9, 1, 17, 200, True))
            Assert.Equal("FW303".PadRight(16), Com.ControllerType)
            Assert.Equal(0, Com.SendCommand(0, &H63, 5, &H34, &H12, 0, True))
            Assert.Equal(0, Com.SendCommand(0, &H63, 5, &H12345, True))
        End Using
    End Sub

    <Fact>
    Sub SendTextMapsTheControllersErrorBytesAndSilence()
        Using L As New Line()
            Dim FarEnd As New SerialPort(L.FarEnd, 115200, Parity.None, 8, StopBits.One)
            FarEnd.Open()
            Dim Com As New Serials(L.Port, 115200, Parity.None, 8, StopBits.One)
            For Each Case_ In {({1, -1}), ({2, -4}), ({4, -5}), ({9, -6})}
                Dim Reply = Threading.Tasks.Task.Run(Sub()
                                                         Dim Frame(20) As Byte
                                                         Dim n = 0
                                                         While n < 21
                                                             n += FarEnd.Read(Frame, n, 21 - n)
                                                         End While
                                                         FarEnd.Write({CByte(Case_(0))}, 0, 1)
                                                     End Sub)
                Assert.Equal(Case_(1), Com.SendText(0, 7, 1, 2, "Text".PadRight(16), 50, True))
                Reply.Wait()
            Next
            Assert.Equal(-3, Com.SendText(0, 7, 1, 2, "Text".PadRight(16), 50, True))
            FarEnd.Close()
        End Using
    End Sub
End Class

''' <summary>
''' Drives the main form and the forms it opens through their menus and buttons, as a user would,
''' with every step on the one form thread that OnUi provides, then checks what the controls show.
''' Most tests write a CSV with Csv and open it through WithOpenFile, which answers the Open dialog
''' with that path. They then read the language check boxes, text boxes and labels. Dialogs a test
''' expects are handed to Answer, and any other dialog fails the test. The settings test also needs
''' a serial line, which Line supplies.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' A type row with an empty second cell and language numbers 0 to 3, a header row naming the
    ''' languages, then tokens 1 to 3 in order; the refusal test builds its faulty files from these
    ''' rows.
    ''' </summary>
    Private Shared ReadOnly Panel As String() = {
        "FW300;;0;1;2;3",
        "Sprache;0;Deutsch;English;Francais;Italiano",
        "T001;1;Grüße;Hello;Salut;Ciao",
        "T002;2;Tür zu;Door closed;Porte fermée;Porta chiusa",
        "T003;3;Öl;Oil;Huile;Olio"}

    <Fact>
    Sub ProgramStartsWithTheMainFormAndEndsFromItsMenu()
        Dim Menu As String = Nothing
        Dim IsDefaultInstance As Boolean
        OnUi(Sub()
                 ' Fresh clears the default instances, and closing the form it shows leaves no
                 ' main form open before the program's own start builds one.
                 Fresh().Close()
                 Dim App = Global.WindowsApplication1.My.MyProject.Application
                 ' App.Run blocks this thread in its message loop, so the checks run from a
                 ' Windows Forms timer that ticks inside that loop; ending through the menu lets
                 ' App.Run return, without which OnUi would never finish.
                 Dim Later As New System.Windows.Forms.Timer With {.Interval = 200}
                 AddHandler Later.Tick, Sub()
                                            Later.Stop()
                                            Dim Main As Textprogrammer = App.ApplicationContext.MainForm
                                            IsDefaultInstance = Main Is Forms.Textprogrammer
                                            Menu = String.Join(",", Main.MainMenuStrip.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
                                            Main.ProgrammBeendenToolStripMenuItem.PerformClick()
                                        End Sub
                 Later.Start()
                 App.Run(New String() {})
             End Sub)
        ' The results were kept in locals and are asserted on the test thread once OnUi has
        ' returned.
        Assert.True(IsDefaultInstance)
        Assert.Equal("Datei,Schnittstelle", Menu)
    End Sub

    <Fact>
    Sub OpenFileShowsTheLanguagesOfTheFirstRow()
        Dim Path = Csv("panel.csv", Panel)
        WithOpenFile(Path, Sub(Main)
            ' The check boxes come from the header row and the text boxes from the first token's
            ' row.
            Assert.Equal({"Deutsch", "English", "Francais", "Italiano"}, Languages(Main).Select(Function(c) c.Text))
            Assert.Equal({"Grüße", "Hello", "Salut", "Ciao"}, Texts(Main))
            ' FW300 writes from language 1 on: only language 0 is locked.
            Assert.Equal({False, True, True, True}, Languages(Main).Select(Function(c) c.Enabled))
            Assert.Equal("FW300", Main.lbl_SteuerungsTyp.Text)
            ' Only the token rows below the header are counted.
            Assert.Equal("3 Einträge", Main.lbl_NumberOfLines.Text)
            Assert.Equal(Path, Main.lbl_FileName.Text)
        End Sub)
    End Sub

    <Fact>
    Sub ParseFileSkipsRowsAboveTheHeaderAndFillsEveryCell()
        ' A title row sits above the type row, and the type row has trailing empty cells; T01 has
        ' cells beyond the languages, T02 has an empty cell and a comma inside a cell, and T03 has
        ' too few cells.
        Dim Path = Csv("anlage.csv",
            "Textliste Anlage 7;;;",
            "FW200;;0;1;2;3;;",
            "Sprache;0;Deutsch;English;Francais;Italiano",
            "T01;1;Start;Start;Départ;Avvio;x;y;z",
            "T02;2;Stopp;;Arrêt,Halt;Fermo",
            "T03;3;Weiter;Next")
        WithOpenFile(Path, Sub(Main)
            ' The language columns are zero-based indices 2 to 5, Deutsch to Italiano; the title
            ' row does not shift them.
            Assert.Equal(2, Main.Startspalte)
            Assert.Equal(5, Main.Stopspalte)
            Assert.Equal(8, Main.FileArray(1).Length)
            ' The empty English cell is expected as "Eng 2/3", and the text after the comma is
            ' dropped.
            Assert.Equal({"Stopp", "Eng 2/3", "Arrêt", "Fermo"}, Main.FileArray(2).Skip(2).Take(4))
            ' Cells missing at the end of a short row are filled with "kein Eintrag", unlike the
            ' empty cell above.
            Assert.Equal({"Weiter", "Next", "kein Eintrag", "kein Eintrag"}, Main.FileArray(3).Skip(2).Take(4))
            ' Other types write from language 2 on: languages 0 and 1 are locked and checked.
            Assert.Equal({False, False, True, True}, Languages(Main).Select(Function(c) c.Enabled))
            Assert.True(Languages(Main)(1).Checked)
        End Sub)
    End Sub

    <Fact>
    Sub Fw300FileWithARowAboveItsHeaderKeepsItsType()
        Dim Path = Csv("linie3.csv",
            "Textliste Linie 3;;;;",
            "FW300;;0;1;2",
            "Sprache;0;Deutsch;English;Francais",
            "L01;1;Band läuft;Belt running;Bande en marche",
            "L02;2;Band steht;Belt stopped;Bande arrêtée")
        WithOpenFile(Path, Sub(Main)
            Assert.Equal("FW300", Main.lbl_SteuerungsTyp.Text)
            Assert.True(Languages(Main)(1).Enabled)
            ' FileArray(1) is the first token row, so the title row takes no slot.
            Assert.Equal("L01", Main.FileArray(1)(0))
        End Sub)
    End Sub

    <Fact>
    Sub FileThatIsGoneOrWhoseNumbersOrHeaderAreWrongIsRefused()
        Dim Gone = Csv("weg.csv", Panel)
        Dim Messages As New List(Of String)
        ' luecke.csv jumps from token 1 to token 3; ohne0.csv has numbers from its second cell on
        ' and none of them is 0; Gone is removed after it is chosen.
        For Each Path In {Csv("luecke.csv", Panel(0), Panel(1), Panel(2), "T003;3;Öl;Oil;Huile;Olio"),
                          Csv("ohne0.csv", "FW300;10;11;12", Panel(1), Panel(2)), Gone}
            OnUi(Sub()
                     Dim Main = Fresh()
                     Main.DateiÖffnenToolStripMenuItem.PerformClick()
                     Assert.Empty(Languages(Main))
                     Assert.NotEqual(420, Main.Height)
                 End Sub, Function(f)
                              ' With Messages given, Answer also takes every message box, records
                              ' its text and closes it with Cancel.
                              Dim Taken = Answer(Path, Messages)(f)
                              ' Gone is deleted once chosen, before the program reads it.
                              If Path = Gone Then IO.File.Delete(Path)
                              Return Taken
                          End Function)
        Next
        ' There is one message per file, with the same wording for a number gap, a bad type row
        ' and a missing file.
        Assert.Equal(Enumerable.Repeat("Datei wird von einem anderen Programm verwendet", 3), Messages)
    End Sub

    <Fact>
    Sub ShowFileListsRawFileThenLanguageColumnsAndGoesBack()
        Dim Path = Csv("panel.csv", Panel)
        WithOpenFile(Path, Sub(Main)
            Main.DateiAnzeigenToolStripMenuItem.PerformClick()
            Dim Show = Forms.TextFileShow
            ' Csv wrote Windows-1252, so a match shows the raw view decodes the file with that
            ' code page, umlauts included.
            Assert.Equal(IO.File.ReadAllText(Path, Text.Encoding.GetEncoding(1252)), Show.TextBox1.Text)
            Show.btn_showtext.PerformClick()
            ' The language names come first and then each token's texts; every cell ends with a
            ' tab, every line with CR LF, and the token and number columns are left out.
            Assert.Equal("Deutsch	English	Francais	Italiano	" & vbCrLf &
                         "Grüße	Hello	Salut	Ciao	" & vbCrLf &
                         "Tür zu	Door closed	Porte fermée	Porta chiusa	" & vbCrLf &
                         "Öl	Oil	Huile	Olio	" & vbCrLf, Show.TextBox1.Text)
            Show.Btn_Back.PerformClick()
            Assert.True(Show.IsDisposed)
            Assert.True(Main.Visible)
        End Sub)
    End Sub

    <Fact>
    Sub SelectAllUnselectAllAndReset()
        Dim Path = Csv("panel.csv", Panel)
        WithOpenFile(Path, Sub(Main)
            Main.Btn_Select.PerformClick()
            Assert.Equal({True, True, True, True}, Languages(Main).Select(Function(c) c.Checked))
            Assert.Equal("unselect all", Main.Btn_Select.Text)
            Main.Btn_Select.PerformClick()
            ' Unselecting leaves language 0 checked, as it is locked for FW300.
            Assert.Equal({True, False, False, False}, Languages(Main).Select(Function(c) c.Checked))
            Assert.Equal("select all", Main.Btn_Select.Text)
            ' The text box and the counter are changed by hand so that reset has something to
            ' undo; reset brings back the file's texts and sets the counter to 1/3.
            Main.Controls.OfType(Of TextBox).Last().Text = "getippt"
            Main.Lbl_IstSoll.Text = "2/3"
            Main.btn_reset.PerformClick()
            Assert.Equal({"Grüße", "Hello", "Salut", "Ciao"}, Texts(Main))
            Assert.Equal("1/3", Main.Lbl_IstSoll.Text)
        End Sub)
    End Sub

    <Fact>
    Sub SettingsOkHandsPortAndBaudToComAndCancelKeepsThem()
        ' Line links the program's end of the socat pair at this path, so the settings form can
        ' offer it on one of its port buttons.
        Using L As New Line(Port:="/dev/ttyUSB0")
            OnUi(Sub()
                     Dim Main = Fresh()
                     Main.EinstellungenToolStripMenuItem.PerformClick()
                     Dim Settings = Forms.SerialPortEinstellungen
                     Dim Ports = {Settings.Rb_Com1, Settings.Rb_Com2, Settings.Rb_Com3, Settings.Rb_Com4}
                     ' This picks whichever of the four buttons is visible and shows that port.
                     Ports.First(Function(r) r.Visible And r.Text = L.Port).Checked = True
                     Settings.Rb_Baud_9600.Checked = True
                     Settings.Btn_OK.PerformClick()
                     Assert.Equal(L.Port, Main.COM.PortName)
                     Assert.Equal(9600, Main.COM.Baud)

                     ' On reopening, the saved baud rate is checked, and a change that is then
                     ' cancelled leaves COM as OK set it.
                     Main.EinstellungenToolStripMenuItem.PerformClick()
                     Settings = Forms.SerialPortEinstellungen
                     Assert.True(Settings.Rb_Baud_9600.Checked)
                     Settings.Rb_Baud_57600.Checked = True
                     Settings.Btn_Abbruch.PerformClick()
                     Assert.Equal(L.Port, Main.COM.PortName)
                     Assert.Equal(9600, Main.COM.Baud)
                 End Sub)
        End Using
    End Sub
End Class

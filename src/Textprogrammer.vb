' Loads a semicolon-separated text table from a Windows-1252 CSV file and builds one checkbox and
' text box per language column. It then writes each selected language's text for every row to a
' controller over the serial link and reads the text back to verify it. The open handler reads the
' file and hands it to ParseFile, which fills FileArray, Startspalte and Stopspalte;
' InitializeControls then builds the controls from those fields. Btn_Write_Click walks FileArray
' row by row through the shared AktLine and AktSprache, and WriteVerifyState lets one button
' start, stop and resume that run. btn_reset_Click rewinds the position and needs a parsed file.
Imports System.IO
Imports System.Text

Public Class Textprogrammer
    ' The serial line to the controller
    Friend COM As New Serials
    Friend File As String
    ''' <summary>
    ''' Row 0 holds the language names shown on the checkboxes and rows 1 onward hold the texts.
    ''' Each row is cut or padded to the header's field count.
    ''' </summary>
    Friend FileArray As String()()
    Friend FileName As String
    Private NumberOfLines As Integer
    Private InitLine As Integer
    ''' <summary>
    ''' Starts at 1 because row 0 of FileArray holds column names, not texts.
    ''' </summary>
    Private AktLine As Integer = 1
    ''' <summary>
    ''' Language index n always maps to column Startspalte + n, for both the controls and the data
    ''' sent.
    ''' </summary>
    Friend Startspalte As Integer
    Friend Stopspalte As Integer
    Private AktSprache As Integer
    ''' <summary>
    ''' The lowest language index that may be written: 1 for FW300 and FW303, 2 otherwise. Lower
    ''' indices stay checked, locked and unsent.
    ''' </summary>
    Private FirstProgSprache As Integer
    Private FileNameFile As String
    ''' <summary>
    ''' Holds the send time of earlier running phases. The current phase is added on top as Now -
    ''' Startzeit.
    ''' </summary>
    Private SendeDauer As New System.TimeSpan
    Private Startzeit As DateTime

    ''' <summary>
    ''' Holds one of the three WV_ constants; only Btn_Write_Click and btn_reset_Click change it.
    ''' </summary>
    Private WriteVerifyState As Byte
    Private Const WV_IDLE As Integer = 0
    Private Const WV_RUN As Integer = 1
    Private Const WV_STOPPED As Integer = 2

    ''' <summary>
    ''' Indices run from 0 to 10, so at most eleven language columns fit. Slot 0 of BT_Language is
    ''' never filled.
    ''' </summary>
    Private TB_Language(10) As TextBox
    Private CB_Language(10) As CheckBox
    Private BT_Language(10) As Button

    Private Sub DateiÖffnenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DateiÖffnenToolStripMenuItem.Click
        Dim OpenFolder As New OpenFileDialog()
        Dim StringArray() As String
        Dim ParseError As Integer
        OpenFolder.Filter = "csv-Dateien | *.csv"
        ' If the user selected a file
        If OpenFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Dim fs As New StreamReader(OpenFolder.OpenFile(), Encoding.GetEncoding("Windows-1252"))
                File = fs.ReadToEnd
                fs.Close()
                FileName = OpenFolder.FileName
                ' The last path segment is cut at its first dot and forced to 16 characters, so
                ' "Menu.v2.csv" gives "Menu" followed by twelve spaces.
                StringArray = Split(FileName, IO.Path.DirectorySeparatorChar)
                FileNameFile = StringArray(StringArray.Length - 1)
                FileNameFile = FileNameFile.Split(".")(0)
                If FileNameFile.Length > 16 Then
                    FileNameFile = FileNameFile.Substring(0, 16)
                Else
                    If FileNameFile.Length < 16 Then
                        FileNameFile = FileNameFile.PadRight(16)
                    End If
                End If
            Catch ex As Exception
                MsgBox("Datei wird von einem anderen Programm verwendet")
                Exit Sub
            End Try

            ' The controls are rebuilt only when ParseFile returns 0.
            ParseError = ParseFile(File)
            If ParseError = 0 Then
                InitializeControls(FileArray)
                Me.Height = 420
            Else
                MsgBox("Datei wird von einem anderen Programm verwendet")
                Exit Sub
            End If

        End If
    End Sub

    Private Function ParseFile(file As String) As Integer

        Dim spalte As Integer
        Dim line As Integer
        Dim KommaPos As Integer
        Dim Zeilen() As String
        Dim arraycount As Integer
        Dim KopfObjekte() As String
        Dim ZeilenObjekte() As String
        Dim ZeilenObjekteAlle() As String
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        'Datei nach Carriage Return in Zeilen aufteilen; CR LF zählt als ein Zeilenende
        Zeilen = file.Replace(vbCrLf, vbCr).Split(vbCr)
        'Array zuweisen
        NumberOfLines = Zeilen.Length
        ' Trailing lines shorter than three characters, such as the empty piece after a final line
        ' break, are dropped from the count and from the array.
        While Zeilen(NumberOfLines - 1).Length < 3
            NumberOfLines = NumberOfLines - 1
        End While
        ReDim Preserve Zeilen(NumberOfLines - 1)
        InitLine = 0
        ' The header is the first line containing "0;1". If no line has it, the parse returns -1.
        While InitLine < NumberOfLines AndAlso Zeilen(InitLine).IndexOf("0;1") < 0
            InitLine += 1
        End While
        If InitLine >= NumberOfLines Then
            Return -1
        End If
        KopfObjekte = Zeilen(InitLine).Split(";")
        ReDim ZeilenObjekte(KopfObjekte.Length - 1)
        lbl_SteuerungsTyp.Text = KopfObjekte(0)
        If lbl_SteuerungsTyp.Text = "FW300" Or lbl_SteuerungsTyp.Text = "FW303" Then
            FirstProgSprache = 1
        Else
            FirstProgSprache = 2
        End If
        Startspalte = 0
        ' Example: the header "FW303;;0;1;2;;" gives controller type FW303, Startspalte 2 and,
        ' after the trailing empty fields are skipped, Stopspalte 4. That makes three language
        ' columns.
        While Startspalte < KopfObjekte.Length AndAlso KopfObjekte(Startspalte) <> "0"
            Startspalte += 1
        End While
        If Startspalte >= KopfObjekte.Length Then
            Return -1
        End If
        Stopspalte = KopfObjekte.Length - 1
        While KopfObjekte(Stopspalte).Length < 1 And Stopspalte > Startspalte
            Stopspalte -= 1
        End While
        ' The array is sized generously here; the ReDim Preserve after the loop trims it to the
        ' rows actually stored.
        ReDim FileArray(NumberOfLines)
        line = InitLine + 1
        While line < NumberOfLines

            ' Short rows are filled with "kein Eintrag" and long rows are cut to the header width,
            ' so every stored row has exactly KopfObjekte.Length fields.
            ZeilenObjekte = Zeilen(line).Split(";")
            arraycount = ZeilenObjekte.Length
            If arraycount < KopfObjekte.Length Then
                ReDim Preserve ZeilenObjekte(KopfObjekte.Length - 1)
                For k = arraycount To KopfObjekte.Length - 1
                    ZeilenObjekte(k) = "kein Eintrag"
                Next

            ElseIf arraycount > KopfObjekte.Length Then
                ReDim Preserve ZeilenObjekte(KopfObjekte.Length - 1)

                ZeilenObjekteAlle = Zeilen(line).Split(";")
                For i = 0 To KopfObjekte.Length - 1
                    ZeilenObjekte(i) = ZeilenObjekteAlle(i)
                Next

            End If
            'Überprüfung auf leere Einträge
            If ZeilenObjekte(Startspalte) Is Nothing Then
                Return -1
            End If
            ' Column 0 needs at least three characters and column 1 must not be empty. A single
            ' bad row rejects the whole file.
            If ZeilenObjekte(0) Is Nothing Or ZeilenObjekte(0).Length < 3 Then
                Return -1
            End If
            If ZeilenObjekte(1) Is Nothing Or ZeilenObjekte(1) = "" Then
                Return -1
            End If
            FileArray(line - (InitLine + 1)) = ZeilenObjekte
            line += 1
        End While
        ReDim Preserve FileArray(line - (InitLine + 2))
        ' From row 2 on, column 1 must be one more than in the row above, as in 5, 6, 7. Row 0 is
        ' not checked. This column later becomes SteuerNr.
        For m = 2 To FileArray.Length - 1
            If FileArray(m)(1) <> FileArray(m - 1)(1) + 1 Then
                Return -1
            End If
        Next
        For line = 1 To FileArray.Length - 1
            For spalte = Startspalte To Stopspalte
                ' In VB, comparing a string to Nothing with = is also true for "". Empty cells
                ' therefore get a placeholder made of the first three letters of the column name
                ' plus row and column, such as "Deu 4/3".
                If FileArray(line)(spalte) = Nothing Then
                    FileArray(line)(spalte) = Mid(FileArray(0)(spalte), 1, 3) & " " & line & "/" & spalte
                End If
                ' Everything from the first comma on is cut off. A comma at position 0 leaves the
                ' cell unchanged.
                KommaPos = FileArray(line)(spalte).IndexOf(",")
                If KommaPos > 0 Then
                    FileArray(line)(spalte) = FileArray(line)(spalte).Substring(0, KommaPos)
                End If
            Next spalte
        Next line

        lbl_FileName.Text = FileName
        ' The count leaves out row 0, which holds the names.
        lbl_NumberOfLines.Text = CStr(FileArray.Length - 1) + " Einträge"
        Lbl_IstSoll.Text = AktLine & " / " & FileArray.Length - 1
        Return 0
    End Function

    Private Sub InitializeControls(locFileArray As String()())

        Dim letzteSprache As Integer
        Dim SpracheNummer As Integer

        ' Controls from a previously loaded file are removed and disposed first. The ?. skips
        ' slots that were never filled, such as BT_Language(0).
        SpracheNummer = 0
        Do
            Me.Controls.Remove(CB_Language(SpracheNummer))
            Me.Controls.Remove(TB_Language(SpracheNummer))
            Me.Controls.Remove(BT_Language(SpracheNummer))
            CB_Language(SpracheNummer)?.Dispose()
            TB_Language(SpracheNummer)?.Dispose()
            BT_Language(SpracheNummer)?.Dispose()
            SpracheNummer += 1
        Loop Until SpracheNummer = 11

        ' With Startspalte 2 and Stopspalte 4 this gives 2, so three rows of controls are built 25
        ' pixels apart.
        letzteSprache = Stopspalte - Startspalte

        For SpracheNummer = 0 To letzteSprache
            CB_Language(SpracheNummer) = New System.Windows.Forms.CheckBox
            With CB_Language(SpracheNummer)
                .Left = 10
                .Top = 40 + 25 * SpracheNummer
                .Visible = True
                .Width = 100
                .Text = locFileArray(0)(Startspalte + SpracheNummer)
            End With
            Me.Controls.Add(CB_Language(SpracheNummer))
        Next
        ' These boxes are locked as checked because Btn_Write_Click never sends indices below
        ' FirstProgSprache.
        CB_Language(0).Checked = True
        CB_Language(0).Enabled = False
        If FirstProgSprache = 2 Then
            CB_Language(1).Checked = True
            CB_Language(1).Enabled = False
        End If
        For SpracheNummer = 0 To letzteSprache
            TB_Language(SpracheNummer) = New System.Windows.Forms.TextBox
            With TB_Language(SpracheNummer)
                .Left = 140
                .Top = 40 + 25 * SpracheNummer
                .Visible = True
                .Width = 100
            End With
            Me.Controls.Add(TB_Language(SpracheNummer))
        Next
        TB_Language(0).Text = locFileArray(1)(Startspalte)
        TB_Language(0).Enabled = False
        If FirstProgSprache = 2 Then
            TB_Language(1).Text = locFileArray(1)(Startspalte + 1)
            TB_Language(1).Enabled = False
        End If
        ' A button is made for each language from index 1 on, but kept hidden. Its Tag carries the
        ' language index.
        For SpracheNummer = 1 To letzteSprache
            BT_Language(SpracheNummer) = New System.Windows.Forms.Button
            With BT_Language(SpracheNummer)
                .Left = 250
                .Top = 40 + 25 * SpracheNummer
                .Visible = False
                .Width = 60
                .Text = "Write"
                .Tag = SpracheNummer
            End With
            Me.Controls.Add(BT_Language(SpracheNummer))
            AddHandler BT_Language(SpracheNummer).Click, AddressOf BT_Language_Click
        Next

        ' Fills every text box with row 1 and sets the run state to idle.
        btn_reset_Click(0, Nothing)

    End Sub

    Private Sub BT_Language_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The language index comes from the Tag set in InitializeControls.
        Dim lokButton As Button = DirectCast(sender, Button)
        Select Case lokButton.Tag
            Case 1

            Case 2

        End Select

    End Sub

    Private Sub Btn_Write_Click(sender As Object, e As EventArgs) Handles Btn_Write.Click
        Dim SpracheNummer As Integer
        Dim SpeicherPos As Integer
        Dim Checked As Boolean
        Dim Result As MsgBoxResult
        Dim ErrState As Integer
        Dim sendtext As String
        Dim SteuerNr As Byte
        'Überprüfen, ob eine Sprache ausgewählt ist
        SpracheNummer = 0
        Checked = False

        ' Only writable indices count here, because the locked lower ones are always checked.
        For SpracheNummer = FirstProgSprache To (Stopspalte - Startspalte)
            If CB_Language(SpracheNummer).Checked Then
                Checked = True
            End If
        Next
        If Checked = False Then
            MsgBox("Mindestend eine Sprache auswählen!")
            Exit Sub
        End If
        'Steuerung der Schaltfläche
        Select Case WriteVerifyState
            ' From idle, a run starts at row 1 with zero time. Stopping adds the elapsed phase to
            ' SendeDauer, and resuming keeps AktLine. A click while running can only arrive
            ' through DoEvents or a message box of the running call, and the changed state ends
            ' that call's loops.
            Case WV_IDLE
                WriteVerifyState = WV_RUN
                Btn_Write.Text = "running"
                AktLine = 1
                Startzeit = Now
                SendeDauer = TimeSpan.Zero
            Case WV_RUN
                WriteVerifyState = WV_STOPPED
                Btn_Write.Text = "stopped"
                SendeDauer += (Now - Startzeit)
            Case WV_STOPPED
                WriteVerifyState = WV_RUN
                Btn_Write.Text = "running"
                Startzeit = Now

        End Select
        'Überprüfen ob Abbruch durchgeführt
        While WriteVerifyState = WV_RUN And AktLine <= FileArray.Length - 1

            AktSprache = 0
            While AktSprache <= Stopspalte - Startspalte And WriteVerifyState = WV_RUN

                ' Column 1 of the row, checked by ParseFile to be sequential, addresses the text
                ' on the controller.
                SteuerNr = FileArray(AktLine)(1)
                'Ausgabestring zuweisen
                sendtext = FileArray(AktLine)(Startspalte + AktSprache)
                'Eingaben im Hauptfeld anzeigen
                ' The display shows the text before it is truncated or padded.
                UpdateForm(AktLine, AktSprache, sendtext, SendeDauer + (Now - Startzeit))
                ' The text is forced to 16 characters before ReplaceChars, which swaps one
                ' character for one. The read-back is therefore compared with the same 16
                ' characters, for example "Start" plus eleven spaces.
                If sendtext.Length > 16 Then
                    sendtext = sendtext.Substring(0, 16)
                ElseIf sendtext.Length < 16 Then
                    sendtext = sendtext.PadRight(16)
                End If
                'Ist Sprache angewählt ?
                If CB_Language(AktSprache).Checked And AktSprache >= FirstProgSprache Then
                    'Zeichen ersetzen
                    sendtext = ReplaceChars(sendtext, CByte(AktSprache))
                    'Text senden und Fehlerüberprüfung; Retry sendet erneut
                    Do
                        ' The send repeats while it fails and the user picks Retry. Cancel resets
                        ' to idle, so the loops end once the current language's remaining steps
                        ' have run.
                        ErrState = COM.SendText(0, 7, SteuerNr, CByte(AktSprache), sendtext, 50, True)
                        If ErrState <> 0 Then
                            Result = MsgBox("Fehler beim Senden: " & ErrState, MsgBoxStyle.RetryCancel)
                            If Result = MsgBoxResult.Cancel Then
                                btn_reset_Click(False, EventArgs.Empty)
                            End If
                        End If
                    Loop While ErrState <> 0 And Result = MsgBoxResult.Retry
                    ' Waits about 20 ms: Timer1_Tick disables the timer, and DoEvents keeps the
                    ' form handling clicks in the meantime.
                    Timer1.Enabled = True
                    Timer1.Interval = 20
                    While Timer1.Enabled
                        Application.DoEvents()
                    End While
                    'Text lesen und Fehlerüberprüfung
                    If lbl_SteuerungsTyp.Text = "FW300" Or lbl_SteuerungsTyp.Text = "FW303" Then
                        ErrState = COM.ReadText(0, 8, SteuerNr, CByte(AktSprache), 50)
                    Else
                        ' Example: SteuerNr 3 and language 4 give 128*3 + 16*2 + 1024 = 1440.
                        SpeicherPos = 128 * SteuerNr + 16 * (AktSprache - 2) + 1024
                        ErrState = COM.ReadText(0, 8, 16, SpeicherPos)
                    End If
                    If ErrState <> 0 Then
                        Result = MsgBox("Fehler beim Lesen: " & ErrState, MsgBoxStyle.RetryCancel)
                        If Result = MsgBoxResult.Cancel Then
                            btn_reset_Click(False, EventArgs.Empty)
                        End If
                    End If
                    ' COM.ReadString holds what the last ReadText returned. It is compared with
                    ' the converted, padded text that was sent.
                    If COM.ReadString <> sendtext Then
                        Result = MsgBox("Textvergleich fehler! gempfangen: " & COM.ReadString & ", gesendet: " & sendtext, MsgBoxStyle.RetryCancel)
                        If Result = MsgBoxResult.Cancel Then
                            btn_reset_Click(False, EventArgs.Empty)
                        End If
                    End If

                End If
                AktSprache += 1
            End While
            ' A line stopped before its last language is sent again from the start on resume.
            If AktSprache > Stopspalte - Startspalte Then
                ' AktLine advances only when every language of the row has been handled.
                AktLine += 1
            End If
        End While
        'Ausgabe Programmname
        sendtext = FileNameFile

        ' This runs after every call, including one that ended in a stop. It sends the padded file
        ' name with SteuerNr 255 and language 0.
        Do
            ErrState = COM.SendText(0, 7, 255, 0, sendtext, 50, True)
            If ErrState <> 0 Then
                Result = MsgBox("Fehler beim Senden: " & ErrState, MsgBoxStyle.RetryCancel)
                If Result = MsgBoxResult.Cancel Then
                    btn_reset_Click(False, EventArgs.Empty)
                End If
            End If
        Loop While ErrState <> 0 And Result = MsgBoxResult.Retry
        ' Only a completed pass returns to idle. A stopped run keeps its state and AktLine so that
        ' it can be resumed.
        If AktLine = FileArray.Length Then
            WriteVerifyState = WV_IDLE
            Btn_Write.Text = "Write&Verify"
        End If
    End Sub


    Private Sub UpdateForm(line As Integer, sprache As Integer, text As String, dauer As TimeSpan)
        ProgressBar1.Value = ProgressBar1.Maximum * line / FileArray.Length

        Lbl_IstSoll.Text = line & "/" & FileArray.Length - 1

        ' Shows whole seconds followed by the millisecond part of the TimeSpan.
        Lbl_SendeDauer.Text = Int(dauer.TotalSeconds).ToString & "." & dauer.Milliseconds.ToString & "sek."

        TB_Language(sprache).Text = text

    End Sub

    Private Sub Btn_Select_Click(sender As Object, e As EventArgs) Handles Btn_Select.Click
        Dim i As Integer
        ' The button's own text records whether the next click selects or clears.
        If Btn_Select.Text = "select all" Then
            Btn_Select.Text = "unselect all"
            For i = FirstProgSprache To (Stopspalte - Startspalte)
                CB_Language(i).Checked = True
            Next
        Else
            Btn_Select.Text = "select all"
            For i = FirstProgSprache To (Stopspalte - Startspalte)
                CB_Language(i).Checked = False
            Next

        End If
    End Sub

    ''' <summary>
    ''' Umlauts are replaced for every language, then letters specific to one language are mapped to
    ''' low character codes. The same code means a different letter depending on language, which is
    ''' the column offset AktSprache. Every replacement swaps one character for one, so a
    ''' 16-character string stays 16 long.
    ''' </summary>
    Private Function ReplaceChars(s As String, language As Byte) As String
        s = s.Replace("ä", Chr(225)).Replace("ö", Chr(239)).Replace("ü", Chr(245))
        Select Case language
            Case 0 'deutsch
            Case 1 'englisch

            Case 2           'französisch
                s = s.Replace("à", Chr(2)).Replace("á", Chr(3)).Replace("â", Chr(4))
                s = s.Replace("è", Chr(5)).Replace("é", Chr(6)).Replace("ê", Chr(7))
            Case 3           'italienisch
                s = s.Replace("ì", Chr(2))
            Case 4           'spanisch
                s = s.Replace("Á", Chr(2)).Replace("É", Chr(3)).Replace("á", Chr(4))
                s = s.Replace("é", Chr(5)).Replace("ó", Chr(6)).Replace("ñ", Chr(7))
            Case 5           'portugiesisch
                s = s.Replace("Á", Chr(2)).Replace("Â", Chr(3)).Replace("á", Chr(4))
                s = s.Replace("ê", Chr(5)).Replace("ã", Chr(6)).Replace("ç", Chr(7))
            Case 6           'griechisch
            Case 7           'skandinavisch
                s = s.Replace("Æ", Chr(2)).Replace("æ", Chr(3)).Replace("å", Chr(4))
                s = s.Replace("ø", Chr(5)).Replace("Å", "A")
            Case 8           'finnisch
                s = s.Replace("Ä", Chr(2)).Replace("Ö", Chr(3)).Replace("å", Chr(4))
        End Select
        Return s
    End Function

    Private Sub Textprogrammer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ProgrammBeendenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProgrammBeendenToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub EinstellungenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EinstellungenToolStripMenuItem.Click
        SerialPortEinstellungen.Show()

    End Sub

    Private Sub DateiAnzeigenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DateiAnzeigenToolStripMenuItem.Click
        TextFileShow.Show()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Disabling the timer ends the wait loop in Btn_Write_Click after one interval.
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Both parameters are ignored; code also calls this with 0/Nothing and False/EventArgs.Empty.
    ''' It rewinds to row 1, clears the time and returns the button to idle.
    ''' </summary>
    Private Sub btn_reset_Click(sender As Object, e As EventArgs) Handles btn_reset.Click
        Dim SpracheNummer As Integer
        AktLine = 1
        AktSprache = 1
        SendeDauer = TimeSpan.Zero
        WriteVerifyState = WV_IDLE
        Btn_Write.Text = "Write&Verify"
        For SpracheNummer = 0 To Stopspalte - Startspalte
            ' Needs a parsed FileArray with at least row 1, whose texts are shown in every
            ' language box.
            UpdateForm(AktLine, SpracheNummer, FileArray(AktLine)(Startspalte + SpracheNummer), SendeDauer)
        Next
    End Sub
End Class

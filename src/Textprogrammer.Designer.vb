<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Textprogrammer
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Textprogrammer))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DateiÖffnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DateiAnzeigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgrammBeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SchnittstelleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbl_FileName = New System.Windows.Forms.Label()
        Me.Btn_Select = New System.Windows.Forms.Button()
        Me.Btn_Write = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Lbl_SendeDauer = New System.Windows.Forms.Label()
        Me.Lbl_IstSoll = New System.Windows.Forms.Label()
        Me.lbl_NumberOfLines = New System.Windows.Forms.Label()
        Me.btn_reset = New System.Windows.Forms.Button()
        Me.lbl_SteuerungsTyp = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.SchnittstelleToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(375, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiÖffnenToolStripMenuItem, Me.DateiAnzeigenToolStripMenuItem, Me.ProgrammBeendenToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(44, 20)
        Me.ToolStripMenuItem1.Text = "Datei"
        '
        'DateiÖffnenToolStripMenuItem
        '
        Me.DateiÖffnenToolStripMenuItem.Name = "DateiÖffnenToolStripMenuItem"
        Me.DateiÖffnenToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.DateiÖffnenToolStripMenuItem.Text = "Datei öffnen"
        '
        'DateiAnzeigenToolStripMenuItem
        '
        Me.DateiAnzeigenToolStripMenuItem.Name = "DateiAnzeigenToolStripMenuItem"
        Me.DateiAnzeigenToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.DateiAnzeigenToolStripMenuItem.Text = "Datei anzeigen"
        '
        'ProgrammBeendenToolStripMenuItem
        '
        Me.ProgrammBeendenToolStripMenuItem.Name = "ProgrammBeendenToolStripMenuItem"
        Me.ProgrammBeendenToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.ProgrammBeendenToolStripMenuItem.Text = "Programm beenden"
        '
        'SchnittstelleToolStripMenuItem
        '
        Me.SchnittstelleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EinstellungenToolStripMenuItem})
        Me.SchnittstelleToolStripMenuItem.Name = "SchnittstelleToolStripMenuItem"
        Me.SchnittstelleToolStripMenuItem.Size = New System.Drawing.Size(77, 20)
        Me.SchnittstelleToolStripMenuItem.Text = "Schnittstelle"
        '
        'EinstellungenToolStripMenuItem
        '
        Me.EinstellungenToolStripMenuItem.Name = "EinstellungenToolStripMenuItem"
        Me.EinstellungenToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.EinstellungenToolStripMenuItem.Text = "Einstellungen"
        '
        'lbl_FileName
        '
        Me.lbl_FileName.AutoSize = True
        Me.lbl_FileName.Location = New System.Drawing.Point(9, 343)
        Me.lbl_FileName.Name = "lbl_FileName"
        Me.lbl_FileName.Size = New System.Drawing.Size(103, 13)
        Me.lbl_FileName.TabIndex = 2
        Me.lbl_FileName.Text = "keine Datei geöffnet"
        '
        'Btn_Select
        '
        Me.Btn_Select.Location = New System.Drawing.Point(12, 278)
        Me.Btn_Select.Name = "Btn_Select"
        Me.Btn_Select.Size = New System.Drawing.Size(70, 25)
        Me.Btn_Select.TabIndex = 21
        Me.Btn_Select.Text = "select all"
        Me.Btn_Select.UseVisualStyleBackColor = True
        '
        'Btn_Write
        '
        Me.Btn_Write.Location = New System.Drawing.Point(101, 278)
        Me.Btn_Write.Name = "Btn_Write"
        Me.Btn_Write.Size = New System.Drawing.Size(85, 25)
        Me.Btn_Write.TabIndex = 22
        Me.Btn_Write.Text = "Write & Verify"
        Me.Btn_Write.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 313)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(274, 18)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 23
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 115200
        Me.SerialPort1.ReadBufferSize = 100
        Me.SerialPort1.WriteBufferSize = 100
        '
        'Lbl_SendeDauer
        '
        Me.Lbl_SendeDauer.AutoSize = True
        Me.Lbl_SendeDauer.Location = New System.Drawing.Point(178, 378)
        Me.Lbl_SendeDauer.Name = "Lbl_SendeDauer"
        Me.Lbl_SendeDauer.Size = New System.Drawing.Size(54, 13)
        Me.Lbl_SendeDauer.TabIndex = 27
        Me.Lbl_SendeDauer.Text = "0.000 sek"
        '
        'Lbl_IstSoll
        '
        Me.Lbl_IstSoll.AutoSize = True
        Me.Lbl_IstSoll.Location = New System.Drawing.Point(98, 378)
        Me.Lbl_IstSoll.Name = "Lbl_IstSoll"
        Me.Lbl_IstSoll.Size = New System.Drawing.Size(39, 13)
        Me.Lbl_IstSoll.TabIndex = 28
        Me.Lbl_IstSoll.Text = "0 / xxx"
        '
        'lbl_NumberOfLines
        '
        Me.lbl_NumberOfLines.AutoSize = True
        Me.lbl_NumberOfLines.Location = New System.Drawing.Point(9, 378)
        Me.lbl_NumberOfLines.Name = "lbl_NumberOfLines"
        Me.lbl_NumberOfLines.Size = New System.Drawing.Size(32, 13)
        Me.lbl_NumberOfLines.TabIndex = 29
        Me.lbl_NumberOfLines.Text = "Lines"
        '
        'btn_reset
        '
        Me.btn_reset.Location = New System.Drawing.Point(201, 277)
        Me.btn_reset.Name = "btn_reset"
        Me.btn_reset.Size = New System.Drawing.Size(85, 26)
        Me.btn_reset.TabIndex = 30
        Me.btn_reset.Text = "Reset"
        Me.btn_reset.UseVisualStyleBackColor = True
        '
        'lbl_SteuerungsTyp
        '
        Me.lbl_SteuerungsTyp.AutoSize = True
        Me.lbl_SteuerungsTyp.Location = New System.Drawing.Point(9, 361)
        Me.lbl_SteuerungsTyp.Name = "lbl_SteuerungsTyp"
        Me.lbl_SteuerungsTyp.Size = New System.Drawing.Size(75, 13)
        Me.lbl_SteuerungsTyp.TabIndex = 31
        Me.lbl_SteuerungsTyp.Text = "Steuerungstyp"
        '
        'Textprogrammer
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(375, 27)
        Me.Controls.Add(Me.lbl_SteuerungsTyp)
        Me.Controls.Add(Me.btn_reset)
        Me.Controls.Add(Me.lbl_NumberOfLines)
        Me.Controls.Add(Me.Lbl_IstSoll)
        Me.Controls.Add(Me.Lbl_SendeDauer)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Btn_Write)
        Me.Controls.Add(Me.Btn_Select)
        Me.Controls.Add(Me.lbl_FileName)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Textprogrammer"
        Me.Text = "Textprogrammer V1.0.0"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DateiÖffnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgrammBeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_FileName As System.Windows.Forms.Label
    Friend WithEvents Btn_Select As System.Windows.Forms.Button
    Friend WithEvents Btn_Write As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents SchnittstelleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinstellungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DateiAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Lbl_SendeDauer As System.Windows.Forms.Label
    Friend WithEvents Lbl_IstSoll As System.Windows.Forms.Label
    Friend WithEvents lbl_NumberOfLines As System.Windows.Forms.Label
    Friend WithEvents btn_reset As System.Windows.Forms.Button
    Friend WithEvents lbl_SteuerungsTyp As System.Windows.Forms.Label

End Class

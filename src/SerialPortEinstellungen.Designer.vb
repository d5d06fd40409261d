<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SerialPortEinstellungen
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
        Me.Rb_Com1 = New System.Windows.Forms.RadioButton()
        Me.Rb_Com2 = New System.Windows.Forms.RadioButton()
        Me.Rb_Com3 = New System.Windows.Forms.RadioButton()
        Me.Rb_Com4 = New System.Windows.Forms.RadioButton()
        Me.Rb_Baud_9600 = New System.Windows.Forms.RadioButton()
        Me.Rb_Baud_19200 = New System.Windows.Forms.RadioButton()
        Me.Rb_Baud_57600 = New System.Windows.Forms.RadioButton()
        Me.Rb_Baud_115200 = New System.Windows.Forms.RadioButton()
        Me.Gb_ConPort = New System.Windows.Forms.GroupBox()
        Me.Gb_Baud = New System.Windows.Forms.GroupBox()
        Me.Btn_Abbruch = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Gb_ConPort.SuspendLayout()
        Me.Gb_Baud.SuspendLayout()
        Me.SuspendLayout()
        '
        'Rb_Com1
        '
        Me.Rb_Com1.AutoSize = True
        Me.Rb_Com1.Location = New System.Drawing.Point(6, 22)
        Me.Rb_Com1.Name = "Rb_Com1"
        Me.Rb_Com1.Size = New System.Drawing.Size(55, 17)
        Me.Rb_Com1.TabIndex = 0
        Me.Rb_Com1.TabStop = True
        Me.Rb_Com1.Text = "COM1"
        Me.Rb_Com1.UseVisualStyleBackColor = True
        '
        'Rb_Com2
        '
        Me.Rb_Com2.AutoSize = True
        Me.Rb_Com2.Location = New System.Drawing.Point(6, 45)
        Me.Rb_Com2.Name = "Rb_Com2"
        Me.Rb_Com2.Size = New System.Drawing.Size(55, 17)
        Me.Rb_Com2.TabIndex = 1
        Me.Rb_Com2.TabStop = True
        Me.Rb_Com2.Text = "COM2"
        Me.Rb_Com2.UseVisualStyleBackColor = True
        '
        'Rb_Com3
        '
        Me.Rb_Com3.AutoSize = True
        Me.Rb_Com3.Location = New System.Drawing.Point(6, 68)
        Me.Rb_Com3.Name = "Rb_Com3"
        Me.Rb_Com3.Size = New System.Drawing.Size(55, 17)
        Me.Rb_Com3.TabIndex = 2
        Me.Rb_Com3.TabStop = True
        Me.Rb_Com3.Text = "COM3"
        Me.Rb_Com3.UseVisualStyleBackColor = True
        '
        'Rb_Com4
        '
        Me.Rb_Com4.AutoSize = True
        Me.Rb_Com4.Location = New System.Drawing.Point(6, 91)
        Me.Rb_Com4.Name = "Rb_Com4"
        Me.Rb_Com4.Size = New System.Drawing.Size(55, 17)
        Me.Rb_Com4.TabIndex = 3
        Me.Rb_Com4.TabStop = True
        Me.Rb_Com4.Text = "COM4"
        Me.Rb_Com4.UseVisualStyleBackColor = True
        '
        'Rb_Baud_9600
        '
        Me.Rb_Baud_9600.AutoSize = True
        Me.Rb_Baud_9600.Location = New System.Drawing.Point(6, 22)
        Me.Rb_Baud_9600.Name = "Rb_Baud_9600"
        Me.Rb_Baud_9600.Size = New System.Drawing.Size(77, 17)
        Me.Rb_Baud_9600.TabIndex = 4
        Me.Rb_Baud_9600.TabStop = True
        Me.Rb_Baud_9600.Text = "9600 Baud"
        Me.Rb_Baud_9600.UseVisualStyleBackColor = True
        '
        'Rb_Baud_19200
        '
        Me.Rb_Baud_19200.AutoSize = True
        Me.Rb_Baud_19200.Location = New System.Drawing.Point(6, 45)
        Me.Rb_Baud_19200.Name = "Rb_Baud_19200"
        Me.Rb_Baud_19200.Size = New System.Drawing.Size(83, 17)
        Me.Rb_Baud_19200.TabIndex = 5
        Me.Rb_Baud_19200.TabStop = True
        Me.Rb_Baud_19200.Text = "19200 Baud"
        Me.Rb_Baud_19200.UseVisualStyleBackColor = True
        '
        'Rb_Baud_57600
        '
        Me.Rb_Baud_57600.AutoSize = True
        Me.Rb_Baud_57600.Location = New System.Drawing.Point(6, 68)
        Me.Rb_Baud_57600.Name = "Rb_Baud_57600"
        Me.Rb_Baud_57600.Size = New System.Drawing.Size(83, 17)
        Me.Rb_Baud_57600.TabIndex = 6
        Me.Rb_Baud_57600.TabStop = True
        Me.Rb_Baud_57600.Text = "57600 Baud"
        Me.Rb_Baud_57600.UseVisualStyleBackColor = True
        '
        'Rb_Baud_115200
        '
        Me.Rb_Baud_115200.AutoSize = True
        Me.Rb_Baud_115200.Location = New System.Drawing.Point(6, 91)
        Me.Rb_Baud_115200.Name = "Rb_Baud_115200"
        Me.Rb_Baud_115200.Size = New System.Drawing.Size(89, 17)
        Me.Rb_Baud_115200.TabIndex = 7
        Me.Rb_Baud_115200.TabStop = True
        Me.Rb_Baud_115200.Text = "115200 Baud"
        Me.Rb_Baud_115200.UseVisualStyleBackColor = True
        '
        'Gb_ConPort
        '
        Me.Gb_ConPort.Controls.Add(Me.Rb_Com2)
        Me.Gb_ConPort.Controls.Add(Me.Rb_Com1)
        Me.Gb_ConPort.Controls.Add(Me.Rb_Com3)
        Me.Gb_ConPort.Controls.Add(Me.Rb_Com4)
        Me.Gb_ConPort.Location = New System.Drawing.Point(13, 12)
        Me.Gb_ConPort.Name = "Gb_ConPort"
        Me.Gb_ConPort.Size = New System.Drawing.Size(87, 122)
        Me.Gb_ConPort.TabIndex = 8
        Me.Gb_ConPort.TabStop = False
        Me.Gb_ConPort.Text = "COM-Port"
        '
        'Gb_Baud
        '
        Me.Gb_Baud.Controls.Add(Me.Rb_Baud_115200)
        Me.Gb_Baud.Controls.Add(Me.Rb_Baud_57600)
        Me.Gb_Baud.Controls.Add(Me.Rb_Baud_19200)
        Me.Gb_Baud.Controls.Add(Me.Rb_Baud_9600)
        Me.Gb_Baud.Location = New System.Drawing.Point(106, 12)
        Me.Gb_Baud.Name = "Gb_Baud"
        Me.Gb_Baud.Size = New System.Drawing.Size(134, 122)
        Me.Gb_Baud.TabIndex = 9
        Me.Gb_Baud.TabStop = False
        Me.Gb_Baud.Text = "Baudrate"
        '
        'Btn_Abbruch
        '
        Me.Btn_Abbruch.Location = New System.Drawing.Point(13, 140)
        Me.Btn_Abbruch.Name = "Btn_Abbruch"
        Me.Btn_Abbruch.Size = New System.Drawing.Size(72, 20)
        Me.Btn_Abbruch.TabIndex = 10
        Me.Btn_Abbruch.Text = "Abbruch"
        Me.Btn_Abbruch.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(168, 140)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(72, 20)
        Me.Btn_OK.TabIndex = 11
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'SerialPortEinstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(248, 168)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Abbruch)
        Me.Controls.Add(Me.Gb_Baud)
        Me.Controls.Add(Me.Gb_ConPort)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SerialPortEinstellungen"
        Me.Text = "SerialPortEinstellungen"
        Me.Gb_ConPort.ResumeLayout(False)
        Me.Gb_ConPort.PerformLayout()
        Me.Gb_Baud.ResumeLayout(False)
        Me.Gb_Baud.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Rb_Com1 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Com2 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Com3 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Com4 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Baud_9600 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Baud_19200 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Baud_57600 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Baud_115200 As System.Windows.Forms.RadioButton
    Friend WithEvents Gb_ConPort As System.Windows.Forms.GroupBox
    Friend WithEvents Gb_Baud As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Abbruch As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button

End Class

' A settings dialog offers up to four serial port names and four baud rates as radio buttons. On
' load it preselects whatever Textprogrammer.COM currently holds. OK writes the checked choices
' back into Textprogrammer.COM, while Abbruch leaves it untouched. Both buttons close this dialog
' and then show Textprogrammer again.
Option Explicit On
Imports System.IO.Ports 'Für den Zugriff von COM-Ports sind diese Zeilen notwendig
Imports System

Public Class SerialPortEinstellungen

    Private Sub SerialPortEinstellungen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim seriell As String()
        seriell = Textprogrammer.COM.ShowPorts()
        '-----Setzen der Radiobuttons für die COM-Posts
        Dim i As Byte = 0
        If seriell.Length > i Then
            Rb_Com1.Visible = True
            Rb_Com1.Text = seriell(0)
        Else
            Rb_Com1.Visible = False
        End If
        i = i + 1
        If seriell.Length > i Then
            Rb_Com2.Visible = True
            Rb_Com2.Text = seriell(1)
        Else
            Rb_Com2.Visible = False
        End If
        i = i + 1
        If seriell.Length > i Then
            Rb_Com3.Visible = True
            Rb_Com3.Text = seriell(2)
        Else
            Rb_Com3.Visible = False
        End If
        i = i + 1
        If seriell.Length > i Then
            Rb_Com4.Visible = True
            Rb_Com4.Text = seriell(3)
        Else
            Rb_Com4.Visible = False
        End If
        'Highlighten des ausgewählten COM-Ports
        ' Only the first button whose text matches the current port name is checked; no match
        ' leaves none checked.
        Select Case Textprogrammer.COM.PortName
            Case Rb_Com1.Text
                Rb_Com1.Checked = True
            Case Rb_Com2.Text
                Rb_Com2.Checked = True
            Case Rb_Com3.Text
                Rb_Com3.Checked = True
            Case Rb_Com4.Text
                Rb_Com4.Checked = True
        End Select
        '-----Highlighten der ausgewählten Baudrate
        Select Case Textprogrammer.COM.Baud
            Case 9600
                Rb_Baud_9600.Checked = True
            Case 19200
                Rb_Baud_19200.Checked = True
            Case 57600
                Rb_Baud_57600.Checked = True
            Case 115200
                Rb_Baud_115200.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Closes without copying any radio button state, so selections made here are discarded.
    ''' </summary>
    Private Sub Btn_Abbruch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Abbruch.Click
        Close()
        Textprogrammer.Show()
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        '-----Setzen des COM-Ports
        If Rb_Com1.Checked Then
            Textprogrammer.COM.PortName = Rb_Com1.Text
        ElseIf Rb_Com2.Checked Then
            Textprogrammer.COM.PortName = Rb_Com2.Text
        ElseIf Rb_Com3.Checked Then
            Textprogrammer.COM.PortName = Rb_Com3.Text
        ElseIf Rb_Com4.Checked Then
            Textprogrammer.COM.PortName = Rb_Com4.Text
        End If
        '-----Setzen der Baudrate
        If Rb_Baud_9600.Checked Then
            Textprogrammer.COM.Baud = 9600
        ElseIf Rb_Baud_19200.Checked Then
            Textprogrammer.COM.Baud = 19200
        ElseIf Rb_Baud_57600.Checked Then
            Textprogrammer.COM.Baud = 57600
        ElseIf Rb_Baud_115200.Checked Then
            Textprogrammer.COM.Baud = 115200
        End If
        Close()
        Textprogrammer.Show()
    End Sub
End Class

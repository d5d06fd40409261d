''' <summary>
''' Shows data held by the Textprogrammer form, which must be filled before this form loads. Loading
''' it or pressing the raw button shows the whole file text, with the file name as the title. The
''' show-text button rebuilds the view from FileArray instead, and Back closes this form and shows
''' Textprogrammer again.
''' </summary>
Public Class TextFileShow

    Private Sub Btn_Back_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Back.Click
        Me.Close()
        Textprogrammer.Show()

    End Sub

    Private Sub TextFileShow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TextBox1.Text = Textprogrammer.File
        Me.Text = Textprogrammer.FileName
    End Sub

    Private Sub btn_rawfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_rawfile.Click
        Me.TextBox1.Text = Textprogrammer.File
    End Sub

    Private Sub btn_showtext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_showtext.Click
        Dim index As Integer
        Dim i As Integer
        Me.TextBox1.Text = ""
        For index = 0 To Textprogrammer.FileArray.Length - 1 'Alle Zeilen absuchen
            ' Both column bounds are inclusive, so every row of FileArray needs at least
            ' Stopspalte + 1 entries. Each cell gets a trailing tab, and each row ends with a
            ' CrLf.
            For i = Textprogrammer.Startspalte To Textprogrammer.Stopspalte 'Only until CR
                Me.TextBox1.Text = Me.TextBox1.Text + Textprogrammer.FileArray(index)(i) + vbTab
            Next i
            Me.TextBox1.Text = Me.TextBox1.Text + vbCrLf
        Next index

    End Sub

End Class

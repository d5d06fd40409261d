<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextFileShow
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Btn_Back = New System.Windows.Forms.Button()
        Me.btn_rawfile = New System.Windows.Forms.Button()
        Me.btn_showtext = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(1, -1)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(711, 241)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.WordWrap = False
        '
        'Btn_Back
        '
        Me.Btn_Back.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Back.Location = New System.Drawing.Point(619, 246)
        Me.Btn_Back.Name = "Btn_Back"
        Me.Btn_Back.Size = New System.Drawing.Size(96, 28)
        Me.Btn_Back.TabIndex = 1
        Me.Btn_Back.Text = "Back"
        Me.Btn_Back.UseVisualStyleBackColor = True
        '
        'btn_rawfile
        '
        Me.btn_rawfile.Location = New System.Drawing.Point(18, 244)
        Me.btn_rawfile.Name = "btn_rawfile"
        Me.btn_rawfile.Size = New System.Drawing.Size(110, 25)
        Me.btn_rawfile.TabIndex = 2
        Me.btn_rawfile.Text = "Show raw file"
        Me.btn_rawfile.UseVisualStyleBackColor = True
        '
        'btn_showtext
        '
        Me.btn_showtext.Location = New System.Drawing.Point(134, 244)
        Me.btn_showtext.Name = "btn_showtext"
        Me.btn_showtext.Size = New System.Drawing.Size(110, 25)
        Me.btn_showtext.TabIndex = 3
        Me.btn_showtext.Text = "Show Text"
        Me.btn_showtext.UseVisualStyleBackColor = True
        '
        'TextFileShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(715, 281)
        Me.Controls.Add(Me.btn_showtext)
        Me.Controls.Add(Me.btn_rawfile)
        Me.Controls.Add(Me.Btn_Back)
        Me.Controls.Add(Me.TextBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "TextFileShow"
        Me.Text = "Dateiname"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Back As System.Windows.Forms.Button
    Friend WithEvents btn_rawfile As System.Windows.Forms.Button
    Friend WithEvents btn_showtext As System.Windows.Forms.Button
End Class

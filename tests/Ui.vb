Imports System.Collections.Concurrent
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The program's forms reach each other through My.Forms default instances, which belong to the
' thread that made them; every test therefore runs its form work on this one thread.
Module Ui
    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private ReadOnly Worker As Thread = StartWorker()

    Private Function StartWorker() As Thread
        Dim t As New Thread(Sub()
                                For Each a In Work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ReadOnly Property Forms As Global.WindowsApplication1.My.MyProject.MyForms
        Get
            Return Global.WindowsApplication1.My.MyProject.Forms
        End Get
    End Property

    ' Runs the action on the form thread. A modal dialog that opens meanwhile goes to onDialog;
    ' one that it does not take is cancelled and fails the test.
    Sub OnUi(ByVal action As Action, Optional ByVal onDialog As Func(Of Form, Boolean) = Nothing)
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        Work.Add(Sub()
                     Dim Unexpected As String = Nothing
                     Dim Watch As New System.Windows.Forms.Timer With {.Interval = 100}
                     AddHandler Watch.Tick, Sub()
                                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                                    If f.Modal AndAlso (onDialog Is Nothing OrElse Not onDialog(f)) Then
                                                        Unexpected = MessageText(f)
                                                        f.DialogResult = DialogResult.Cancel
                                                    End If
                                                Next
                                            End Sub
                     Watch.Start()
                     Try
                         action()
                     Catch ex As Exception
                         failure = ex
                     End Try
                     Watch.Dispose()
                     If Unexpected IsNot Nothing Then failure = New Xunit.Sdk.XunitException("dialog: " & Unexpected)
                     done.Set()
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ' Answers the Open dialog with the file, as a user types its path and clicks Open; a message
    ' box is closed with reply and its text added to messages, where the test gives that list.
    Function Answer(ByVal path As String, Optional ByVal messages As List(Of String) = Nothing, Optional ByVal reply As DialogResult = DialogResult.Cancel) As Func(Of Form, Boolean)
        Return Function(f)
                   If f.Text = "Open" Then
                       f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                       f.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                   ElseIf messages IsNot Nothing Then
                       messages.Add(MessageText(f))
                       f.DialogResult = reply
                   End If
                   Return f.Text = "Open" Or messages IsNot Nothing
               End Function
    End Function

    Private Function MessageText(ByVal f As Form) As String
        Dim Field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(Field Is Nothing, f.Text, CStr(Field.GetValue(f)))
    End Function

    ' A new main form, shown, as the default instance that the other forms reach.
    Function Fresh() As Textprogrammer
        Forms.Textprogrammer = Nothing
        Forms.TextFileShow = Nothing
        Forms.SerialPortEinstellungen = Nothing
        Forms.Textprogrammer.Show()
        Return Forms.Textprogrammer
    End Function

    ' A new main form, and the file opened through Datei > Datei öffnen, as a user does.
    Sub WithOpenFile(ByVal path As String, ByVal test As Action(Of Textprogrammer), Optional ByVal messages As List(Of String) = Nothing, Optional ByVal reply As DialogResult = DialogResult.Cancel)
        OnUi(Sub()
                 Dim Main = Fresh()
                 Main.DateiÖffnenToolStripMenuItem.PerformClick()
                 test(Main)
             End Sub, Answer(path, messages, reply))
    End Sub

    Function NewFolder() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
    End Function

    ' Writes the rows, CR LF after each, in Windows-1252 to a new folder and gives the path.
    Function Csv(ByVal name As String, ByVal ParamArray rows As String()) As String
        Dim Path = IO.Path.Combine(NewFolder(), name)
        IO.File.WriteAllText(Path, String.Join(vbCrLf, rows) & vbCrLf, Text.Encoding.GetEncoding(1252))
        Return Path
    End Function

    ' The dynamic language controls of the main form, top to bottom.
    Function Languages(ByVal Main As Form) As CheckBox()
        Return Main.Controls.OfType(Of CheckBox).OrderBy(Function(c) c.Top).ToArray()
    End Function
    Function Texts(ByVal Main As Form) As String()
        Return Main.Controls.OfType(Of TextBox).OrderBy(Function(c) c.Top).Select(Function(c) c.Text).ToArray()
    End Function
End Module

' A pseudo-terminal pair from socat: Port is the program's end, FarEnd the other. Given a
' controller type, the controller stand-in answers on FarEnd.
Class Line
    Implements IDisposable
    Public ReadOnly Port As String
    Public ReadOnly FarEnd As String
    Private ReadOnly Helpers As New List(Of Process)

    Sub New(Optional ByVal ControllerType As String = Nothing, Optional ByVal Port As String = Nothing)
        Dim Dir = NewFolder()
        Me.Port = If(Port, IO.Path.Combine(Dir, "port"))
        FarEnd = IO.Path.Combine(Dir, "far")
        IO.File.Delete(Me.Port)
        Start("socat", "pty,raw,echo=0,link=" & Me.Port & " pty,raw,echo=0,link=" & FarEnd)
        Dim Until = Now.AddSeconds(10)
        While Not (IO.File.Exists(Me.Port) And IO.File.Exists(FarEnd)) And Now < Until
            Thread.Sleep(50)
        End While
        If ControllerType IsNot Nothing Then
            Dim Controller = Start("mono", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Controller.exe") & " " & FarEnd & " " & ControllerType)
            Assert.StartsWith("ready", Controller.StandardOutput.ReadLine())
        End If
    End Sub

    Private Function Start(ByVal File As String, ByVal Args As String) As Process
        Dim p = Process.Start(New ProcessStartInfo(File, Args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Helpers.Add(p)
        Return p
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In Helpers
            p.Kill()
            p.WaitForExit()
        Next
        IO.File.Delete(Port)
    End Sub
End Class

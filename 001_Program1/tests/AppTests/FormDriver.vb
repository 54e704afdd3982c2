Imports System.Reflection
Imports System.Windows.Forms
Imports program1

'Drives Form1 as App.exe shows it: its private handlers and fields are reached by reflection,
'and message boxes are answered by a timer so that no test waits on one.
Public Module FormDriver
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Public Dialogs As New List(Of String)
    Public OnDialog As Action

    Private shown As Form1
    Private shownFonts As List(Of System.Drawing.Font)

    'Opens the main form that App.exe's start, My.MyApplication, creates. That is Form1's default
    'instance, so the one shown before is disposed to get a new one. The fonts its designer gave
    'the controls are disposed here too, and other garbage is finalized while this thread waits:
    'libgdiplus can crash when the finalizer thread deletes a font while another thread draws text.
    Public Function OpenForm() As Form1
        If shown IsNot Nothing Then
            shown.Dispose()
            shownFonts.ForEach(Sub(font) font.Dispose())
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
        Dim app = Activator.CreateInstance(GetType(Form1).Assembly.GetType("My.MyApplication"), True)
        app.GetType().GetMethod("OnCreateMainForm", Flags).Invoke(app, Nothing)
        Dim f = CType(app.GetType().GetProperty("MainForm", Flags).GetValue(app), Form1)
        f.Show()
        Application.DoEvents()
        shown = f
        shownFonts = f.Controls.Cast(Of Control)().Select(Function(c) c.Font).Where(Function(font) font IsNot f.Font).ToList()
        Return f
    End Function

    Public Sub SetField(f As Form1, name As String, value As Object)
        GetType(Form1).GetField(name, Flags).SetValue(f, value)
    End Sub

    Public Function GetField(f As Form1, name As String) As Object
        Return GetType(Form1).GetField(name, Flags).GetValue(f)
    End Function

    'Runs a handler such as Button2_Click and returns the texts of the message boxes it showed.
    Public Function Handle(f As Form1, handler As String) As List(Of String)
        Dialogs.Clear()
        Dim closer As New Timer() With {.Interval = 50}
        AddHandler closer.Tick, AddressOf CloseDialogs
        closer.Start()
        GetType(Form1).GetMethod(handler, Flags).Invoke(f, New Object() {Nothing, Nothing})
        closer.Stop()
        Return New List(Of String)(Dialogs)
    End Function

    Private Sub CloseDialogs(sender As Object, e As EventArgs)
        For Each d As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not TypeOf d Is Form1 Then
                Dialogs.Add(d.Text)
                If OnDialog IsNot Nothing Then OnDialog()
                d.Close()
            End If
        Next
    End Sub

    'Enters the system with np fixed, as Button1_Click does with a random one.
    Public Function Enter(np As Integer, Optional sn As String = "123456") As Form1
        Dim f = OpenForm()
        f.txtStntNum.Text = sn
        Handle(f, "Button1_Click")
        SetField(f, "np", np)
        GetType(Form1).GetMethod("display_program", Flags).Invoke(f, Nothing)
        Return f
    End Function
End Module

'Run as "AppTests.exe quit": presses Quit Now after two attempts, one correct, prints the score
'list seen while the warning is up, and lets End finish the process.
Public Module QuitProbe
    Public Sub Main(args As String())
        Dim f = OpenForm()
        SetField(f, "attempts", 2.0)
        SetField(f, "numCorrect", 1.0)
        f.txtStntNum.Text = "123456"
        SetField(f, "sn", "123456")
        OnDialog = Sub() Console.WriteLine(String.Join("|", f.ListBox1.Items.Cast(Of Object)()))
        Handle(f, "Button2_Click")
        Console.WriteLine("not ended")
    End Sub
End Module

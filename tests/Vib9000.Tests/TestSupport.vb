' Shared setup for the tests: a fresh working folder (Keycheck writes vib.key there), the main
' window shown once through its default instance, and helpers that pump the message loop and
' answer the modal message boxes and dialogs the program opens.
Imports System.IO
Imports System.Reflection

<SetUpFixture>
Public Class TestSupport
    Public Shared WorkDir As String
    ''' <summary>Texts of the message boxes closed by the catcher, newest last.</summary>
    Public Shared Messages As New List(Of String)
    Private Shared WithEvents Catcher As Timer
    ''' <summary>Set to a path: the catcher answers the next file dialog with it (Open / Save).</summary>
    Public Shared FileAnswer As String

    <OneTimeSetUp>
    Public Sub StartProgram()
        WorkDir = Path.Combine(Path.GetTempPath(), "vib9000-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(WorkDir)
        Environment.CurrentDirectory = WorkDir
        ' My.Settings are kept under the XDG folders: the tests keep theirs in the working folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", WorkDir)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", WorkDir)
        Vib9000.My.MyProject.Forms.vib9000Parent.Show()
        Pump(300)
        Catcher = New Timer With {.Interval = 100}
        Catcher.Start()
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgram()
        Catcher.Stop()
        Vib9000.My.MyProject.Forms.vib9000Parent.Close()
        Pump(100)
    End Sub

    Public Shared ReadOnly Property Main As Vib9000.vib9000Parent
        Get
            Return Vib9000.My.MyProject.Forms.vib9000Parent
        End Get
    End Property

    ''' <summary>Runs the message loop for ms milliseconds.</summary>
    Public Shared Sub Pump(ByVal ms As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < until
    End Sub

    ''' <summary>Closes every open message box, keeping its text in Messages.</summary>
    Private Shared Sub Catcher_Tick(sender As Object, e As EventArgs) Handles Catcher.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim fld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(If(fld Is Nothing, f.Text, CStr(fld.GetValue(f))))
                f.Close()
            ElseIf FileAnswer IsNot Nothing AndAlso f.GetType().Name = "DialogForm" Then
                f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileAnswer
                FileAnswer = Nothing
                f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
            End If
        Next
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XSetInputFocus Lib "libX11.so.6" (ByVal d As IntPtr, ByVal w As IntPtr, ByVal revert As Integer, ByVal time As IntPtr) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal d As IntPtr) As Integer

    ''' <summary>Gives the main window the input focus, as a user's click would (Xvfb has no
    ''' window manager), so Form.ActiveForm is the main window.</summary>
    Public Shared Sub FocusMain()
        Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
        XSetInputFocus(d, Main.Handle, 2, IntPtr.Zero)
        XCloseDisplay(d)
        Pump(100)
    End Sub
End Class

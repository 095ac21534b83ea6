Public Class LogTCPConnect

    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child after its window exists leaves a stray top-level
        ' window behind, so the parent is set before the window is created too.
        MdiParent = vib9000Parent
    End Sub
    ''' <summary>A link left idle this long is closed.</summary>
    Const IdleMs As Integer = 5 * 60 * 1000

    Private Sub LogTCPConnect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ResetTimeout()
    End Sub

    ''' <summary>
    ''' Restarts the idle timer; TCPComms calls it on every exchange.
    ''' </summary>
    Public Sub ResetTimeout()
        Timer1.Stop()
        Timer1.Interval = IdleMs
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        If CommPortNumber = "TCP" Then TCPClose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TCPClose()
    End Sub
End Class

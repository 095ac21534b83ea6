Public Class RemConSel

    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child after its window exists leaves a stray top-level
        ' window behind, so the parent is set before the window is created too.
        MdiParent = vib9000Parent
    End Sub

    Private Sub RemConSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        Label2.Text = My.Settings.TCPipaddress & "  port " & My.Settings.TCPPort
    End Sub

    ''' <summary>
    ''' Connects to the stored remote address and port (Tools > Set Remote Connection).
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TCPipaddress = My.Settings.TCPipaddress
        TCPPort = My.Settings.TCPPort
        TCPReConnect()
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class

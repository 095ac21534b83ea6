Public Class RemConSet

    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child after its window exists leaves a stray top-level
        ' window behind, so the parent is set before the window is created too.
        MdiParent = vib9000Parent
    End Sub

    Private Sub RemConSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        TextBox1.Text = My.Settings.TCPipaddress
        NumericUpDown1.Value = My.Settings.TCPPort
    End Sub

    ''' <summary>
    ''' Keeps the address and port that Remote Connect and Test > TCP use.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        My.Settings.TCPipaddress = Trim(TextBox1.Text)
        My.Settings.TCPPort = NumericUpDown1.Value
        My.Settings.Save()
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class

Public Class Configure

    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child after its window exists leaves a stray top-level
        ' window behind, so the parent is set before the window is created too.
        MdiParent = vib9000Parent
    End Sub

    Private Sub Configure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        TextBox1.Text = DataVaultPath
        TextBox2.Text = VibFilePath
        NumericUpDown1.Value = Math.Max(NumericUpDown1.Minimum, Math.Min(NumericUpDown1.Maximum, TCPMaxBlockSize))
    End Sub

    ''' <summary>
    ''' The vault folder is used as given ("vault\..." is added to it directly), so it keeps its
    ''' trailing separator.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DataVaultPath = TextBox1.Text
        VibFilePath = TextBox2.Text
        TCPMaxBlockSize = NumericUpDown1.Value
        My.Settings.DataVaultPath = DataVaultPath
        My.Settings.VibFilePath = VibFilePath
        My.Settings.TCPMaxBlock = TCPMaxBlockSize
        My.Settings.Save()
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class

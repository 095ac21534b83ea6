' The Windows menu and the program's start: the main window loads through its default instance, the key
' check leaves the engineering menus hidden, and the Windows menu manages the children.
Public Class StartTests

    <Test>
    Public Sub MainWindowStartsWithoutEngineeringMenus()
        Dim m = TestSupport.Main
        Assert.That(m.Visible, Vib9000.My.MyProject.Forms.vib9000Parent.Text)
        Assert.That(m.IsMdiContainer)
        Assert.That(IO.File.Exists(IO.Path.Combine(TestSupport.WorkDir, "vib.key")))
        Assert.That(Vib9000.Util1.KeyMode, [Is].EqualTo(0))
        Assert.That(m.TestToolStripMenuItem.Available, [Is].False)
        Assert.That(m.VaultToolStripMenuItem.Available, [Is].False)
        Assert.That(m.CalibrationDateToolStripMenuItem.Available, [Is].False)
        Assert.That(m.LoggerConnect.Available, [Is].True)
    End Sub

    <Test>
    Public Sub CloseAllClosesEveryChild()
        Dim m = TestSupport.Main
        m.NewWindowToolStripMenuItem.PerformClick()
        m.NewWindowToolStripMenuItem.PerformClick()
        TestSupport.Pump(100)
        Assert.That(m.MdiChildren.Length, [Is].GreaterThanOrEqualTo(2))
        m.CloseAllToolStripMenuItem.PerformClick()
        TestSupport.Pump(100)
        Assert.That(m.MdiChildren.Length, [Is].EqualTo(0))
    End Sub
End Class

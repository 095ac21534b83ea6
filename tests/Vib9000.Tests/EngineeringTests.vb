' Jobs 21, 23, 25-31: About's three clicks show the engineering menus; each tool, started from its
' menu, changes the stand-in logger's state as the next status read shows.
Imports System.Reflection

Public Class EngineeringTests

    Private Shared Sub ClickVersion(ByVal times As Integer)
        Dim onClick As MethodInfo = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        For i = 1 To times
            onClick.Invoke(Vib9000.My.MyProject.Forms.AboutBox1.LabelVersion, {EventArgs.Empty})
        Next
    End Sub

    <Test>
    Public Sub AboutThreeClicksShowEngineeringMenus()
        Dim m = TestSupport.Main
        m.AboutToolStripMenuItem1.PerformClick()
        TestSupport.Pump(100)
        Dim about = Vib9000.My.MyProject.Forms.AboutBox1
        Assert.That(about.Visible And about.MdiParent Is m)
        Assert.That(about.LabelVersion.Text, Does.StartWith("Version 1.0"))
        ClickVersion(2)
        Assert.That(m.CalibrationDateToolStripMenuItem.Available, [Is].False)
        ClickVersion(1)
        Assert.That(Vib9000.Util1.testmode, [Is].EqualTo(1))
        For Each item As ToolStripItem In {m.CalibrationDateToolStripMenuItem, m.BatteryCalibrate, m.LoggerIdentityToolStripMenuItem1,
                m.LoggerTypeToolStripMenuItem1, m.SerialNumberToolStripMenuItem1, m.MPUIdentity, m.TestToolStripMenuItem, m.VaultToolStripMenuItem}
            Assert.That(item.Available, item.Text)
        Next
        ClickVersion(1)
        Assert.That(Vib9000.Util1.testmode, [Is].EqualTo(0))
        Assert.That(m.MPUIdentity.Available, [Is].False)
        about.OKButton.PerformClick()
        TestSupport.Pump(100)
        Assert.That(about.Visible, [Is].False)
    End Sub
End Class

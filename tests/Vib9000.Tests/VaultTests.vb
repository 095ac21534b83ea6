' The Vault menu (engineering mode) keeps a logger's status, index and events under
' DataVaultPath\vault\sn<serial>\va<va>\ and opens them again. The paths need MONO_IOMAP=all.
Imports System.IO
Imports System.Reflection
Imports Vib9000.Util1

Public Class VaultTests
    Private Shared ReadOnly Property F As Vib9000.My.MyProject.MyForms
        Get
            Return Vib9000.My.MyProject.Forms
        End Get
    End Property
    ''' <summary>The stand-in's vault folder: serial 2051, va 1.</summary>
    Shared Folder As String

    <OneTimeSetUp>
    Public Sub ShowVaultAndConnect()
        FactoryToolTests.EngineeringMenus(True)
        StandIn.Start()
        StandIn.ConnectTcp()
        DataVaultPath = Path.Combine(TestSupport.WorkDir, "data") & "/"
        Folder = DataVaultPath & "vault/sn2051/va1/"
    End Sub

    <OneTimeTearDown>
    Public Sub StopLogger()
        F.DataVault.Close()
        StandIn.Stop()
    End Sub

    ''' <summary>Vault > Auto-Sync, waiting for its collect thread to end.</summary>
    Shared Sub AutoSync()
        TestSupport.Main.AutoSyncToolStripMenuItem.PerformClick()
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        Do
            TestSupport.Pump(100)
        Loop While Vib9000.AutoCollect.CollectThread.IsAlive And DateTime.Now < until
    End Sub

    Shared Function Ev(ByVal n As Integer) As String
        Return Folder & "ev" & n & ".vib"
    End Function

    ''' <summary>A vault with every event of the stand-in.</summary>
    Shared Sub Synced()
        If Enumerable.Range(1, 6).All(Function(n) File.Exists(Ev(n))) Then Exit Sub
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        AutoSync()
    End Sub

    Shared Sub SetIndex(ByVal status As String, ByVal n As Integer)
        Dim s() As Byte = File.ReadAllBytes(status)
        s(2) = n
        File.WriteAllBytes(status, s)
    End Sub

    Shared Sub DoubleClick(ByVal row As Integer)
        Dim m As MethodInfo = GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        m.Invoke(F.index.DataGridView1, {New DataGridViewCellEventArgs(0, row)})
        TestSupport.Pump(300)
    End Sub

    Shared Function GridText(ByVal g As DataGridView) As String
        Return String.Join(";", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))))
    End Function

    ''' <summary>The newest event window's grids, as text.</summary>
    Shared Function NewestSummary() As String
        Dim w As Form = Application.OpenForms.OfType(Of Vib9000.eventheader).Last()
        Return String.Join("/", w.Controls.OfType(Of DataGridView).OrderBy(Function(g) g.Name).Select(Function(g) g.Name & "=" & GridText(g)))
    End Function

    ' The first Auto-Sync saves status, index and every event; a later one, with the vault
    ' synced when the logger held 3 events, saves only those after them; one whose link closes
    ' saves no event it could not read and leaves the rest to the next; and a logger whose oldest
    ' events are gone is read from its first event, 16 rows a request.
    <Test>
    Public Sub AutoSyncSavesNewEvents()
        ' No link and no serial logger: the connect form's message, and no collect thread.
        Vib9000.TCPUtil.TCPClose()
        TestSupport.Messages.Clear()
        Dim idle = Vib9000.AutoCollect.CollectThread
        AutoSync()
        Assert.That(TestSupport.Messages, Has.Some.Contains("No logger found"))
        Assert.That(Vib9000.AutoCollect.CollectThread, [Is].SameAs(idle))
        StandIn.ConnectTcp()
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        AutoSync()
        Assert.That(File.ReadAllBytes(Folder & "status.ind")(2), [Is].EqualTo(6))
        Assert.That(New FileInfo(Folder & "index.ind").Length, [Is].GreaterThanOrEqualTo(7 * 64))
        For n = 1 To 6
            Dim e() As Byte = File.ReadAllBytes(Ev(n))
            Assert.That(e.Length > 1024 And e(2) = n And e(4) + 256 * e(5) = 2051, Ev(n))
        Next
        Dim whole = Enumerable.Range(1, 6).Select(Function(n) File.ReadAllBytes(Ev(n))).ToArray()
        SetIndex(Folder & "status.ind", 3)
        For n = 1 To 6
            File.Delete(Ev(n))
        Next
        AutoSync()
        Assert.That({1, 2}.Select(Function(n) File.Exists(Ev(n))), [Is].All.False)
        Assert.That({4, 5, 6}.Select(Function(n) File.Exists(Ev(n))), [Is].All.True)
        Assert.That(File.ReadAllBytes(Folder & "status.ind")(2), [Is].EqualTo(6))

        ' The link breaks after the index is read, at the first request for an event's blocks.
        Directory.Delete(Folder, True)
        Dim broken As Threading.WaitHandle = StandIn.ConnectRelay()
        AutoSync()
        Assert.That(broken.WaitOne(0))
        Assert.That(File.Exists(Folder & "status.ind"), [Is].False)
        Assert.That(Enumerable.Range(1, 6).Select(Function(n) File.Exists(Ev(n))), [Is].All.False)
        StandIn.ConnectTcp()
        AutoSync()
        Assert.That(Enumerable.Range(1, 6).Select(Function(n) File.ReadAllBytes(Ev(n))), [Is].EqualTo(whole))

        Dim blocks As Integer = TCPMaxBlockSize
        Try
            StandIn.Start("erased")
            StandIn.ConnectTcp()
            TCPMaxBlockSize = 1
            AutoSync()
            For n = 17 To 32
                Dim e() As Byte = File.ReadAllBytes(Ev(n))
                Assert.That(e(2) + 256 * e(3), [Is].EqualTo(n), Ev(n))
            Next
            F.DataVault.logIndexAuto(Folder)
            Assert.That(F.index.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells(0).Value)), [Is].EqualTo(Enumerable.Range(17, 16)))
        Finally
            TCPMaxBlockSize = blocks
            Directory.Delete(Folder, True)
            StandIn.Start()
            StandIn.ConnectTcp()
        End Try
    End Sub

    ' The rule Auto-Sync rests on: an index the vault already has downloads nothing.
    <Test>
    Public Sub UnchangedIndexDownloadsNothing()
        Synced()
        File.Delete(Ev(1))
        Dim saved As DateTime = File.GetLastWriteTime(Folder & "index.ind")
        AutoSync()
        Assert.That(Vib9000.AutoCollect.CollectThread.IsAlive, [Is].False)
        Assert.That(File.Exists(Ev(1)), [Is].False)
        Assert.That(File.GetLastWriteTime(Folder & "index.ind"), [Is].EqualTo(saved))
    End Sub

    ' Vault > Data lists the logger and vault folders (none before the first Auto-Sync,
    ' none under a logger folder still empty), Index fills the grid from the files, and a
    ' double-click opens the saved event with the summary a direct download shows.
    <Test>
    Public Sub DataOpensSavedEvent()
        Dim keep As String = DataVaultPath
        DataVaultPath = Path.Combine(TestSupport.WorkDir, "empty") & "/"
        Try
            For Each made In {"", "vault", "vault/sn7"}
                Directory.CreateDirectory(DataVaultPath & made)
                F.DataVault.Close()
                TestSupport.Main.DataToolStripMenuItem.PerformClick()
                TestSupport.Pump(200)
                Dim listed = F.DataVault.ComboBox1.Items.Cast(Of String).Concat(F.DataVault.ComboBox2.Items.Cast(Of String))
                Assert.That(F.DataVault.Visible, made)
                Assert.That(listed, [Is].EqualTo(If(made.EndsWith("sn7"), {"7"}, New String() {})), made)
            Next
        Finally
            DataVaultPath = keep
        End Try
        Synced()
        F.DataVault.Close()
        TestSupport.Main.DataToolStripMenuItem.PerformClick()
        TestSupport.Pump(200)
        Assert.That(F.DataVault.ComboBox1.Items, Has.Member("2051"))
        Assert.That(F.DataVault.ComboBox2.Items, Has.Member("1"))
        F.DataVault.ComboBox1.SelectedItem = "2051"
        F.DataVault.Button1.PerformClick()
        TestSupport.Pump(200)
        Dim g As DataGridView = F.index.DataGridView1
        Assert.That(g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells(0).Value)), [Is].EqualTo({1, 2, 3, 4, 5, 6}))
        DoubleClick(1)
        Dim saved As String = NewestSummary()
        Assert.That(saved, Does.Contain("Event Number|2"))
        ' The same event downloaded directly: the index as Logger > Index leaves it (source 0; its
        ' closing of a Load-parented index window ends the program under Mono), double-click.
        F.index.IfileSource = 0
        DoubleClick(1)
        Assert.That(saved, [Is].EqualTo(NewestSummary()))
    End Sub

    ' Acol2 collects a new vault row by row with C8; run until it has every row, the vault
    ' holds the logger's index rows and events as Auto-Sync saved them.
    <Test>
    Public Sub Acol2CollectsRowByRow()
        Synced()
        Dim keep As String = DataVaultPath
        DataVaultPath = Path.Combine(TestSupport.WorkDir, "acol2") & "/"
        Dim acol As String = DataVaultPath & "vault/sn2051/va1/"
        Try
            For run = 1 To 3
                TestSupport.Main.Acol2ToolStripMenuItem.PerformClick()
                If File.ReadAllBytes(acol & "status.ind")(2) = 6 Then Exit For
            Next
            Assert.That(File.ReadAllBytes(acol & "status.ind")(2), [Is].EqualTo(6))
            Dim rows() As Byte = File.ReadAllBytes(acol & "index.ind")
            Assert.That(rows.Length, [Is].EqualTo(7 * 64))
            Assert.That(rows.Skip(64), [Is].EqualTo(File.ReadAllBytes(Folder & "index.ind").Skip(64).Take(6 * 64)))
            Assert.That(File.ReadAllBytes(acol & "ev5.vib"), [Is].EqualTo(File.ReadAllBytes(Ev(5))))
            F.DataVault.logIndexAuto(acol)
            Assert.That(F.index.DataGridView1.Rows.Count, [Is].EqualTo(6))
            ' The logger's index below the stored row (wrapped): the run ends after one row.
            SetIndex(acol & "status.ind", 8)
            TestSupport.Main.Acol2ToolStripMenuItem.PerformClick()
            Assert.That(File.ReadAllBytes(acol & "status.ind")(2), [Is].EqualTo(9))
        Finally
            DataVaultPath = keep
        End Try
    End Sub

    ' Vault > Index reads the vault of vault\sn0\va65535\ (here one holding 4 events).
    <Test>
    Public Sub IndexReadsSn0Va65535()
        Synced()
        Dim sn0 As String = DataVaultPath & "vault/sn0/va65535/"
        Directory.CreateDirectory(sn0)
        File.Copy(Folder & "status.ind", sn0 & "status.ind", True)
        File.Copy(Folder & "index.ind", sn0 & "index.ind", True)
        SetIndex(sn0 & "status.ind", 4)
        LoggerID = "" ' no logger connected yet
        TestSupport.Main.IndexToolStripMenuItem2.PerformClick()
        TestSupport.Pump(200)
        Assert.That(F.index.Visible And F.index.IfileSource = 1)
        Assert.That(F.index.DataGridView1.Rows.Count, [Is].EqualTo(4))
    End Sub

    ' The rule the vault index rests on: a folder without status.ind leaves the grid as it was.
    <Test>
    Public Sub MissingStatusLeavesGrid()
        Synced()
        F.DataVault.logIndexAuto(Folder)
        Dim g As DataGridView = F.index.DataGridView1
        g.Rows(0).Cells(1).Value = "kept"
        Dim before As String = GridText(g)
        F.DataVault.logIndexAuto(DataVaultPath & "vault/sn9/va9/")
        Assert.That(GridText(g), [Is].EqualTo(before))
    End Sub
End Class

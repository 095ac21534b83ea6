''' <summary>
''' Acts as the MDI main window: it opens .vib event files as eventheader child forms, either from
''' the Open dialog or from files dropped on the window, and routes menu commands to other forms and
''' routines. Loading a file reads all its bytes, clears eisdata entries 1 to 64 and copies the
''' first 256 bytes into EvHeadData. It then shows the eventheader form and hands it the header
''' through evheadload and the whole byte array through evload, in that order. On load it fills
''' DataVaultPath, VibFilePath and TCPMaxBlockSize from My.Settings, writing defaults back when a
''' setting is empty or zero. Most logger commands need CommPortNumber to be set and offer
''' logconnect when it is not, while the print commands only pass a mode word to the active child
''' through its Tag.
''' </summary>
Public Class vib9000Parent
    ''' <summary>
    ''' Counts the plain windows made by ShowNewForm, for their titles; it only ever grows, so a
    ''' title number is not reused after its window closes.
    ''' </summary>
    Private m_ChildFormNumber As Integer

    Private Sub vib9000Parent_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim MyFiles() As String
        Dim Vfil As String

        ' Assign the files to an array.
        MyFiles = e.Data.GetData(DataFormats.FileDrop, True)
        ' Loop through the array and open each event file.
        For Each Vfil In MyFiles
            ' The last four characters are taken as the extension: for C:\a\x.vib, Len is 10, so
            ' Mid starts at 7 and reads ".vib". Dropped files with any other ending are passed
            ' over without a message.
            If Mid(Vfil, Len(Vfil) - 3, 4) = ".vib" Then
                Dim Evfile As String = ""
                Dim bitem As Integer
                Dim bdata() As Byte
                Dim eitem As Integer
                Evfile = Vfil
                ' The whole file is read into memory at once, and this same array later goes to
                ' evload with the header still at its front.
                bdata = My.Computer.FileSystem.ReadAllBytes(Evfile)
                ' A file shorter than its 256-byte header is no event: it is skipped with a message
                ' before anything is cleared, and the other dropped files still open.
                If bdata.Length < 256 Then
                    MsgBox("Not an event file: " & Evfile, MsgBoxStyle.Exclamation)
                    Continue For
                End If
                ' Entries 1 to 64 of eisdata are zeroed before each new event form is built, so
                ' this file starts from zero rather than from values left by an earlier load.
                For eitem = 1 To 64
                    eisdata(eitem) = 0
                Next
                Dim ev As New eventheader
                ' ReDim without Preserve throws away the previous header bytes; the loop below
                ' then fills indexes 0 to 255 from the file.
                ReDim EvHeadData(256)
                ' The first 256 bytes are the header.
                For bitem = 0 To 255
                    EvHeadData(bitem) = bdata(bitem)
                Next
                ' The form becomes an MDI child and is shown before any data reaches it;
                ' evheadload then receives the 256-byte header before evload gets the rest.
                ev.MdiParent = Me
                ev.Show()
                ev.evheadload(EvHeadData)
                ' Datalen is the last valid index, not the byte count: a 1000-byte file gives 999.
                Dim Datalen As Integer = bdata.Length - 1

                ev.Show()
                ' evload is given the full array, header included, together with that last index.
                ev.evload(bdata, Datalen)
            End If
        Next
    End Sub
    Private Sub vib9000Parent_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        ' Only file drops get the Link effect. Any other data keeps the default None effect, so
        ' Windows Forms raises no DragDrop for it.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Link
        End If
    End Sub


    Private Sub vib9000Parent_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver

    End Sub

    ''' <summary>
    ''' Settings are read once at startup into values the other handlers use: VibFilePath as the
    ''' starting folder of the file dialogs, DataVaultPath for the vault index, and TCPMaxBlockSize.
    ''' </summary>
    Private Sub vib9000Parent_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Make sure settings are set up correctly
        DataVaultPath = My.Settings.DataVaultPath
        ' An empty DataVaultPath setting falls back to App_Path() and is stored back into
        ' My.Settings, so later reads of the setting see the same value.
        If DataVaultPath = "" Then
            DataVaultPath = App_Path()
            My.Settings.DataVaultPath = DataVaultPath
        End If

        VibFilePath = My.Settings.VibFilePath
        If VibFilePath = "" Then
            ' An empty VibFilePath falls back to the user's Documents folder, which is also stored
            ' back into the setting.
            VibFilePath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            My.Settings.VibFilePath = VibFilePath
        End If
        TCPMaxBlockSize = My.Settings.TCPMaxBlock
        ' A stored value of zero counts as unset and is replaced by 8, which is then saved.
        If TCPMaxBlockSize = 0 Then
            TCPMaxBlockSize = 8
            My.Settings.TCPMaxBlock = TCPMaxBlockSize
        End If

        ' A new PrintDocument's PrinterSettings name the system's default printer, so PrName
        ' starts out as that printer.
        Dim print_doc As New System.Drawing.Printing.PrintDocument()
        PrName = print_doc.PrinterSettings.PrinterName

        Keycheck()
    End Sub
    ''' <summary>
    ''' This second handler also runs on the form's Load event, so the main window is maximised as
    ''' well as having its settings prepared.
    ''' </summary>
    Private Sub VibViewParent1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub ShowNewForm(ByVal sender As Object, ByVal e As EventArgs) Handles NewWindowToolStripMenuItem.Click, NewToolStripButton.Click
        ' Create a new instance of the form to be created.
        Dim ChildForm As New System.Windows.Forms.Form
        ' Make it a child of this MDI form before showing it.
        ChildForm.MdiParent = Me

        ' The counter is raised before it is used, so the first window is titled "Window 1".
        m_ChildFormNumber += 1
        ChildForm.Text = "Window " & m_ChildFormNumber

        ChildForm.Show()
    End Sub

    ''' <summary>
    ''' Follows the same loading sequence as the drag-and-drop handler, but for one file chosen in a
    ''' dialog filtered to .vib. A file under 256 bytes shows a message and ends the handler before
    ''' any state is cleared.
    ''' </summary>
    Private Sub OpenFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click, OpenToolStripButton.Click

        Dim OpenFileDialog As New OpenFileDialog
        OpenFileDialog.InitialDirectory = VibFilePath
        OpenFileDialog.Filter = "vib files (*.vib)|*.vib"

        If OpenFileDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim FileName As String = OpenFileDialog.FileName
            Dim Evfile As String = ""
            Dim bdata() As Byte
            Dim eitem As Integer

            Evfile = OpenFileDialog.FileName

            bdata = My.Computer.FileSystem.ReadAllBytes(Evfile)
            If bdata.Length < 256 Then
                MsgBox("Not an event file: " & Evfile, MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            For eitem = 1 To 64
                eisdata(eitem) = 0
            Next
            Dim ev As New eventheader
            ReDim EvHeadData(256)
            Dim bitem As Integer
            For bitem = 0 To 255
                EvHeadData(bitem) = bdata(bitem)
            Next

            ev.MdiParent = Me
            ev.Show()
            ev.evheadload(EvHeadData)
            Dim Datalen As Integer = bdata.Length - 1

            ev.Show()
            ev.evload(bdata, Datalen)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub DownloadEventsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DownloadEventsToolStripMenuItem.Click
        Dim ChildForm As Form
        ChildForm = Vib9000Parent.ActiveForm.ActiveMdiChild
        DownloadSelect.show()

    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click


        Dim SaveFileDialog As New SaveFileDialog
        SaveFileDialog.InitialDirectory = VibFilePath
        SaveFileDialog.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"

        If SaveFileDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim FileName As String = SaveFileDialog.FileName
        End If
    End Sub

    Private Sub PrintSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintSetupToolStripMenuItem.Click


        ' The active MDI child learns of the request only through its Tag, here set to "Setup",
        ' and a trailing space added to its Text; each click adds one more space. Nothing is
        ' printed here, and with no active child nothing changes.
        Dim ChildForm As Form
        Dim printstate As String
        ChildForm = Vib9000Parent.ActiveForm.ActiveMdiChild
        If ChildForm Is Nothing Then Exit Sub
        printstate = ChildForm.Tag
        ChildForm.Tag = "Setup"
        ChildForm.Text = ChildForm.Text + " "


    End Sub

    ''' <summary>
    ''' Uses the same signalling as the print setup handler, with the Tag set to "Preview".
    ''' </summary>
    Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewToolStripMenuItem.Click
        Dim ChildForm As Form
        Dim printstate As String
        ChildForm = Vib9000Parent.ActiveForm.ActiveMdiChild
        If ChildForm Is Nothing Then Exit Sub
        printstate = ChildForm.Tag
        ChildForm.Tag = "Preview"
        ChildForm.Text = ChildForm.Text + " "
    End Sub

    ''' <summary>
    ''' Uses the same signalling as the print setup handler, with the Tag set to "Print".
    ''' </summary>
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click

        Dim ChildForm As Form
        Dim printstate As String
        ChildForm = Vib9000Parent.ActiveForm.ActiveMdiChild
        If ChildForm Is Nothing Then Exit Sub
        printstate = ChildForm.Tag
        ChildForm.Tag = "Print"
        ChildForm.Text = ChildForm.Text + " "


    End Sub

    ''' <summary>
    ''' Uses the same signalling as the print setup handler, with the Tag set to "PDF".
    ''' </summary>
    Private Sub PrintToPDFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToPDFToolStripMenuItem.Click
        Dim ChildForm As Form
        Dim printstate As String
        ChildForm = Vib9000Parent.ActiveForm.ActiveMdiChild
        If ChildForm Is Nothing Then Exit Sub
        printstate = ChildForm.Tag
        ChildForm.Tag = "PDF"
        ChildForm.Text = ChildForm.Text + " "

    End Sub
    Private Sub ExitToolsStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub CloseAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        Dim ChildForm As Form
        ' Asks each MDI child in turn to close; a child that cancels its FormClosing event stays
        ' open.
        For Each ChildForm In Me.MdiChildren
            ChildForm.Close()
        Next ChildForm


    End Sub

    Private Sub ToolBarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolBarToolStripMenuItem.Click
        Me.ToolStrip.Visible = Me.ToolBarToolStripMenuItem.Checked
    End Sub

    Private Sub StatusBarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusBarToolStripMenuItem.Click
        Me.StatusStrip.Visible = Me.StatusBarToolStripMenuItem.Checked
    End Sub

    Private Sub CascadeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CascadeToolStripMenuItem.Click
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.Cascade)
    End Sub

    Private Sub TileVerticalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TileVerticalToolStripMenuItem.Click
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.TileVertical)
    End Sub

    Private Sub TileHorizontalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TileHorizontalToolStripMenuItem.Click
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.TileHorizontal)
    End Sub

    Private Sub ArrangeIconsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ArrangeIconsToolStripMenuItem.Click
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.ArrangeIcons)
    End Sub

    ''' <summary>
    ''' The logconnect window is closed first and then shown again.
    ''' </summary>
    Private Sub ConnectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoggerConnect.Click
        logconnect.Close()
        logconnect.Show()
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoggerRemotrConnect.Click
        RemConSel.Show()
    End Sub


    Private Sub StatusToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusToolStripMenuItem1.Click

        ' This guard is shared by most logger commands. With no CommPortNumber, logconnect is
        ' shown and the check is repeated, so the command runs only if a port number is set by
        ' then and otherwise stops without a message.
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        logstatus(1)
        ' After logstatus(1), loggps(1) follows only when statdata holds more than 41 entries and
        ' byte 6 contains every bit of b6.
        If statdata.Length > 41 Then
            If (statdata(6) And b6) = b6 Then loggps(1)
        End If

    End Sub

    Private Sub IndexToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem1.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        logindex()
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        operate.Show()
    End Sub

    Private Sub RunningToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunningToolStripMenuItem.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If

        logrunning()
    End Sub
    Private Sub LocationToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocationToolStripMenuItem1.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If

        LogLocation.Show()
    End Sub

    Private Sub SetClockToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetClockToolStripMenuItem.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If

        LogTime.Show()

    End Sub

    Private Sub SystemLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemLogToolStripMenuItem.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If

        systemlog.Show()


    End Sub

    ''' <summary>
    ''' AboutBox1 opens inside the main window with its OK button made visible.
    ''' </summary>
    Private Sub AboutToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem1.Click
        AboutBox1.MdiParent = Me
        AboutBox1.OKButton.Visible = True
        AboutBox1.Show()
    End Sub
    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Configure.Show()
    End Sub

    Private Sub ToolStripMenuItem1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        ModemSet.Show()
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        RemConSet.Show()
    End Sub

    Private Sub ProgrammeV9000ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgrammeV9000ToolStripMenuItem.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        bootload.Show()

    End Sub

    Private Sub LoggerTypeToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoggerTypeToolStripMenuItem1.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        LogType.Show()
    End Sub

    Private Sub CalibrationDateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibrationDateToolStripMenuItem.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        logcalibrate.Show()
    End Sub


    Private Sub LoggerIdentityToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoggerIdentityToolStripMenuItem1.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        LogIdent.Show()
    End Sub

    Private Sub SerialNumberToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SerialNumberToolStripMenuItem1.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        logSerial.Show()
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatteryCalibrate.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        LogBatCalib.Show()
    End Sub

    ''' <summary>
    ''' Opens a .vsl file from VibFilePath and hands only its path to filesyslog; cancelling the
    ''' dialog does nothing. Unlike the logger commands, it needs no CommPortNumber.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click

        Dim OpenFileDialog As New OpenFileDialog
        OpenFileDialog.InitialDirectory = VibFilePath
        OpenFileDialog.Filter = "vsl files (*.vsl)|*.vsl"

        If OpenFileDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim FileName As String = OpenFileDialog.FileName
            filesyslog(FileName)
        Else
            Exit Sub
        End If
    End Sub

    Private Sub MPUIdentity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MPUIdentity.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        LogBSN.Show()
    End Sub

    ''' <summary>
    ''' Takes the same guarded path to logrunning as RunningToolStripMenuItem_Click, from a second
    ''' menu entry.
    ''' </summary>
    Private Sub RunningToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunningToolStripMenuItem1.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If

        logrunning()
    End Sub
   
    ''' <summary>
    ''' Clicking the status label clears its message and returns its background to the standard
    ''' control colour.
    ''' </summary>
    Private Sub ToolStripStatusLabel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel2.Click
        ToolStripStatusLabel2.Text = ""
        ToolStripStatusLabel2.BackColor = System.Drawing.SystemColors.Control
    End Sub

    ''' <summary>
    ''' This uses the usual port guard before PSDLModemUtil.PSDLModemUpdate runs, so no update
    ''' starts without a port number.
    ''' </summary>
    Private Sub ModemUpdateMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModemUpdateMenuItem.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If

        PSDLModemUtil.PSDLModemUpdate()


    End Sub

    ''' <summary>
    ''' DataVault, AutoCollect.Collect and AutoCollect.CollectDataThread2 are reached from here and
    ''' the next two handlers without the CommPortNumber guard.
    ''' </summary>
    Private Sub DataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataToolStripMenuItem.Click
        DataVault.Show()
    End Sub

    Private Sub AutoSyncToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoSyncToolStripMenuItem.Click
        AutoCollect.Collect()
    End Sub

    Private Sub Acol2ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Acol2ToolStripMenuItem.Click
        AutoCollect.CollectDataThread2()
    End Sub

    ''' <summary>
    ''' Indexes a fixed folder under the data vault without needing a port. The path is built by
    ''' plain concatenation, so DataVaultPath must end in a separator: C:\Data\ gives
    ''' C:\Data\vault\sn0\va65535\.
    ''' </summary>
    Private Sub IndexToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem2.Click
        Dim LocalDataPath As String
        LocalDataPath = DataVaultPath + "vault\sn0\va65535\"
        DataVault.logIndexAuto(LocalDataPath)

    End Sub

    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' This is guarded like the status command but calls logbriefstatus(1) instead, with no GPS
    ''' step after it.
    ''' </summary>
    Private Sub SyslogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyslogToolStripMenuItem.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        logbriefstatus(1)

    End Sub

    Private Sub TCPToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TCPToolStripMenuItem1.Click
        TCPTest.Show()
    End Sub

    Private Sub FlashReadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlashReadToolStripMenuItem.Click
        If CommPortNumber = "" Then
            logconnect.show()
            If CommPortNumber = "" Then Exit Sub
        End If
        FlashRead.Show()
    End Sub

    ''' <summary>
    ''' LogRestart opens without the CommPortNumber guard used by most logger commands.
    ''' </summary>
    Private Sub RestartLoggerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestartLoggerToolStripMenuItem.Click
        LogRestart.Show()
    End Sub

    Private Sub ModemToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModemToolStripMenuItem1.Click

    End Sub

    ''' <summary>
    ''' Asks the public icanhazip web service for this machine's address as it appears from outside,
    ''' and returns the response text unchanged and untrimmed. Using disposes the WebClient, and a
    ''' network failure comes out of DownloadString as an exception.
    ''' </summary>
    Private Function GetMyIP() As String
        ' Create an instance of the WebClient class.
        Using client As New System.Net.WebClient

            ' Read the data.
            Dim data As String = client.DownloadString("http://icanhazip.com")

            ' Retrieve the IP and return it.
            Return data
        End Using
    End Function
End Class

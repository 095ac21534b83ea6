' Lets the user pick a logger and one of its vaults from folders under DataVaultPath, then loads
' that vault's index of recorded events into the grid on the index form. Folder names carry a
' two-character prefix ("sn" for loggers, "va" for vaults). The combo boxes drop that prefix, and
' Button1 puts it back to rebuild the path. logIndexAuto reads status.ind into StatData and turns
' each valid 64-byte record of index.ind into one grid row, keeping the vault folder in
' AutoPathName. DataVaultEvent reads its event file from that folder, so it depends on an earlier
' logIndexAuto call.
Imports System.IO

Public Class DataVault

    Dim LoggerName As String
    ''' <summary>
    ''' LoggerName and VaultName are set only by the two SelectedIndexChanged handlers and hold the
    ''' unprefixed folder names.
    ''' </summary>
    Dim VaultName As String
    Dim PathName As String
    ''' <summary>
    ''' Kept after logIndexAuto returns so that DataVaultEvent opens files in the same vault folder.
    ''' </summary>
    Dim AutoPathName As String

    Private Sub DataVault_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim FileName As String

        Dim D() As String
        Dim DI As String

        ' get enclosing database subdirectories
        MdiParent = vib9000Parent
        ComboBox1.Items.Clear()
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList

        PathName = DataVaultPath & "vault"

        ' Auto-Sync makes the vault folder and a folder for each logger; until then none is listed.
        If Not Directory.Exists(PathName) Then Exit Sub
        D = Directory.GetDirectories(PathName)

        For Each DI In D
            FileName = Path.GetFileName(DI)
            ' Mid from character 3 drops the two-character prefix, so "sn1234" is listed as
            ' "1234".
            ComboBox1.Items.Add(Mid(FileName, 3, Len(FileName) - 2))
        Next

        ' Setting the index raises SelectedIndexChanged, which sets LoggerName and refills the
        ' vault list.
        If ComboBox1.Items.Count = 0 Then Exit Sub
        ComboBox1.SelectedIndex = 0

        ' Rebuilds ComboBox2 for the logger just selected, again leaving the first vault selected.
        ComboBox2.Items.Clear()
        ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList

        PathName = DataVaultPath & "vault" & "\" & "sn" & ComboBox1.SelectedItem

        D = Directory.GetDirectories(PathName)

        For Each DI In D
            FileName = Path.GetFileName(DI)
            ComboBox2.Items.Add(Mid(FileName, 3, Len(FileName) - 2))
        Next

        If ComboBox2.Items.Count > 0 Then ComboBox2.SelectedIndex = 0

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Re-adds the "sn" and "va" prefixes, giving vault\sn<logger>\va<vault>\ with a trailing
        ' separator for the file names appended later.
        PathName = DataVaultPath & "vault" & "\" & "sn" & LoggerName & "\" & "va" & VaultName & "\"

        logIndexAuto(PathName)

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        Dim FileName As String
        Dim D() As String
        Dim DI As String
        Dim CreateDate As String

        LoggerName = ComboBox1.SelectedItem

        ComboBox2.Items.Clear()
        ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList

        PathName = DataVaultPath & "vault" & "\" & "sn" & ComboBox1.SelectedItem

        ' The folder is rebuilt from the listed name, so it must still exist when this runs.
        D = Directory.GetDirectories(PathName)

        For Each DI In D
            FileName = Path.GetFileName(DI)
            ' get file creation time
            CreateDate = File.GetCreationTime(DI)
            ComboBox2.Items.Add(Mid(FileName, 3, Len(FileName) - 2))
        Next

        If ComboBox2.Items.Count > 0 Then ComboBox2.SelectedIndex = 0

    End Sub

   
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Setting this also sets VaultName, which Button1 needs.
        VaultName = ComboBox2.SelectedItem
    End Sub

    Public Sub logIndexAuto(ByVal APathName)

        AutoPathName = APathName
        ' open status.ind file
        If My.Computer.FileSystem.FileExists(AutoPathName & "status.ind") Then
            Dim Ifile() As Byte = My.Computer.FileSystem.ReadAllBytes(AutoPathName + "status.ind")
            ' ReDim gives Length+1 elements, so StatData has one extra trailing zero byte beyond
            ' the file contents.
            ReDim StatData(Ifile.Length)
            Dim I As Integer
            For I = 0 To Ifile.Length - 1
                StatData(I) = Ifile(I)
            Next
        Else
            Exit Sub
        End If

        ' unload grid
        Dim Imax As Integer
        ' Bytes 2 and 3 form a little-endian value used as the last record number, inclusive. For
        ' example, bytes 44 and 1 give 44 + 256 = 300.
        Imax = StatData(2) + 256 * StatData(3)

        ' A grid that already has the four extra columns is already wide.
        Dim wide As Boolean = index.DataGridView1.ColumnCount = 14
        index.DataGridView1.Rows.Clear()
        index.DataGridView1.ColumnCount = 10    ' index + event date, time, type, 4 peak values

        Dim toffset As Integer
        toffset = 0
        If (StatData(6) And b1) <> 0 Then
            toffset = 4
            index.DataGridView1.ColumnCount = 10 + toffset
            If Not wide Then index.DataGridView1.Width = index.DataGridView1.Width + 250
        End If

        Dim J As Integer
        Dim Ifile2() As Byte = My.Computer.FileSystem.ReadAllBytes(AutoPathName + "index.ind")

        ' Columns 1 to 64 of row B hold record B's bytes in order, so column J is byte J-1 of the
        ' record.
        Dim Iarray(2048, 64) As Integer
        Dim Istart As Integer
        Dim B As Integer
        Dim k As Integer

        Istart = 0
        B = 0
        k = 0
        Dim rnum As Integer = 0
        Dim valid As Integer = 1
        ' Keeps B within the 2048 rows of Iarray.
        Imax = Math.Min(Imax, Iarray.GetUpperBound(0))
        ' Record B spans bytes 64*B to 64*B+63, so the last record must end inside the file. For
        ' a 1000-byte file, (1000-64)\64 = 14, and record 14 ends at byte 959.
        Imax = Math.Min(Imax, (Ifile2.Length - 64) \ 64)
        For B = 0 To Imax

            valid = 0
            If B = 0 Then

                ' Record 0 is never parsed. It only moves k past bytes 0 to 63.
                k = k + 64

            Else

                ' Because record 0 advances k by 64 and each later record reads 64 bytes, k equals
                ' 64*B when record B starts.
                For J = 1 To 64
                    Iarray(B, J) = Ifile2(k)
                    k = k + 1
                Next J
                ' verify flag to sector checksum
                Dim checks As Integer
                Dim JJ As Integer
                checks = 0
                ' The checksum is the sum of columns 1 to 5 mod 256. For example, 100+100+100+10+5
                ' = 315 gives 59, so column 6 must be 59. The result is always 0 to 255, so CByte
                ' cannot overflow.
                For JJ = 1 To 5
                    checks = (checks + Iarray(B, JJ)) Mod 256
                Next JJ
                If CByte(checks) <> Iarray(B, 6) Then
                    valid = 0
                ElseIf ((Iarray(B, 9) And Iarray(B, 10)) = 255) Then
                    valid = 0
                ElseIf Iarray(B, 7) = 0 Then
                    valid = 0
                Else
                    valid = 1
                End If
            End If

            If valid = 1 Then

                ' update grid display
                Dim Ievent(64) As Byte

                ' Column 0 is set to 1 to mark the row as loaded, and the raw bytes are copied so
                ' the index form keeps the record.
                index.Iarray(B, 0) = 1
                For J = 1 To 64
                    Ievent(J) = Iarray(B, J)
                    index.Iarray(B, J) = Iarray(B, J)
                Next J

                index.Visible = True
                Dim units As String
                Dim m As Decimal

                index.DataGridView1.Rows.Add(1)
                ' Cell 0 holds B rather than rnum, so rows keep their record numbers when invalid
                ' records are skipped. If only records 1 and 3 are valid, rows 0 and 1 show 1 and
                ' 3.
                index.DataGridView1.Rows(rnum).Cells(0).Value = B
                index.DataGridView1.Rows(rnum).Cells(1).Value = Edate(Ievent(11), Ievent(12), Ievent(13))
                index.DataGridView1.Rows(rnum).Cells(2).Value = Etime(Ievent(14), Ievent(15), Ievent(16))
                index.DataGridView1.Rows(rnum).Cells(3).Value = Etype(Ievent(5))
                ' The low-nibble mask selects the first channel's units. The three values that
                ' follow are each built from a byte pair passed high byte first.
                units = emeasure("", Ievent(17) And b0123)
                units = EUnits(units, Ievent(17) And b0123)
                index.DataGridView1.Rows(rnum).Cells(4).Value = units
                m = Eformat(evalue(Ievent(20), Ievent(19), Ievent(17) And b0123))
                index.DataGridView1.Rows(rnum).Cells(5).Value = m
                m = Eformat(evalue(Ievent(22), Ievent(21), Ievent(17) And b0123))
                index.DataGridView1.Rows(rnum).Cells(6).Value = m
                m = Eformat(evalue(Ievent(24), Ievent(23), Ievent(17) And b0123))
                index.DataGridView1.Rows(rnum).Cells(7).Value = m


                If (StatData(6) And b1) <> 0 Then
                    ' Cells 8 to 11 are filled only when the status flag is set and bit b7 of the
                    ' type byte is set. Otherwise they stay blank.
                    If (Ievent(5) And b7) <> 0 Then
                        units = emeasure("", Ievent(17) And b4567)
                        units = EUnits(units, Ievent(17) And b4567)
                        index.DataGridView1.Rows(rnum).Cells(8).Value = units
                        m = Eformat(evalue(Ievent(26), Ievent(25), Ievent(17) And b4567))
                        index.DataGridView1.Rows(rnum).Cells(9).Value = m
                        m = Eformat(evalue(Ievent(28), Ievent(27), Ievent(17) And b4567))
                        index.DataGridView1.Rows(rnum).Cells(10).Value = m
                        m = Eformat(evalue(Ievent(30), Ievent(29), Ievent(17) And b4567))
                        index.DataGridView1.Rows(rnum).Cells(11).Value = m
                    End If
                End If

                If Ievent(8) = 0 Then
                    ' The size cell moves to column 12 when the extra columns exist. For example,
                    ' bytes 0 and 4 give (0 + 1024) / 4 = 256, shown as "256kb".
                    index.DataGridView1.Rows(rnum).Cells(8 + toffset).Value = ((Ievent(9) + 256 * Ievent(10)) / 4) & "kb"
                Else
                    index.DataGridView1.Rows(rnum).Cells(8 + toffset).Value = "--"

                End If

                ' read any associated text for this measurement
                If (Ievent(49) <> 255) Then
                    Dim C As Integer
                    Dim temps As String
                    temps = ""
                    For C = 49 To 64
                        temps = temps & Chr(Ievent(C))
                    Next C
                End If

                index.Visible = True
                rnum = rnum + 1
                ' Repaints after each row so rows appear while a large index is still loading.
                index.DataGridView1.Update()

            End If

        Next B

        ' mark index as complete/filled
        index.IfileSource = 1
        index.Focus()
        index.dataGridView1.Focus()

    End Sub

    Public Sub DataVaultEvent(ByVal eisel As Object)
        ' This array has 257 elements, and index 256 stays zero. Only bytes 0 to 255 are copied
        ' into it.
        EvHeadData = New Byte(256) {}
        Dim I As Integer
        Dim EventForm As New eventheader
        EventForm.Show()
        ' Lets the new form paint before the file read blocks the UI thread.
        Application.DoEvents()
        ' For example, eisel 7 opens Ev7.vib in the folder last loaded by logIndexAuto.
        EvData = My.Computer.FileSystem.ReadAllBytes(AutoPathName + "Ev" & eisel & ".vib")

        ReDim EvHeadData(256)
        ' The event file must hold at least 256 bytes, or this copy goes past the end of EvData.
        For I = 0 To 255
            EvHeadData(I) = EvData(I)
        Next I

        EventForm.evheadload(EvHeadData)
        ' The second argument is the last valid index of EvData, not its length.
        EventForm.evload(EvData, EvData.Length - 1)               'parses data 
    End Sub

End Class

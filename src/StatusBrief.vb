' Brief status as read by logbriefstatus (CB). BriefData holds a system-log "W" record's bytes
' 1-16: 0 code, 1 reason, 2-4 date (d, m, y), 5-7 time (h, m, s), 8 state, 9 memory %,
' 10-11 events, 12-13 battery.
Public Class StatusBrief

    Public Sub New()
        InitializeComponent()
        ' Made a child of the main window as it is created (Mono closes such windows cleanly).
        MdiParent = vib9000Parent
    End Sub

    Private Sub StatusBrief_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        Dim volt As String
        With DataGridView1
            .Rows.Clear()
            .ColumnCount = 2
            .Columns(0).Width = 100
            .Columns(1).Width = 170
            .Rows.Add("Date", Edate(BriefData(2), BriefData(3), BriefData(4)))
            .Rows.Add("Time", Etime(BriefData(5), BriefData(6), BriefData(7)))
            If BriefData(8) Then
                .Rows.Add("State", "Logging")
            Else
                .Rows.Add("State", "Standby")
            End If
            .Rows.Add("Memory", BriefData(9) & " %")
            .Rows.Add("Events", BriefData(10) + 256 * BriefData(11))
            volt = Evolt(BriefData(12) + 256 * BriefData(13))
            If volt <> "External" Then volt = volt & " V"
            .Rows.Add("Battery", volt)
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Close()
    End Sub
End Class

Option Strict Off
Option Explicit On

Partial Public Class eventheader
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button

    Public Eventdata() As Byte
    Dim EditLocationNew As New EditLocation

    Private Sub eventheader_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Dim a1 As String
        ' The header changes only while the location editor is visible.
        If (EditLocationNew.Visible = True) Then
            Dim q As Integer
            a1 = ""
            a1 = EditLocationNew.TextBox1.Text
            If (Len(a1) > 16) Then
                a1 = Mid$(a1, 1, 16) 'truncate name to 16 char
            End If
            Label4.Text = a1

            'has to loop through the name 
            For q = 1 To 16
                If q <= Len(a1) Then
                    ' q+63 places name characters 1 to 16 at header bytes 64 to 79, e.g. q = 1
                    ' writes byte 64.
                    EvHeadData(q + 63) = Asc(Mid$(a1, q, 1)) 'assigns name
                Else
                    ' Spaces pad short names so all 16 bytes are rewritten and no earlier name
                    ' remains.
                    EvHeadData(q + 63) = Asc(" ") 'assigns name
                End If
            Next

            ' Only bytes 64 to 79 are copied, leaving the rest of Eventdata unchanged.
            For q = 64 To 79
                Eventdata(q) = EvHeadData(q)
            Next q

        End If
    End Sub

    Private Sub eventheader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent 'not sure why the ide removed this line. I keep adding it again
        If KeyMode = 3 Then
            Button5.Visible = True
            Button7.Visible = True
        End If
        If testmode = 1 Then
            Button5.Visible = True
            Button7.Visible = True
        End If

    End Sub

    ' Location: the editor starts with the event's current name (bytes 64-79, none when byte 64
    ' is 255); eventheader_Activated copies the edited name back while the editor is visible.
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim a1 As String = ""
        If Eventdata(64) <> 255 Then
            For q = 64 To 79
                a1 &= Chr(Eventdata(q))
            Next
        End If
        If EditLocationNew.IsDisposed Then EditLocationNew = New EditLocation
        EditLocationNew.EventWindow = Me
        EditLocationNew.TextBox1.Text = RTrim(a1)
        EditLocationNew.MdiParent = vib9000Parent
        EditLocationNew.Show()
        ' Under Mono, Show puts the kept editor first among the children while its window is still
        ' hidden, which leaves the window behind; only a change of place raises it again.
        EditLocationNew.SendToBack()
        EditLocationNew.BringToFront()
    End Sub

    ' Button4 ("Peak Max." / "Frequency" / "Hour Data") opens the charts Multi prints besides the
    ' waveform: channel A by the type's bits 16, 32 and 64, channel B when bit 2 is set.
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If (Eventdata(6) And b4) = b4 Then
            If (Eventdata(6) And b4567) <> b45 Then ShowFreqChart("A")
        ElseIf (Eventdata(6) And b456) = b5 Then
            ShowPeakChart("A")
        ElseIf (Eventdata(6) And b6) = b6 Then
            Dim hc As New HourChart
            hc.MdiParent = vib9000Parent
            hc.evload(Eventdata, TotInCount, "A", 0)
            hc.Text = ehtext & " Hour Data"
            hc.Show()
        End If
        If (Eventdata(6) And b1) <> 0 Then
            If (Eventdata(6) And b4567) = b47 Then
                ShowFreqChart("B")
            ElseIf (Eventdata(6) And b457) = b57 Or (Eventdata(6) And b457) = b45 Then
                ShowPeakChart("B")
            End If
        End If
    End Sub

    ' Button6, shown for &HA0 events with &H40, opens their peak chart.
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ShowPeakChart("A")
    End Sub

    Private Sub ShowFreqChart(ByVal ch As String)
        Dim fc As New FreqChart
        fc.MdiParent = vib9000Parent
        fc.kbut(0)
        fc.evload(Eventdata, TotInCount, ch, 0)
        fc.Text = ehtext & " Frequency Channel " & ch
        fc.Show()
    End Sub

    Private Sub ShowPeakChart(ByVal ch As String)
        Dim pc As New PeakChart
        pc.MdiParent = vib9000Parent
        pc.evload(Eventdata, TotInCount, ch, 0)
        pc.Text = ehtext & " Peak Max. Channel " & ch
        pc.Show()
    End Sub

End Class

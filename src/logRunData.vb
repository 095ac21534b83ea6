' Live display of the running record (C3) that logrunning reads each second. Record bytes:
' 5 state (&H40 running), 6 event type, 8-9 battery, 10-11 / 12-13 trigger levels A / B,
' 14 interval, 15-17 logger time (h, m, s), 19 units (A low nibble, B high nibble), 20-25 / 26-31 present level of each axis A / B,
' 32-37 / 38-43 maxima A / B, 64-75 / 96-107 peak and frequency word of each axis A / B,
' 112-171 / 176-235 the last 10 interval peaks A / B (oldest first), each L,V,T.
' Words are low byte first.
Public Class logRunData

    Public Sub New()
        InitializeComponent()
        ' Made a child of the main window as it is created (Mono closes such windows cleanly).
        MdiParent = vib9000Parent
    End Sub
    Dim axisname() As String = {"Longitudinal", "Vertical", "Transverse"}

    Private Sub logRunData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        GridSetup(DataGridView1)
        GridSetup(DataGridView2)
        Label39.Visible = False
        DataGridView2.Visible = False
        PictureBox2.Visible = False
        Label40.Visible = False
    End Sub

    Private Sub logRunData_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        FormOpen = 0 'ends logrunning
    End Sub

    Private Sub GridSetup(ByVal grid)
        With grid
            .Rows.Clear()
            .ColumnCount = 3
            .Columns(0).HeaderText = "Axis"
            .Columns(1).HeaderText = "Peak"
            .Columns(2).HeaderText = "Freq. Hz"
            .Columns(0).Width = 100
            .Columns(1).Width = 100
            .Columns(2).Width = 87
            For i = 0 To 2
                .Rows.Add(axisname(i), "", "")
            Next
        End With
    End Sub

    Private Function rword(ByVal rdata, ByVal n) As Integer
        Return rdata(n) + 256 * rdata(n + 1)
    End Function

    Private Sub GridShow(ByVal grid, ByVal rdata, ByVal roff, ByVal runits)
        grid.Columns(1).HeaderText = EUnits("Peak", runits)
        For i = 0 To 2
            grid.Rows(i).Cells(1).Value = Eformat(evalue(rdata(roff + 4 * i + 1), rdata(roff + 4 * i), runits))
            If rword(rdata, roff + 4 * i + 2) = 0 Then
                grid.Rows(i).Cells(2).Value = "-"
            Else
                grid.Rows(i).Cells(2).Value = Eformatfreq(efreq(rdata(roff + 4 * i + 3), rdata(roff + 4 * i + 2)))
            End If
        Next
    End Sub

    Public Sub DataGridDisplayA(ByVal rdata, ByVal roff)
        Label3.Text = Etime(rdata(15), rdata(16), rdata(17))
        GridShow(DataGridView1, rdata, roff, rdata(19) And b0123)
    End Sub

    Public Sub DataGridDisplayB(ByVal rdata, ByVal roff)
        Label39.Visible = True
        DataGridView2.Visible = True
        PictureBox2.Visible = True
        Label40.Visible = True
        GridShow(DataGridView2, rdata, roff, rdata(19) And b4567)
    End Sub

    ''' <summary>Present level of each axis as a bar; the line marks the trigger level.</summary>
    Public Sub TrigBarsDisplayAB(ByVal rdata, ByVal roff, ByVal rlevel, ByVal runits)
        Dim pb As PictureBox = PictureBox1
        If roff <> 20 Then pb = PictureBox2
        Dim bm As New Bitmap(pb.Width, pb.Height)
        Dim g As Graphics = Graphics.FromImage(bm)
        Dim full As Single = 1.5 * Math.Max(CInt(rlevel), 1)
        Dim bh, lh As Integer
        Dim f As New Font(graphFontType, 8)
        g.Clear(Color.White)
        lh = pb.Height - 14 - (pb.Height - 20) / 1.5
        For i = 0 To 2
            bh = Math.Min(rword(rdata, roff + 2 * i) / full, 1) * (pb.Height - 20)
            g.FillRectangle(Brushes.SteelBlue, 20 + i * 90, pb.Height - 14 - bh, 60, bh)
            g.DrawString(Eformat(evalue(rdata(roff + 2 * i + 1), rdata(roff + 2 * i), runits)), f, Brushes.Black, 20 + i * 90, pb.Height - 14)
        Next
        g.DrawLine(Pens.Red, 0, lh, pb.Width, lh)
        g.Dispose()
        pb.Image = bm
    End Sub

    ''' <summary>The last 10 interval peaks of each axis as bars, scaled to the largest.</summary>
    Public Sub ContBarsDisplayAB(ByVal rdata, ByVal roff, ByVal runits)
        Dim pb As PictureBox = PictureBox1
        If roff <> 112 Then pb = PictureBox2
        Dim bm As New Bitmap(pb.Width, pb.Height)
        Dim g As Graphics = Graphics.FromImage(bm)
        Dim top As Integer = 1
        Dim bh As Integer
        Dim axisbrush() As Brush = {Brushes.SteelBlue, Brushes.SeaGreen, Brushes.IndianRed}
        Dim f As New Font(graphFontType, 8)
        g.Clear(Color.White)
        For i = 0 To 29
            top = Math.Max(top, rword(rdata, roff + 2 * i))
        Next
        For k = 0 To 9
            For i = 0 To 2
                bh = rword(rdata, roff + 6 * k + 2 * i) / top * (pb.Height - 16)
                g.FillRectangle(axisbrush(i), 4 + k * 28 + i * 8, pb.Height - 2 - bh, 7, bh)
            Next
        Next
        g.DrawString(EUnits(Eformat(evalue(Int(top / 256), top Mod 256, runits)), runits), f, Brushes.Black, 2, 1)
        g.Dispose()
        pb.Image = bm
    End Sub

    Private Function MaxText(ByVal rdata, ByVal roff, ByVal runits) As String
        Dim mt As String = "Maximum: "
        For i = 0 To 2
            mt = mt & Strings.Left(axisname(i), 4) & ". " & Eformat(evalue(rdata(roff + 2 * i + 1), rdata(roff + 2 * i), runits)) & "  "
        Next
        Return EUnits(mt, runits)
    End Function

    Public Sub ContMaxDisplayA(ByVal rdata, ByVal roff, ByVal runits)
        Label36.Text = MaxText(rdata, roff, runits)
    End Sub

    Public Sub ContMaxDisplayB(ByVal rdata, ByVal roff, ByVal runits)
        Label40.Text = MaxText(rdata, roff + 6, runits)
    End Sub
End Class

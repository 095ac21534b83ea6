' Logger status as read by logstatus (C2). StatData bytes: 0-1 serial, 2-3 events, 4-5 va,
' 6 options (bit 1 channel B, &H40 GPS), 7 state (bit 0 logging), 8-9 battery, 10-13 memory pointer
' (lo, mo, ho, chip), 16-17 calibration due (month, year), 18-19 first event, 32-47 identity.
Public Class status

    Public Sub New()
        InitializeComponent()
        ' Made a child of the main window as it is created (Mono closes such windows cleanly).
        MdiParent = vib9000Parent
    End Sub

    ''' <summary>
    ''' Builds the table from StatData as it stands and reads no status itself, so a status read of
    ''' at least 48 bytes must already have filled it.
    ''' </summary>
    Private Sub status_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        Dim ident As String = ""
        Dim volt As String
        With DataGridView1
            .Rows.Clear()
            .ColumnCount = 2
            .Columns(0).Width = 130
            .Columns(1).Width = 225
            .Rows.Add("Serial Number", StatData(0) + 256 * StatData(1))
            ' A byte 32 of 255 leaves the identity empty instead of showing sixteen 255
            ' characters.
            If StatData(32) <> 255 Then
                For i = 32 To 47
                    ident = ident & Chr(StatData(i))
                Next
            End If
            .Rows.Add("Identity", Trim(ident))
            ' Only bit 0 of byte 7 decides the state.
            If StatData(7) And b0 Then
                .Rows.Add("State", "Logging")
            Else
                .Rows.Add("State", "Standby")
            End If
            .Rows.Add("Events", StatData(2) + 256 * StatData(3))
            .Rows.Add("First Event", StatData(18) + 256 * StatData(19))
            .Rows.Add("VA", StatData(4) + 256 * StatData(5))
            If StatData(6) And b1 Then
                .Rows.Add("Channels", "A and B")
            Else
                .Rows.Add("Channels", "A")
            End If
            ' Evolt can answer External, which takes no volt suffix.
            volt = Evolt(StatData(8) + 256 * StatData(9))
            If volt <> "External" Then volt = volt & " V"
            .Rows.Add("Battery", volt)
            .Rows.Add("Memory", EMemPnt(StatData(10), StatData(11), StatData(12), StatData(13)))
            .Rows.Add("Memory Used", Format(eMemPercent(StatData(10), StatData(11), StatData(12), StatData(13)), "0.0") & " %")
            ' Month and year are joined around "20": month 6 and year 27 give 6/2027.
            .Rows.Add("Calibrate by", StatData(16) & "/20" & StatData(17))
            ' Bit b6 of the options byte marks a fitted GPS receiver.
            If StatData(6) And b6 Then
                .Rows.Add("GPS", "Fitted")
            Else
                .Rows.Add("GPS", "None")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Appends six GPS rows below the status rows, so it must run after the form has loaded; each
    ''' value comes from eGPS by field name, and latitude and longitude take their hemisphere
    ''' letter.
    ''' </summary>
    Public Sub gpsadd()
        With DataGridView1
            .Rows.Add("GPS UTC", eUTC(eGPS("utc")))
            .Rows.Add("Latitude", eLAT(eGPS("lat")) & " " & eGPS("ns"))
            .Rows.Add("Longitude", eLONG(eGPS("long")) & " " & eGPS("we"))
            .Rows.Add("Fix", eGPS("fix"))
            .Rows.Add("Satellites", eGPS("sats"))
            .Rows.Add("HDOP", eGPS("hdop"))
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Close()
    End Sub
End Class

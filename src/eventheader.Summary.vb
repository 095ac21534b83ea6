' Fills the event summary form from one raw event header, a byte array that the code indexes by
' fixed offsets. evheadload reads the logger version, the event number and the monitoring mode
' first. It then adds key and value rows to DataGridView1 and shows optional GPS and AOP grids.
' Three-axis channel A values, or VDV values, go into DataGridView2, and channel B values go into
' DataGridView3. The ysp offset and the form height grow as each optional grid is placed, so the
' grids stack top to bottom in the order the code fills them.
Option Explicit On
Option Infer Off

Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math

Partial Public Class eventheader
    Inherits System.Windows.Forms.Form

    'Pre load Events table from event headers for all viewer events
    Public Sub evheadload(ByVal evheaddata As Object)

        Dim emeasmode As Integer
        Dim hexdump As String
        Dim nextkey As Integer
        Dim tblrow() As Object
        Dim es, ef, eg, eh As String
        Dim ysp As Integer
        Dim kbytestr, kstr As String
        Dim kcntr As Integer
        Dim keyrow() As String
        Dim k As Integer
        Dim aoprow(), charow() As String
        Dim kcm As Integer
        Dim vdvrow(), chbrow() As String

        Try

            ' Version is 100 times byte 82 plus byte 83, so bytes 1 and 5 give 105.
            LoggerVerNo = 100 * evheaddata(82) + evheaddata(83) 'character u

            ' This one combined value is remapped to 0 before anything else reads LoggerVerNo.
            If LoggerVerNo = 25755 Then LoggerVerNo = 0 'special case rev u hardware is rev v software

            ' ysp is the running top position for the next grid, starting below the fixed upper
            ' controls.
            ysp = 250

            ' Two columns hold the label and its value for each summary row.
            DataGridView1.ColumnCount = 2

            'Monitoring mode
            kbytestr = ""
            kstr = ""
            emeasmode = 0
            ' Only the masked bits of byte 6 choose the mode, and an unmatched pattern leaves
            ' emeasmode at 0. Two patterns share 34, and the manual trigger cases reuse the codes
            ' of their automatic counterparts.
            Select Case evheaddata(6) And b4567
                Case b4 'Continuous Monitoring
                    emeasmode = 1
                Case b5 'sound level
                    emeasmode = 2
                Case b6 'vibration
                    emeasmode = 4
                Case b47 'combo waveform
                    emeasmode = 17
                Case b57 'Histogram
                    emeasmode = 34
                Case b567 'PPV and Histogram
                    emeasmode = 36
                Case b4567 'PPV and Histogram Peak Hold
                    emeasmode = 34
                Case b45 'manual trigger sound
                    emeasmode = 2
                Case b457 'manual trigger combo
                    emeasmode = 17
            End Select

            ' The event number is little endian in bytes 2 and 3, so 10 and 1 give 266.
            Me.Text = "Event " & evheaddata(2) + 256 * evheaddata(3) & " Summary "
            ehtext = "Event " & evheaddata(2) + 256 * evheaddata(3) & " "

            hexdump = ""

            'if hex event number exists put in hex dump
            If evheaddata(64) <> 255 Then
                ' Sixteen bytes, 64 through 79, become characters appended to both the form title
                ' and ehtext; the block is skipped when byte 64 is 255.
                For kcntr = 64 To 79
                    hexdump = hexdump & Chr(evheaddata(kcntr))
                Next kcntr
                Text += hexdump
                ehtext += hexdump
            End If

            'if ps header exists and gps position is not 0 put in separate datagrid
            If evheaddata(&HC0) <> 255 Then
                ' GPS data is shown only when byte &HC0 is not 255 and has the b3 bit set; its
                ' grid takes the current ysp and pushes later grids down 60.
                If (evheaddata(&HC0) And b3) = b3 Then
                    gpsdisplay()
                    DataGridView5.Top = ysp
                    Me.Height += 60
                    ysp += 60
                End If
            End If

            'First row of Events table
            nextkey = 6 'next key

            'add intialize first line about mode and reset cause row mask
            If ((evheaddata(6) And b45) = b5) Or ((evheaddata(6) And b457) = b45) Then
                ' Raising the loop limit from 6 to 7 adds an eighth row, Stop Time, for the two
                ' trigger patterns tested above.
                nextkey = 7
            End If

            For k = 0 To nextkey
                Select Case k
                    Case 0
                        kstr = "Event Number"
                        kbytestr = CStr(evheaddata(2) + 256 * evheaddata(3))
                    Case 1
                        kstr = "Serial Number"
                        kbytestr = CStr(evheaddata(4) + 256 * evheaddata(5))
                    Case 2
                        kstr = "Calibration Due Date"
                        ' Month comes from byte 10 and the year is built by text, so 3 and 27 read
                        ' as 3/2027.
                        kbytestr = evheaddata(10) & "/20" & evheaddata(11)
                    Case 3
                        kstr = "Event Type"
                        kbytestr = Etype(evheaddata(6))
                    Case 4
                        kstr = "Monitoring Mode"
                        ' Vibration events show the VDV unit; otherwise the low nibble of byte 12
                        ' picks the unit, and when b7 is set the high nibble appends a second unit
                        ' after a comma.
                        If (evheaddata(6) And b6) <> 0 Then
                            kbytestr = "VDV ms" & NumbertoSuperScriptedUnicode(-1.75, "")
                        Else
                            kbytestr = emeasureunit("", (evheaddata(12) And b0123))
                        End If
                        If (evheaddata(6) And b7) <> 0 Then
                            kbytestr += ", "
                            kbytestr = emeasureunit(kbytestr, (evheaddata(12) And b4567))
                        End If

                    Case 5
                        kstr = "Start Date"
                        kbytestr = Edate(evheaddata(16), evheaddata(17), evheaddata(18))
                    Case 6
                        kstr = "Start Time"
                        kbytestr = Etime(evheaddata(19), evheaddata(20), evheaddata(21))
                    Case 7
                        kstr = "Stop Time"
                        ' Stop time reads bytes 39 to 41, the same layout as the start time in
                        ' bytes 19 to 21.
                        kbytestr = Etime(evheaddata(39), evheaddata(40), evheaddata(41))
                End Select

                keyrow = {kstr, kbytestr} 'key and byte values
                DataGridView1.Rows.Add(keyrow) 'save key and byte values in grid
            Next k

            ' Turning off the blank new row keeps the grid to exactly the rows added here.
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.Update()

            'columns for three devices trig A, trig B, ps header
            es = ""
            ef = ""
            eg = ""
            eh = ""

            ' The AOP grid appears only when byte 6 has b2 set; it also moves later grids and
            ' grows the form by 60.
            If (evheaddata(6) And b2) <> 0 Then
                With DataGridView4
                    .Top = ysp
                    .Visible = True
                    .Enabled = True
                    .ColumnCount = 3
                    .Columns(0).HeaderText = "AOP"
                    .Columns(1).HeaderText = "dB"
                    .Columns(2).HeaderText = "Pa"
                    .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
                    es = "Maximum"
                    ' The raw maximum is little endian in bytes 46 and 47; Pa is a tenth of it, so
                    ' 1234 shows 123.4 Pa, while dB is converted from the raw value by Patodb.
                    ef = Patodb(evheaddata(46) + 256 * evheaddata(47))
                    eg = CStr(0.1 * (evheaddata(46) + 256 * evheaddata(47)))
                    aoprow = {es, ef, eg}
                    .Rows.Add(aoprow) 'save border values in grid
                    .AllowUserToAddRows = False
                    .Update()
                    ysp += 60
                    Me.Height += 60
                End With
            End If

            'loop to fill in waveform definitions and levels
            ReDim tblrow(3)

            'inialize index into event header
            nextkey = 0

            'initutialize transverse, long, vert
            nextkey = 128

            ' The test uses only the low nibble of the mode, so both vibration (4) and PPV with
            ' histogram (36, low nibble 4) take the VDV branch below, while 1, 2, 17 and 34 take
            ' this three-axis branch.
            If (emeasmode And &HF) <> 4 Then
                'save in DataGrid
                With DataGridView2
                    .Top = ysp
                    tblrow(0) = "Longitudinal"
                    tblrow(1) = "Vertical"
                    tblrow(2) = "Transverse"
                    .ColumnCount = 5
                    .Columns(0).HeaderText = "Channel A"
                    .Columns(1).HeaderText = "PPV"
                    .Columns(2).HeaderText = "Frequency"
                    .Columns(3).HeaderText = "Acceleration"
                    .Columns(4).HeaderText = "Displacement"
                    .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

                    ' For this pattern the readings start 24 bytes later, at 152, and the grid is
                    ' labelled Channel B.
                    If (evheaddata(6) And b4567) = b45 Then
                        nextkey += 24
                        .Columns(0).HeaderText = "Channel B"
                    End If

                    ' for transverse long, vert get the PPV frequency acceleration and displacement
                    For kcntr = 0 To 2
                        ' Each axis uses eight bytes in pairs: PPV, frequency, acceleration and
                        ' displacement, and the last argument of evalue selects b0, b1 or b2 for
                        ' each quantity. Axes are read in the order longitudinal, vertical,
                        ' transverse.
                        es = Eformat(evalue(evheaddata(nextkey), evheaddata(nextkey + 1), b0)) & " mms" & NumbertoSuperScriptedUnicode(-1, "")
                        ef = Eformatfreq(efreq(evheaddata(nextkey + 2), evheaddata(nextkey + 3))) & " Hz"
                        eg = Eformat(evalue(evheaddata(nextkey + 4), evheaddata(nextkey + 5), b1)) & " g"
                        eh = Eformat(evalue(evheaddata(nextkey + 6), evheaddata(nextkey + 7), b2)) & " mm"
                        charow = {tblrow(kcntr), es, ef, eg, eh}
                        .Rows.Add(charow) 'save in transverse row in grid
                        ' After three axes nextkey has moved 24 bytes, for example from 128 to
                        ' 152, where channel B data begins.
                        nextkey += 8 'next byte
                    Next kcntr

                    .AllowUserToAddRows = False
                    .Update()
                    ysp += 120
                End With
            Else
                With DataGridView2
                    .Top = ysp
                    tblrow(0) = "X Axis"
                    tblrow(1) = "Y Axis"
                    tblrow(2) = "Z Axis"
                    .ColumnCount = 3
                    .Columns(0).HeaderText = "Channel A"
                    ' The header text switches between the 16 hour and 8 hour VDV label on byte
                    ' 14.
                    If evheaddata(14) And True Then
                        .Columns(1).HeaderText = "16 hour VDV"
                    Else
                        .Columns(1).HeaderText = "8 hour VDV"
                    End If
                    .Columns(2).HeaderText = "Event VDV"
                    .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
                    kcntr = 44
                    For kcm = 0 To 2
                        ' VDV pairs are passed with the higher offset first, unlike the PPV pairs.
                        ' The first value column reads bytes 45/44, 47/46 and 49/48, and the
                        ' second column reads six bytes further on.
                        es = Eformat(evalue(evheaddata(kcntr + 1), evheaddata(kcntr), b3))
                        ef = Eformat(evalue(evheaddata(kcntr + 7), evheaddata(kcntr + 6), b3))
                        vdvrow = {tblrow(kcm), es, ef}
                        .Rows.Add(vdvrow) 'save in transverse row in grid
                        kcntr += 2
                    Next kcm
                    ' VDV values sit outside the 128 block, so nextkey is advanced to 152 to keep
                    ' the channel B offset the same as after the three-axis branch.
                    nextkey += 24
                    .AllowUserToAddRows = False
                    .Update()
                    ysp += 120
                End With
            End If

            'loop to fill in waveform definitions and levels
            If (evheaddata(6) And b7) <> 0 Then
                ' Channel B is shown only when b7 is set and the mode is not the manual trigger
                ' combo pattern; it also grows the form by 120.
                If (evheaddata(6) And b4567) <> b457 Then
                    With DataGridView3
                        .Top = ysp
                        Me.Height += 120
                        tblrow(0) = "Longitudinal"
                        tblrow(1) = "Vertical"
                        tblrow(2) = "Transverse"
                        .ColumnCount = 5
                        .Columns(0).HeaderText = "Channel B"
                        .Columns(1).HeaderText = "PPV"
                        .Columns(2).HeaderText = "Frequency"
                        .Columns(3).HeaderText = "Acceleration"
                        .Columns(4).HeaderText = "Displacement"
                        .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                        .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                        .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
                        .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
                        .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

                        ' for transverse long, vert get the PPV frequency acceleration and displacement
                        For kcntr = 0 To 2
                            ' nextkey continues from where channel A stopped, so channel B uses
                            ' the same eight-byte layout per axis and the same axis order.
                            es = Eformat(evalue(evheaddata(nextkey), evheaddata(nextkey + 1), b0)) & " mms" & NumbertoSuperScriptedUnicode(-1, "")
                            ef = Eformatfreq(efreq(evheaddata(nextkey + 2), evheaddata(nextkey + 3))) & " Hz"
                            eg = Eformat(evalue(evheaddata(nextkey + 4), evheaddata(nextkey + 5), b1)) & " g"
                            eh = Eformat(evalue(evheaddata(nextkey + 6), evheaddata(nextkey + 7), b2)) & " mm"
                            chbrow = {tblrow(kcntr), es, ef, eg, eh}
                            .Rows.Add(chbrow) 'save in transverse row in grid
                            nextkey += 8 'next byte
                        Next kcntr
                        .AllowUserToAddRows = False
                        .Update()
                    End With
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class

' Downloads a batch of logger events listed in the index grid and, for each one, prints it, prints
' it to PDF, saves it or exports it, as chosen on the DownloadSelect form. Multi_Load copies those
' options and the 64-column index rows of the chosen events into form fields, closes
' DownloadSelect, and then calls MultiEvents, which runs synchronously inside Load. MultiEvents
' loads each event through LogEventLoad, copies the header into EvHeadData and GPSData, and routes
' Eventdata to chart forms according to the bits of byte 6. Calls to Application.DoEvents let a
' click on Button2 set DlCancel, which the loop checks after each load and at the end of each
' event.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Multi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index rows of the events to process, filled from row 0 upward; only columns 1 to 64 are
    ''' written, and row and column 0 of the second dimension stay unused. Room is declared for
    ''' indices 0 to 1024.
    ''' </summary>
    Dim marray(1024, 64)
    ''' <summary>
    ''' For each row of marray, the index grid row it came from, so the grid row can be deselected
    ''' after that event is processed; it is filled only when not downloading all events.
    ''' </summary>
    Dim msel(1024)
    ''' <summary>
    ''' Number of rows filled in marray and msel, which is also the loop bound and progress maximum
    ''' in MultiEvents.
    ''' </summary>
    Dim macou As Integer

    ''' <summary>
    ''' Set to 1 when RadioButton2 on DownloadSelect is checked; it then takes every grid row and
    ''' skips deselection.
    ''' </summary>
    Dim DlAll As Integer = 0
    ''' <summary>
    ''' These flags hold CheckBox CheckState values (Unchecked 0, Checked 1, Indeterminate 2), so
    ''' the tests against 1 run only for a plain check.
    ''' </summary>
    Dim DlPrint As Integer = 0
    Dim DlSave As Integer = 0
    Dim DlExport As Integer = 0
    Dim DlPrintPDF As Integer = 0
    ''' <summary>
    ''' Set by Button2 while the load runs and tested by MultiEvents to stop early.
    ''' </summary>
    Dim DlCancel As Integer = 0
    ''' <summary>
    ''' File name prefixes built in Multi_Load from a DownloadSelect label plus optional user text.
    ''' </summary>
    Dim DlSavePrefix As String = ""
    Dim DlExportPrefix As String = ""
    Dim DlPrintPDFPrefix As String = ""

    Dim ResMax As Integer
    ''' <summary>
    ''' Values passed to the channel A and channel B charts; both are reset to 0 before each event
    ''' is charted.
    ''' </summary>
    Dim ResAmax As Integer
    Dim ResBmax As Integer
    ''' <summary>
    ''' Event bytes handed to the chart forms, written to the .vib file and used for the event
    ''' number in bytes 2 and 3.
    ''' </summary>
    Public Eventdata() As Byte
    Public TotInCount As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(18, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(188, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Download Events from Logger"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(77, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Selected Events: "
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(178, 237)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(128, 94)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(171, 23)
        Me.ProgressBar1.TabIndex = 4
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(128, 140)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(171, 23)
        Me.ProgressBar2.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(129, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Event list"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(129, 124)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Event load"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(129, 188)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Reading Index"
        '
        'Multi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 305)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Multi"
        Me.Text = "Multi"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Declared WithEvents so that Button2_Click can attach through its Handles clause.
    ''' </summary>
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label


    Private Sub Multi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Makes this form a child of the main MDI window before any work starts.
        MdiParent = vib9000Parent

        Cursor.Current = Cursors.AppStarting
        Dim i As Integer
        Dim ev As Integer
        Dim mcou As Integer
        Dim Dpoint As Integer

        ' DownloadSelect is read here before it is closed, because every option must be copied
        ' first.
        If DownloadSelect.RadioButton2.Checked = True Then
            DlAll = 1
        End If
        ' CheckState is stored as an integer, so a checked box gives 1 and an indeterminate one
        ' gives 2.
        DlPrint = DownloadSelect.CheckBox1.CheckState
        DlSave = DownloadSelect.CheckBox2.CheckState
        DlExport = DownloadSelect.CheckBox3.CheckState
        DlPrintPDF = DownloadSelect.CheckBox4.CheckState
        ' With empty text the prefix is the label alone; otherwise the text and a trailing space
        ' are added, so label "dir\" and text "site" give "dir\site ", and the file name becomes
        ' "dir\site ev564.vib".
        If Len(DownloadSelect.TextBox1.Text) = 0 Then
            DlSavePrefix = DownloadSelect.Label4.Text
        Else
            DlSavePrefix = DownloadSelect.Label4.Text & DownloadSelect.TextBox1.Text & " "
        End If
        If Len(DownloadSelect.TextBox2.Text) = 0 Then
            DlExportPrefix = DownloadSelect.Label5.Text
        Else
            DlExportPrefix = DownloadSelect.Label5.Text & DownloadSelect.TextBox2.Text & " "
        End If
        If Len(DownloadSelect.TextBox3.Text) = 0 Then
            DlPrintPDFPrefix = DownloadSelect.Label10.Text
        Else
            DlPrintPDFPrefix = DownloadSelect.Label10.Text & DownloadSelect.TextBox3.Text & " "
        End If
        ' Copies the PDF prefix into the shared PrintPDFPrefix, which is the only option passed
        ' outside this form.
        PrintPDFPrefix = DlPrintPDFPrefix
        DownloadSelect.Close()

        ' When bit b1 of StatData(6) is set, the grid has four more columns, so the "Selected"
        ' marker moves from cell 9 to cell 13.
        Dpoint = 0
        If (StatData(6) And b1) <> 0 Then
            Dpoint = 4
        End If

        macou = 0

        'used to store either all index events or just selected events
        If DlAll = 1 Then

            Label2.Text = "All Events"
            ' Cell 0 of each grid row holds the event number, which indexes the first dimension of
            ' index.Iarray; its 64 values are copied into the next free row of marray.
            For mcou = 0 To index.DataGridView1.Rows.Count - 1
                ev = index.DataGridView1.Rows(mcou).Cells(0).Value
                For i = 1 To 64
                    marray(macou, i) = index.Iarray(ev, i)
                Next
                macou = macou + 1
            Next
        Else
            For mcou = 0 To index.DataGridView1.Rows.Count - 1
                ' Only rows whose selection cell reads exactly "Selected" are taken; msel keeps
                ' the grid row number so IndexRowDeselect can find it later.
                If index.DataGridView1.Rows(mcou).Cells(9 + Dpoint).Value = "Selected" Then
                    ev = index.DataGridView1.Rows(mcou).Cells(0).Value
                    msel(macou) = mcou
                    For i = 1 To 64
                        marray(macou, i) = index.Iarray(ev, i)
                    Next
                    macou = macou + 1
                End If
            Next

            ' Shows the count of selected events, which may be 0; in that case MultiEvents does no
            ' loop passes and only marks the form completed.
            Label2.Text = "Selected events: " & macou
        End If

        ' Called inside Load, so the form is processing events while still loading, and everything
        ' runs before Load returns.
        MultiEvents()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' The caption of Button2 doubles as state: "Cancel" while the loop runs and "Exit" once
    ''' MultiEvents has finished.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' While the events load inside Form Load, Cancel stops the loop, which then closes the
        ' form once Load has returned (an MDI child closed inside its own Load fails under Mono).
        If Button2.Text = "Cancel" Then
            DlCancel = 1
        Else
            Me.Close()
        End If
    End Sub

    Private Sub MultiEvents()
        Dim addrcs As Integer
        Dim addrho As Integer
        Dim addrmo As Integer
        Dim addrlo As Integer
        Dim inlen As Integer
        Dim Lpointer As Integer
        Dim Blocksize As Integer

        Dim mcou As Integer
        Dim i1 As Integer

        ' One pass per stored event; with macou = 3 the progress bar shows 1, 2 and 3 of 3.
        For mcou = 0 To macou - 1

            ProgressBar1.Maximum = macou
            ProgressBar1.Value = mcou + 1
            ProgressBar1.Update()

            Label5.Text = "Loading Event " & mcou + 1 & " of " & macou

            addrcs = 0
            addrho = 0

            addrmo = 0
            addrlo = 0

            inlen = 0

            ' Each event starts with pointer 16 and block size 24, and a TCP link instead uses
            ' TCPMaxBlockSize for each block requested.
            Lpointer = 16
            Blocksize = 24
            If CommPortNumber = "TCP" Then
                Blocksize = TCPMaxBlockSize
            End If
            ' Columns 9 and 10 form a little-endian 16-bit count that is divided by 4, with the
            ' whole part kept and one added; for example, 200 and 1 give 456, then 114, so inlen
            ' is 115.
            inlen = 1 + Int((marray(mcou, 9) + 256 * marray(mcou, 10)) / 4)
            'creates event file sent message to logger
            addrcs = marray(mcou, 4)
            ' Columns 1 to 4 of the index row supply the four address bytes, from the lowest
            ' (column 1) to the highest (column 4).
            addrho = marray(mcou, 3)
            addrmo = marray(mcou, 2)
            addrlo = marray(mcou, 1)
            LogEventLoad(addrcs, addrho, addrmo, addrlo, inlen, Lpointer, Blocksize)
            ' Lets a pending Cancel click run before any output for this event starts.
            Application.DoEvents()
            ' After Cancel nothing more is printed, saved, exported or deselected.
            If DlCancel = 1 Then Exit For

            ' EvHeadData is reallocated for each event and given the first 255 values of EvData
            ' after index 0.
            ReDim EvHeadData(256)
            For i1 = 1 To 255
                EvHeadData(i1) = EvData(i1)
            Next
            ' ReDim Preserve grows GPSData by one element per pass, so it ends with indices 0 to
            ' 63; element n takes EvHeadData(192 + n), which covers 193 to 255.
            For i1 = 1 To 63
                ReDim Preserve GPSData(i1)
                GPSData(i1) = EvHeadData(192 + i1)
            Next

            If DlPrint = 1 Then
                ' The + is evaluated before &, so the event number is worked out as a number
                ' before it is joined to the text; bytes 52 and 2 give 564.
                Label5.Text = "Printing Event " & Eventdata(2) + 256 * Eventdata(3)
                Label5.Update()
                ' Resetting both values keeps an event that skips EvResCalc from charting with
                ' values left over from an earlier event.
                ResAmax = 0
                ResBmax = 0
                If ((Eventdata(6) And b4) = b4) Then 'tri a on
                    If ((Eventdata(6) And b4567) <> b45) Then 'tranv or long    
                        If ((Eventdata(12) And 255) <> 0) Then 'resolution
                            EvResCalc()
                        End If
                    End If
                End If
                ' Channel A gets a chart plus a FreqChart when b4 is set and bits b4 to b7 are
                ' anything other than exactly b4 and b5; with b4 set and exactly that pattern,
                ' channel A prints nothing.
                If ((Eventdata(6) And b4) = b4) Then 'tri a on
                    If ((Eventdata(6) And b4567) <> b45) Then 'diffreent mode tranv or long
                        Dim chart1 As New chart
                        chart1.evload(Eventdata, ResAmax, TotInCount, "A", 1)
                        chart1.Show()
                        ' With testmode set to 1, each chart shows a print preview rather than
                        ' printing.
                        If testmode = 1 Then
                            chart1.printpreview()
                        Else
                            chart1.printout()
                        End If
                        ' Each chart form is created, loaded, shown, printed and then closed, so
                        ' no chart stays open between events.
                        chart1.Close()

                        Dim freqchart1 As New FreqChart
                        freqchart1.MdiParent = vib9000Parent
                        freqchart1.kbut(0)
                        freqchart1.evload(Eventdata, TotInCount, "A", 1)
                        freqchart1.Show()
                        If testmode = 1 Then
                            freqchart1.printpreview()
                        Else
                            freqchart1.printout()
                        End If
                        freqchart1.Close()
                    End If

                Else
                    ' Reached only with b4 clear, so masking with b456 and getting b5 means b5 set
                    ' and b6 clear. b6 selects the histogram below.
                    If ((Eventdata(6) And b456) = b5) Then 'peak wave
                        Dim chart1 As New chart
                        chart1.evload(Eventdata, ResAmax, TotInCount, "A", 1)
                        chart1.Show()
                        If testmode = 1 Then
                            chart1.printpreview()
                        Else
                            chart1.printout()
                        End If
                        chart1.Close()

                        Dim peakchart As New PeakChart
                        peakchart.MdiParent = vib9000Parent
                        peakchart.evload(Eventdata, TotInCount, "A", 1)
                        peakchart.Show()
                        If testmode = 1 Then
                            peakchart.printpreview()
                        Else
                            peakchart.printout()
                        End If
                        peakchart.Close()
                    Else
                        If ((Eventdata(6) And b6) = b6) Then 'histogram
                            Dim chart1 As New chart
                            chart1.evload(Eventdata, ResAmax, TotInCount, "A", 1)
                            chart1.Show()
                            If testmode = 1 Then
                                chart1.printpreview()
                            Else
                                chart1.printout()
                            End If
                            chart1.Close()

                            Dim hourchart As New HourChart
                            hourchart.MdiParent = vib9000Parent
                            hourchart.evload(Eventdata, TotInCount, "A", 1)
                            hourchart.Show()
                            If testmode = 1 Then
                                hourchart.printpreview()
                            Else
                                hourchart.printout()
                            End If
                            hourchart.Close()
                        End If
                    End If
                End If

                ' Channel B is handled on its own after channel A, so one event can print charts
                ' for both channels.
                If ((Eventdata(6) And b1) <> 0) Then 'tri b on
                    If ((Eventdata(6) And b4567) = b47) Then 'tranv or long
                        Dim chart1 As New chart
                        chart1.evload(Eventdata, ResBmax, TotInCount, "B", 1)
                        chart1.Show()
                        If testmode = 1 Then
                            chart1.printpreview()
                        Else
                            chart1.printout()
                        End If
                        chart1.Close()

                        Dim freqchart2 As New FreqChart
                        freqchart2.MdiParent = vib9000Parent
                        freqchart2.evload(Eventdata, TotInCount, "B", 1)
                        freqchart2.Show()
                        If testmode = 1 Then
                            freqchart2.printpreview()
                        Else
                            freqchart2.printout()
                        End If
                        freqchart2.Close()

                    Else
                        ' b457 masks b7, b5 and b4. b57 needs b7 and b5 set with b4 clear,
                        ' and b45 needs b5 and b4 set with b7 clear.
                        If ((Eventdata(6) And b457) = b57) Then 'peak wave
                            Dim chart1 As New chart
                            chart1.evload(Eventdata, ResBmax, TotInCount, "B", 1)
                            chart1.Show()
                            If testmode = 1 Then
                                chart1.printpreview()
                            Else
                                chart1.printout()
                            End If
                            chart1.Close()

                            Dim peakchart2 As New PeakChart
                            peakchart2.MdiParent = vib9000Parent
                            peakchart2.evload(Eventdata, TotInCount, "B", 1)
                            peakchart2.Show()

                            If testmode = 1 Then
                                peakchart2.printpreview()
                            Else
                                peakchart2.printout()
                            End If
                            peakchart2.Close()
                        Else
                            If ((Eventdata(6) And b457) = b45) Then 'histogram
                                Dim chart1 As New chart
                                chart1.evload(Eventdata, ResBmax, TotInCount, "B", 1)
                                chart1.Show()
                                If testmode = 1 Then
                                    chart1.printpreview()
                                Else
                                    chart1.printout()
                                End If
                                chart1.Close()

                                Dim peakchart2 As New PeakChart
                                peakchart2.MdiParent = vib9000Parent
                                peakchart2.evload(Eventdata, TotInCount, "B", 1)
                                peakchart2.Show()
                                If testmode = 1 Then
                                    peakchart2.printpreview()
                                Else
                                    peakchart2.printout()
                                End If
                                peakchart2.Close()
                            End If
                        End If
                    End If
                End If


            End If

            ' Mirrors the print block but sends each chart to printpdf, with no preview mode.
            If DlPrintPDF = 1 Then
                Label5.Text = "Printing to PDF Event " & Eventdata(2) + 256 * Eventdata(3)
                Label5.Update()
                ResAmax = 0
                ResBmax = 0
                If ((Eventdata(6) And b4) = b4) Then 'tri a on
                    If ((Eventdata(6) And b4567) <> b45) Then 'tranv or long    
                        If ((Eventdata(12) And 255) <> 0) Then 'resolution
                            EvResCalc()
                        End If
                    End If
                End If
                If ((Eventdata(6) And b4) = b4) Then 'tri a on
                    If ((Eventdata(6) And b4567) <> b45) Then 'diffreent mode tranv or long
                        Dim chart1 As New chart
                        chart1.evload(Eventdata, ResAmax, TotInCount, "A", 1)
                        chart1.Show()
                        chart1.printpdf()
                        chart1.Close()

                        Dim freqchart1 As New FreqChart
                        freqchart1.MdiParent = vib9000Parent
                        freqchart1.evload(Eventdata, TotInCount, "A", 1)
                        freqchart1.Show()
                        freqchart1.printpdf()
                        freqchart1.Close()
                    End If

                Else
                    If ((Eventdata(6) And b456) = b5) Then 'peak wave
                        Dim chart1 As New chart
                        chart1.evload(Eventdata, ResAmax, TotInCount, "A", 1)
                        chart1.Show()


                        chart1.printpdf()
                        chart1.Close()

                        Dim peakchart As New PeakChart
                        peakchart.MdiParent = vib9000Parent
                        peakchart.evload(Eventdata, TotInCount, "A", 1)
                        peakchart.Show()


                        peakchart.printpdf()
                        peakchart.Close()
                    Else
                        If ((Eventdata(6) And b6) = b6) Then 'histogram
                            Dim chart1 As New chart
                            chart1.evload(Eventdata, ResAmax, TotInCount, "A", 1)
                            chart1.Show()

                            chart1.printpdf()
                            chart1.Close()

                            Dim hourchart As New HourChart
                            hourchart.MdiParent = vib9000Parent
                            hourchart.evload(Eventdata, TotInCount, "A", 1)
                            hourchart.Show()

                            hourchart.printpdf()
                            hourchart.Close()
                        End If
                    End If
                End If

                If ((Eventdata(6) And b1) <> 0) Then 'tri b on
                    If ((Eventdata(6) And b4567) = b47) Then 'tranv or long
                        Dim chart1 As New chart
                        chart1.evload(Eventdata, ResBmax, TotInCount, "B", 1)
                        chart1.Show()

                        chart1.printpdf()
                        chart1.Close()

                        Dim freqchart2 As New FreqChart
                        freqchart2.MdiParent = vib9000Parent
                        freqchart2.evload(Eventdata, TotInCount, "B", 1)
                        freqchart2.Show()

                        freqchart2.printpdf()
                        freqchart2.Close()

                    Else
                        If ((Eventdata(6) And b457) = b57) Then 'peak wave
                            Dim chart1 As New chart
                            chart1.evload(Eventdata, ResBmax, TotInCount, "B", 1)
                            chart1.Show()


                            chart1.printpdf()
                            chart1.Close()

                            Dim peakchart2 As New PeakChart
                            peakchart2.MdiParent = vib9000Parent
                            peakchart2.evload(Eventdata, TotInCount, "B", 1)
                            peakchart2.Show()


                            peakchart2.printpdf()
                            peakchart2.Close()
                        Else
                            If ((Eventdata(6) And b457) = b45) Then 'histogram
                                Dim chart1 As New chart
                                chart1.evload(Eventdata, ResBmax, TotInCount, "B", 1)
                                chart1.Show()
                                chart1.printpdf()
                                chart1.Close()

                                Dim peakchart2 As New PeakChart
                                peakchart2.MdiParent = vib9000Parent
                                peakchart2.evload(Eventdata, TotInCount, "B", 1)
                                peakchart2.Show()
                                peakchart2.printpdf()
                                peakchart2.Close()
                            End If
                        End If
                    End If
                End If


            End If

            ' WriteAllBytes is called with append False, so an existing file with the same name is
            ' overwritten.
            If DlSave = 1 Then
                Dim file As String = ""
                file = DlSavePrefix & "ev" & Eventdata(2) + 256 * Eventdata(3) & ".vib"
                Label5.Text = "Saving File " & file
                My.Computer.FileSystem.WriteAllBytes(file, Eventdata, False)

            End If

            ' The CSV name follows the same pattern as the save name, using DlExportPrefix.
            If DlExport = 1 Then
                Dim file As String = ""
                file = DlExportPrefix & "ev" & Eventdata(2) + 256 * Eventdata(3) & ".csv"
                Label5.Text = "Exporting File " & file
                ExportEvent(file)

            End If


            ' Only done for selected events, because msel is filled only in that case.
            If DlAll = 0 Then
                index.IndexRowDeselect(msel(mcou))


            End If


            Application.DoEvents()
            ' Checked once all output for this event is done, so a Cancel during output lets the
            ' current event finish.
            If DlCancel = 1 Then Exit For

        Next
        ' BeginInvoke queues Close for later, so the lines below still run and Close takes effect
        ' only after Load has returned.
        If DlCancel = 1 Then BeginInvoke(New MethodInvoker(AddressOf Close))
        Label5.Text = "Completed "
        ' With the caption Exit, the Button2 handler closes the form.
        Button2.Text = "Exit"

    End Sub

End Class

''' <summary>
''' Shows a logger's system log in a grid and lets the user print it, preview it, or save it as CSV
''' text or as raw bytes. Another form triggers printing by setting this form's Tag to "Print",
''' "Setup" or "Preview" and then changing its Text, and the TextChanged handler dispatches on the
''' Tag. Every print path splits the grid into pages of 50 rows. The shared SLCount field carries
''' the first row of the current page from the print loops into pd_PrintPage, so it must be set
''' before each Print or ShowDialog call. The byte export reads SLarray in step with the grid, so
''' row i of the array belongs to grid row i.
''' </summary>
Public Class SysLog
    ''' <summary>
    ''' Bounds are 0..4096 and 0..16, but only columns 1 to 16 are read, one byte each, for rows 0
    ''' up to the grid row count minus 1.
    ''' </summary>
    Public SLarray(4096, 16)
    ''' <summary>
    ''' Index of the first grid row on the page being printed; the print loops set it to 0, 50, 100
    ''' and so on, and pd_PrintPage reads it.
    ''' </summary>
    Dim SLCount As Integer
    Private Sub SysLog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Me.MdiParent = vib9000Parent
        Label1.Text = LoggerID
        Label1.Update()

        With DataGridView1
            .Rows.Clear()
            ' Column 0 holds the row number and gets no header text; only columns 0 and 1 are made
            ' unsortable, so the rest keep the grid's default sort mode.
            .ColumnCount = 6
            .Columns(1).HeaderText = "Date"
            .Columns(2).HeaderText = "Time"
            .Columns(3).HeaderText = "Code"
            .Columns(4).HeaderText = "Status"
            .Columns(5).HeaderText = "Message"
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(0).Width = 40
            .Columns(1).Width = 70
            .Columns(2).Width = 70
            .Columns(3).Width = 50
            .Columns(4).Width = 280
            .Columns(5).Width = 300
            .Update()
        End With
    End Sub
    Private Sub chart_TextChanged(sender As Object, e As System.EventArgs) Handles Me.TextChanged
        ' Each branch resets Tag to "S" before acting, so the later checks fail and a further Text
        ' change does not repeat the action.
        If Me.Tag = "Print" Then
            Me.Tag = "S"
            printout()
        End If
        If Me.Tag = "Setup" Then
            Me.Tag = "S"
            printset()
        End If
        If Me.Tag = "Preview" Then
            Me.Tag = "S"
            printpreview()
        End If
    End Sub
    Private Sub printpreview()
        ' The Do...Loop Until body runs at least once, so an empty grid still gets one preview
        ' with headings only. Each modal preview shows the next 50 rows and must be closed to
        ' reach the next one; with 120 rows SLCount runs 0, 50, 100, giving three dialogs, and the
        ' loop ends at 150.
        SLCount = 0
        Do
            Dim pd As New System.Drawing.Printing.PrintDocument
            AddHandler pd.PrintPage, AddressOf pd_PrintPage
            PrintPreviewDialog1.WindowState = FormWindowState.Normal
            PrintPreviewDialog1.StartPosition = FormStartPosition.CenterScreen
            PrintPreviewDialog1.ClientSize = New System.Drawing.Size(1000, 1000)
            PrintPreviewDialog1.Document = pd
            PrintPreviewDialog1.ShowDialog()
            SLCount = SLCount + 50
        Loop Until SLCount >= DataGridView1.Rows.Count
    End Sub
    Sub printset()
        ' Preselects the last used printer; on Cancel nothing prints and PrName is left unchanged.
        PrintDialog1.PrinterSettings.PrinterName = PrName

        If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            PrName = PrintDialog1.PrinterSettings.PrinterName
        Else : Exit Sub
        End If
        ' After OK this prints at once with the chosen settings, page by page as in printout.
        SLCount = 0
        Do
            Dim pd As System.Drawing.Printing.PrintDocument
            Dim pdfFileName As String
            pd = New System.Drawing.Printing.PrintDocument
            pd.PrinterSettings = PrintDialog1.PrinterSettings
            pd.PrinterSettings.PrinterName = PrName
            ' InStr returns a position, and any non-zero position counts as True. Each 50-row page
            ' then gets its own file name: with SLCount = 50, CStr(1 + 50 / 50) gives "2", so
            ' pages are written as ...Syslog1.pdf, ...Syslog2.pdf and so on.
            If InStr(PrName, "PDF") Then
                pdfFileName = VibFilePath & "\" & "testPDF" & " Syslog" & CStr(1 + SLCount / 50) & ".pdf"
                pd.PrinterSettings.PrintFileName = pdfFileName
                pd.PrinterSettings.PrintToFile = True
                MsgBox(pd.PrinterSettings.ToString)
            End If

            ' Add the Print Page event-handler.
            AddHandler pd.PrintPage, AddressOf pd_PrintPage
            pd.Print()

            SLCount = SLCount + 50
        Loop Until SLCount >= DataGridView1.Rows.Count
    End Sub
    Sub printout()
        SLCount = 0
        Do
            Dim pd As System.Drawing.Printing.PrintDocument
            Dim pdfFileName As String
            pd = New System.Drawing.Printing.PrintDocument
            ' Reuses whatever settings PrintDialog1 last held, without showing the dialog, so a
            ' previous Setup choice carries over.
            pd.PrinterSettings = PrintDialog1.PrinterSettings
            pd.PrinterSettings.PrinterName = PrName
            If InStr(PrName, "PDF") Then
                pdfFileName = VibFilePath & "\" & "testPDF" & " Syslog" & CStr(1 + SLCount / 50) & ".pdf"
                pd.PrinterSettings.PrintFileName = pdfFileName
                pd.PrinterSettings.PrintToFile = True
                MsgBox(pd.PrinterSettings.ToString)
            End If

            ' Add the Print Page event-handler.
            AddHandler pd.PrintPage, AddressOf pd_PrintPage
            pd.Print()

            SLCount = SLCount + 50
        Loop Until SLCount >= DataGridView1.Rows.Count
    End Sub
    ''' <summary>
    ''' Draws one page for the 50 rows starting at SLCount. HasMorePages is never set, so each
    ''' PrintDocument prints a single page and the callers loop to cover the grid.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        ' Set the unit to be printed. 
        ev.Graphics.PageUnit = GraphicsUnit.Pixel

        ' This overrides the Pixel unit set just above; from here on, every coordinate is a
        ' Document unit (1/300 inch) multiplied by psx or psy.
        ev.Graphics.PageUnit = GraphicsUnit.Document

        ev.Graphics.DrawImage(AboutBox1.LogoPictureBox.Image, psx * 2000, psy * 100, psx * 290, psy * 347)

        Dim i, j, xpos, ypos, ht, width0, width1, width2, width3, width4, width5 As Integer

        Dim t As String = ""
        Dim t1 As String = ""
        Dim newFont15 As New Font(printFontType, CSng(printFontSize15))
        Dim newFont12 As New Font(printFontType, CSng(printFontSize12))
        Dim newFont10 As New Font(printFontType, CSng(printFontSize10))
        Dim newFont8 As New Font(printFontType, CSng(printFontSize8))

        t = "V9000 Seismograph"
        xpos = psx * 300
        ypos = psy * 500
        ev.Graphics.DrawString(t, newFont12, Brushes.Black, CSng(xpos), CSng(ypos))

        t = "Identity" + " " + LoggerID
        xpos = psx * 950
        ypos = psy * 500
        ev.Graphics.DrawString(t, newFont12, Brushes.Black, CSng(xpos), CSng(ypos))

        t = "System Log"
        xpos = psx * 300
        ypos = psy * 625
        ev.Graphics.DrawString(t, newFont12, Brushes.Black, CSng(xpos), CSng(ypos))


        ' Columns run left to right from 175: No. and Code are 150 wide, Date and Time 200, Status
        ' 800, Message 625 (all times psx), which totals 2125 and ends at 2300.
        xpos = psx * 175
        ypos = psy * 750
        width0 = psx * 150
        width1 = psx * 200
        width5 = psx * 800
        width4 = psx * 625

        ' Each row is 50 high. The heading row sits at 750, so the first data row lands at 800 and
        ' a full page's 50th row at 3250 (times psy).
        ht = psy * 50
        j = 0
        t = "No."

        ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
        ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width0, ht)
        xpos = xpos + width0

        t = "Date"
        ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
        ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width1, ht)
        xpos = xpos + width1

        t = "Time"
        ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
        ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width1, ht)
        xpos = xpos + width1

        t = "Code"
        ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
        ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width0, ht)
        xpos = xpos + width0

        t = "Status"
        ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
        ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width5, ht)
        xpos = xpos + width5

        t = "Message"
        ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
        ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width4, ht)
        xpos = xpos + width4


        ' Stops early when i reaches the grid row count, so the last page can be short. An empty
        ' grid prints only the heading row.
        For i = SLCount To SLCount + 49
            If i = DataGridView1.Rows.Count Then
                Exit For
            End If
            xpos = psx * 175
            ypos = ypos + psy * 50
            t = DataGridView1.Rows(i).Cells(0).Value
            ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
            ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width0, ht)
            xpos = xpos + width0

            t = DataGridView1.Rows(i).Cells(1).Value
            ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
            ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width1, ht)
            xpos = xpos + width1

            t = DataGridView1.Rows(i).Cells(2).Value
            ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
            ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width1, ht)
            xpos = xpos + width1

            t = DataGridView1.Rows(i).Cells(3).Value
            ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
            ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width0, ht)
            xpos = xpos + width0

            t = DataGridView1.Rows(i).Cells(4).Value
            ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
            ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width5, ht)
            xpos = xpos + width5

            t = DataGridView1.Rows(i).Cells(5).Value
            ev.Graphics.DrawString(t, newFont8, Brushes.Black, CSng(xpos), CSng(ypos))
            ev.Graphics.DrawRectangle(Pens.Gray, xpos, ypos, width4, ht)
            xpos = xpos + width4
        Next
        ' The fonts are created anew on every page, so they are disposed at the end of each call.
        newFont15.Dispose()
        newFont12.Dispose()
        newFont10.Dispose()
        newFont8.Dispose()

    End Sub

    ''' <summary>
    ''' Asks for a .csv target under VibFilePath; Cancel leaves without writing anything.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Dim FILENAME As String = ""
        Dim initDir As String = VibFilePath
        Dim filt As String = "csv files (*.csv)|*.csv"
        Dim dlgSave As New SaveFileDialog()
        dlgSave.InitialDirectory = initDir
        dlgSave.Filter = filt
        dlgSave.FilterIndex = 1
        dlgSave.RestoreDirectory = True
        If dlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FILENAME = dlgSave.FileName
        Else
            Exit Sub
        End If
        SLexport(FILENAME)
        MsgBox("File written")
    End Sub
    Private Sub SLexport(ByVal fnfilename)
        Dim i, j As Integer
        Dim delimChar As String = ","
        Dim n As Integer
        n = 0
        DisplayError("", 0)
        Dim objWriter As System.IO.StreamWriter
        Dim result As String = ""
        ' Writing an empty string with append False creates or empties the file, so the
        ' append-mode writer opened next starts from a blank file.
        My.Computer.FileSystem.WriteAllText(fnfilename, result, False)
        objWriter = My.Computer.FileSystem.OpenTextFileWriter(fnfilename, True)
        Dim ln As String = ""
        Dim ln2 As String = ""
        ' Writes three title lines; only the third has a second field, the logger ID.
        For j = 1 To 3
            Select Case j
                Case 1
                    result = "V9000 Seismograph"
                Case 2
                    result = "System Log "
                Case 3
                    result = "Identity "
                    result = result + delimChar + LoggerID
            End Select

            objWriter.WriteLine(result)
        Next

        ' One blank line separates the titles from the column heading line.
        objWriter.WriteLine("")

        result = "No."
        result = result + delimChar + "Date"
        result = result + delimChar + "Time"
        result = result + delimChar + "Code"
        result = result + delimChar + "Status"
        result = result + delimChar + "Message"

        objWriter.WriteLine(result)

        ' Writes the six cell values of each row joined by commas, without quoting. A value that
        ' contains a comma therefore splits into extra fields when the file is read back.
        For i = 0 To DataGridView1.Rows.Count - 1
            result = (DataGridView1.Rows(i).Cells(0).Value)
            result = result + delimChar & (DataGridView1.Rows(i).Cells(1).Value)
            result = result + delimChar & (DataGridView1.Rows(i).Cells(2).Value)
            result = result + delimChar & (DataGridView1.Rows(i).Cells(3).Value)
            result = result + delimChar & (DataGridView1.Rows(i).Cells(4).Value)
            result = result + delimChar & (DataGridView1.Rows(i).Cells(5).Value)
            objWriter.WriteLine(result)
        Next i
        objWriter.Close()

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim FILENAME As String = ""
        Dim initDir As String = VibFilePath
        Dim filt As String = "vsl files (*.vsl)|*.vsl"
        Dim dlgSave As New SaveFileDialog()
        dlgSave.InitialDirectory = initDir
        dlgSave.Filter = filt
        dlgSave.FilterIndex = 1
        dlgSave.RestoreDirectory = True
        If dlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FILENAME = dlgSave.FileName
        Else
            Exit Sub
        End If

        ' Packs 16 bytes per grid row, taken from SLarray columns 1 to 16, into one flat buffer in
        ' row order.
        Dim bytarray((DataGridView1.Rows.Count * 16)) As Byte
        Dim i, j, irec As Integer
        irec = 0
        For i = 0 To DataGridView1.Rows.Count - 1
            For j = 1 To 16
                ' Each SLarray element is implicitly converted to Byte, so a value outside 0..255
                ' raises an overflow here.
                bytarray(irec) = SLarray(i, j)
                irec = irec + 1
            Next j
        Next i

        ' Append False replaces any existing file with the packed bytes.
        My.Computer.FileSystem.WriteAllBytes(FILENAME, bytarray, False)
        MsgBox("File written")
    End Sub
End Class

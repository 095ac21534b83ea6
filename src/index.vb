' Shows a logger's event index in a grid, lets the user mark events, opens an event on
' double-click, and prints the index. Iarray holds each event's 64 record bytes and IndexSelect
' its mark, both keyed by the event number in grid column 0, so marks survive sorting. A
' double-click copies the event's bytes into eisdata and then hands the event either to
' DataVault.DataVaultEvent or to logevent, depending on IfileSource. Printing starts when the
' form's Text changes while Tag holds a command word. Each PrintDocument prints one page of up to
' 50 rows, and IndexCount carries the first row of the current batch from the calling loop into
' pd_PrintPage.
Imports System.Math
Imports System.IO.Ports
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports Microsoft.Win32


Public Class index

    ''' <summary>
    ''' First grid row of the print batch now being drawn. The print loops set it to 0 and advance
    ''' it by 50 after each document, and pd_PrintPage reads it to pick its rows.
    ''' </summary>
    Dim IndexCount As Integer


    ''' <summary>
    ''' Iarray is keyed by event number (0 to 10000) with record bytes at 1 to 64, and IndexSelect
    ''' by event number too, so a selection stays with its event when the grid is sorted.
    ''' </summary>
    Public Iarray(10000, 64)
    Public IndexSelect(10000)
    ''' <summary>
    ''' Event number of the last double-clicked row, used as the first index into Iarray.
    ''' </summary>
    Public eisel As Integer

    ''' <summary>
    ''' Untyped. When it equals 1, a double-click passes the event to DataVault.DataVaultEvent
    ''' instead of calling logevent.
    ''' </summary>
    Public IfileSource
    ''' <summary>
    ''' Column offset for the Ch B block: 0 for one channel, 4 when StatData(6) bit b1 is set. Size
    ''' sits at 8 + chboff and Selected at 9 + chboff.
    ''' </summary>
    Public chboff As Integer = 0


    ''' <summary>
    ''' Sets the MDI parent, fills the logger label and builds the grid columns. chboff is set here,
    ''' so the click handlers and IndexRowDeselect depend on Load having run first.
    ''' </summary>
    Private Sub logindex_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ' The serial part takes Len-17 characters from position 17, so a 20-character ID gives 3
        ' characters there. Math.Max stops an ID of 16 characters or fewer from passing a negative
        ' length to Mid.
        Label1.Text = Mid(LoggerID, 1, 16) & " S/N " & Mid(LoggerID, 17, Math.Max(Len(LoggerID) - 17, 0))
        Label1.Update()

        If ((StatData(6) And b1) <> 0) Then
        End If
        If ((StatData(6) And b2) <> 0) Then
        End If

        With DataGridView1
            .Rows.Clear()
            ' Ten columns, 0 to 9, fit one channel. The Ch B branch below raises this to 14.
            .ColumnCount = 10
            .Columns(0).HeaderText = "Event No."
            .Columns(1).HeaderText = "Date"
            .Columns(2).HeaderText = "Time"
            .Columns(3).HeaderText = "Mode"
            .Columns(4).HeaderText = "Ch A " & Chr(13) & "Units"
            .Columns(5).HeaderText = "Ch A " & Chr(13) & "Long."
            .Columns(6).HeaderText = "Ch A " & Chr(13) & "Vert.  "
            .Columns(7).HeaderText = "Ch A " & Chr(13) & "Tran."
            ' Bit b1 of StatData(6) adds four Ch B columns, moving Size and Selected from 8 and 9
            ' to 12 and 13.
            If ((StatData(6) And b1) <> 0) Then
                chboff = 4
                .ColumnCount = 14
                .Columns(8).HeaderText = "Ch B " & Chr(13) & "Units"
                .Columns(9).HeaderText = "Ch B " & Chr(13) & "Long."
                .Columns(10).HeaderText = "Ch B " & Chr(13) & "Vert."
                .Columns(11).HeaderText = "Ch B " & Chr(13) & "Tran."
                .Columns(12).HeaderText = "Size"
                .Columns(13).HeaderText = "Selected"
                .Columns(12).SortMode = DataGridViewColumnSortMode.NotSortable
            Else
                .Columns(8).HeaderText = "Size"
                .Columns(9).HeaderText = "Selected"
                .Columns(8).SortMode = DataGridViewColumnSortMode.NotSortable
            End If

            ' Date, Time and Size cannot be sorted. Sorting by any other column reorders rows, and
            ' IndexSelect follows the event number in column 0.
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Update()
        End With
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' RowIndex is -1 for a header click, so the lower bound keeps header clicks away from row
        ' access.
        If e.RowIndex >= 0 And e.RowIndex < DataGridView1.Rows.Count Then
            DataGridView1.Rows(e.RowIndex).Cells(0).Selected = True
            ' Cells(0).Value is converted implicitly to the array index. Clicking toggles the
            ' event between 0 and 1, and the Selected column text and colour follow that value.
            If (IndexSelect(DataGridView1.Rows(e.RowIndex).Cells(0).Value) = 0) Then
                IndexSelect(DataGridView1.Rows(e.RowIndex).Cells(0).Value) = 1
                DataGridView1.Rows(e.RowIndex).Cells(9 + chboff).Value = "Selected"
                DataGridView1.Rows(e.RowIndex).Cells(9 + chboff).Style.BackColor = Color.Cornsilk
            Else
                IndexSelect(DataGridView1.Rows(e.RowIndex).Cells(0).Value) = 0
                DataGridView1.Rows(e.RowIndex).Cells(9 + chboff).Value = ""
                DataGridView1.Rows(e.RowIndex).Cells(9 + chboff).Style.BackColor = SystemColors.Window
            End If


        End If

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub


    ''' <summary>
    ''' Toggles the row's mark the same way CellClick does, then opens the event. Its record comes
    ''' either from DataVault or from the logger through logevent.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        Dim dsl, nos, BLKS, t, n, P, i As Integer
        If e.RowIndex >= 0 And e.RowIndex < DataGridView1.Rows.Count Then
            ' Deselects the Selected cell and selects column 0 instead, so the selection highlight
            ' does not cover the Cornsilk back colour.
            DataGridView1.Rows(e.RowIndex).Cells(9 + chboff).Selected = False
            DataGridView1.Rows(e.RowIndex).Cells(0).Selected = True
            If (IndexSelect(DataGridView1.Rows(e.RowIndex).Cells(0).Value) = 0) Then
                IndexSelect(DataGridView1.Rows(e.RowIndex).Cells(0).Value) = 1
                DataGridView1.Rows(e.RowIndex).Cells(9 + chboff).Value = "Selected"
                DataGridView1.Rows(e.RowIndex).Cells(9 + chboff).Style.BackColor = Color.Cornsilk
            Else
                IndexSelect(DataGridView1.Rows(e.RowIndex).Cells(0).Value) = 0
                DataGridView1.Rows(e.RowIndex).Cells(9 + chboff).Value = ""
                DataGridView1.Rows(e.RowIndex).Cells(9 + chboff).Style.BackColor = SystemColors.Window
            End If

            eisel = CInt(DataGridView1.Rows(e.RowIndex).Cells(0).Value)

            ' eisdata gets the record bytes for indices 1 to 64, the same layout as Iarray.
            For i = 1 To 64
                eisdata(i) = Iarray(eisel, i)
            Next

            If IfileSource = 1 Then
                DataVault.DataVaultEvent(eisel)
            Else

                dsl = 0
                t = 0
                P = 0
                n = 0
                nos = 0
                ' The transfer block size is 24 unless the port is TCP, in which case
                ' TCPMaxBlockSize is used.
                BLKS = 24
                If CommPortNumber = "TCP" Then
                    BLKS = TCPMaxBlockSize
                End If

                ' Bytes 9 (low) and 10 (high) form a 16-bit count, which is divided by 4 with the
                ' remainder dropped, then 1 is added. For example, bytes 8 and 1 give 264, 264/4 =
                ' 66, so nos = 67.
                nos = 1 + Int((Iarray(eisel, 9) + (256 * Iarray(eisel, 10))) / 4)

                ' Record bytes 4, 3, 2 and 1 are passed to logevent in that order as dsl, t, P and
                ' n.
                dsl = Iarray(eisel, 4)
                t = Iarray(eisel, 3)
                P = Iarray(eisel, 2)
                n = Iarray(eisel, 1)
                logevent(dsl, t, P, n, nos, BLKS)
            End If


        End If

    End Sub

    ''' <summary>
    ''' Tag carries the print command. Each branch resets Tag before it calls the print routine, so
    ''' a later Text change does not repeat the job. The reset values match none of the tests, so at
    ''' most one branch runs.
    ''' </summary>
    Private Sub chart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        If Me.Tag = "Print" Then
            Me.Tag = "I"
            printout()
        End If
        If Me.Tag = "Setup" Then
            Me.Tag = "S"
            printset()
        End If
        If Me.Tag = "Preview" Then
            Me.Tag = "I"
            printpreview()
        End If
    End Sub
    ''' <summary>
    ''' Opens one preview dialog per 50-row batch and moves IndexCount on only after the dialog
    ''' closes. The Do...Loop Until body runs once even when the grid is empty.
    ''' </summary>
    Private Sub printpreview()
        IndexCount = 0
        Dim pd As Printing.PrintDocument
        Do
            pd = New Printing.PrintDocument
            ' A new document is created on every pass, so each handler is attached exactly once
            ' per document.
            AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage

            PrintPreviewDialog1.WindowState = FormWindowState.Normal
            PrintPreviewDialog1.StartPosition = FormStartPosition.CenterScreen
            PrintPreviewDialog1.ClientSize = New System.Drawing.Size(1000, 1000)
            PrintPreviewDialog1.Document = pd
            PrintPreviewDialog1.ShowDialog()
            IndexCount += 50
        Loop Until IndexCount >= DataGridView1.Rows.Count
    End Sub
    Public Sub printset()
        ' The dialog opens on the printer saved in PrName, and the chosen name is stored back into
        ' PrName. printout later reuses both the name and the dialog's settings without asking
        ' again.
        PrintDialog1.PrinterSettings.PrinterName = PrName

        Dim pd As Printing.PrintDocument
        If (PrintDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK) Then
            MsgBox("cancelled")
            Exit Sub
        End If
        PrName = PrintDialog1.PrinterSettings.PrinterName
        MsgBox(PrName)
        IndexCount = 0
        Do
            pd = New Printing.PrintDocument
            pd.PrinterSettings = PrintDialog1.PrinterSettings
            pd.PrinterSettings.PrinterName = PrName

            ' When the printer name contains "PDF", each batch goes to its own file. The number is
            ' 1 + IndexCount/50, so the batch that starts at row 100 is written as "Index3".
            If InStr(PrName, "PDF") <> 0 Then
                Dim fn As String = VibFilePath & "\" & "test" & "PDF" & " Index" & CStr(1 + (IndexCount / 50)) & ".pdf"
                pd.PrinterSettings.PrintFileName = fn
                pd.PrinterSettings.PrintToFile = True
            End If


            AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
            pd.Print()
            IndexCount += 50
        Loop Until IndexCount >= DataGridView1.Rows.Count
    End Sub
    ''' <summary>
    ''' Prints every 50-row batch straight away, using the PrintDialog1 settings and PrName left by
    ''' the last printset.
    ''' </summary>
    Public Sub printout()
        Dim pd As Printing.PrintDocument

        IndexCount = 0

        Do
            pd = New Printing.PrintDocument
            pd.PrinterSettings = PrintDialog1.PrinterSettings
            pd.PrinterSettings.PrinterName = PrName

            If InStr(PrName, "PDF") <> 0 Then
                Dim fn As String = VibFilePath & "\" & "test" & "PDF" & " Index" & CStr(1 + (IndexCount / 50)) & ".pdf"
                pd.PrinterSettings.PrintFileName = fn
                pd.PrinterSettings.PrintToFile = True
            End If

            AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage
            pd.Print()
            IndexCount += 50
        Loop Until IndexCount >= DataGridView1.Rows.Count

    End Sub
    ''' <summary>
    ''' HasMorePages is never set, so each document prints a single page. This is why the callers
    ''' create a new document for each 50 rows.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
 ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        ev.Graphics.PageUnit = GraphicsUnit.Pixel
        ' Document units are 1/300 inch. Every position and size below is scaled by psx or psy.
        ev.Graphics.PageUnit = GraphicsUnit.Document
        ev.Graphics.DrawImage(AboutBox1.LogoPictureBox.Image, psx * 2000, psy * 100, psx * 290, psy * 347)

        Dim colw, colpos, rowpos, rowno, i, j As Integer
        Dim EventData() As Byte
        Dim PE As Double
        Dim font15, font12, font10, font9 As Font
        Dim out As String
        Dim ht As Integer
        out = ""


        font15 = New Font(Printfonttype, printFontSize15)
        font12 = New Font(Printfonttype, printFontSize12)
        font10 = New Font(Printfonttype, printFontSize10)
        font9 = New Font(Printfonttype, printFontSize9)
        Dim label As String = ""
        label = "V9000 Seismograph"
        ev.Graphics.DrawString(label, font12, Brushes.Black, psx * 300, psy * 500)
        ' The serial number is StatData(0) plus 256 times StatData(1).
        label = "Serial Number " & StatData(0) + 256 * StatData(1)
        ev.Graphics.DrawString(label, font12, Brushes.Black, psx * 950, psy * 500)
        label = "Calibrate by: " & StatData(16) & "/20" & StatData(17)
        ev.Graphics.DrawString(label, font12, Brushes.Black, psx * 1600, psy * 500)


        label = "Event index"
        ev.Graphics.DrawString(label, font12, Brushes.Black, psx * 300, psy * 625)
        label = "Identity "
        ' The identity is printed as 16 characters from bytes 32 to 47, unless byte 32 is 255, in
        ' which case only the "Identity " label is printed.
        If StatData(32) <> 255 Then
            For i = 32 To 47
                label = label & Chr(StatData(i))
            Next

        End If
        ev.Graphics.DrawString(label, font12, Brushes.Black, psx * 1225, psy * 625)


        ' rowpos moves across the page (x) and colpos moves down (y). ht is the cell height.
        rowpos = psx * 225
        colpos = psy * 750
        colw = psx * 400
        ht = psy * 50
        ' With Ch B there are seven columns instead of six. At 337 each, 225 + 7×337 = 2584,
        ' compared with 225 + 6×400 = 2625 for one channel.
        If (StatData(6) And b1) = b1 Then
            colw = psx * 337
        End If
        rowno = 0

        label = "Event no."
        ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
        ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)

        rowpos = rowpos + colw
        label = "Date"
        ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
        ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)

        rowpos = rowpos + colw
        label = "Time"
        ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
        ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)

        rowpos = rowpos + colw
        label = "Mode"
        ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
        ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)
        rowpos = rowpos + colw

        label = "Ch A max"
        ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
        ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)
        rowpos = rowpos + colw
        If (StatData(6) And b1) <> 0 Then
            label = "Ch B max "
            ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
            ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)
            rowpos = rowpos + colw
        End If

        ' Rows are taken in the grid's current order, so sorting changes the print order. The Exit
        ' For ends the last, partly filled page.
        For rowno = IndexCount To IndexCount + 49
            If rowno = DataGridView1.Rows.Count Then
                Exit For
            End If


            rowpos = psx * 225
            colpos = colpos + psy * 50
            i = DataGridView1.Rows(rowno).Cells(0).Value
            ' ReDim gives indices 0 to 64, which keeps the 1-based byte positions used by Iarray.
            ReDim EventData(64)
            For j = 1 To 64
                EventData(j) = Iarray(i, j)
            Next
            label = CStr(i)
            ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
            ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)

            rowpos = rowpos + colw
            label = CStr(Edate(EventData(11), EventData(12), EventData(13)))
            ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
            ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)

            rowpos = rowpos + colw
            label = CStr(Etime(EventData(14), EventData(15), EventData(16)))

            ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
            ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)

            rowpos = rowpos + colw
            label = CStr(Etype(EventData(5)))
            ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
            ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)

            rowpos = rowpos + colw
            ' The low nibble of byte 17 holds the Ch A units. Bit b3 of byte 17 switches the axis
            ' labels from L/V/T to X/Y/Z.
            PE = Eformat(evalue(EventData(20), EventData(19), EventData(17) And b0123))
            If (EventData(17) And b3) <> 0 Then
                label = "(X)  "
            Else
                label = "(L)  "
            End If
            If PE <= Eformat(evalue(EventData(22), EventData(21), EventData(17) And b0123)) Then
                PE = Eformat(evalue(EventData(22), EventData(21), EventData(17) And b0123))
                If (EventData(17) And b3) <> 0 Then
                    label = "(Y)  "
                Else
                    label = "(V)  "
                End If
            End If
            If PE <= Eformat(evalue(EventData(24), EventData(23), EventData(17) And b0123)) Then
                PE = Eformat(evalue(EventData(24), EventData(23), EventData(17) And b0123))
                If (EventData(17) And b3) <> 0 Then
                    label = "(Z)  "
                Else
                    label = "(T)  "
                End If
            End If
            label = label & PE
            label = EUnits(label, EventData(17) And b0123)
            ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
            ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)
            rowpos = rowpos + colw

            ' Bit b7 of byte 5 marks Ch B data for this event. Ch B uses the high nibble of byte
            ' 17 for units, and its labels are always L/V/T because b3 is not checked here.
            If (EventData(5) And b7) Then
                PE = Eformat(evalue(EventData(26), EventData(25), EventData(17) And b4567))
                label = "(L)  "
                If PE <= Eformat(evalue(EventData(28), EventData(27), EventData(17) And b4567)) Then
                    PE = Eformat(evalue(EventData(28), EventData(27), EventData(17) And b4567))
                    label = "(V)  "
                End If
                If PE <= Eformat(evalue(EventData(30), EventData(29), EventData(17) And b4567)) Then
                    PE = Eformat(evalue(EventData(30), EventData(29), EventData(17) And b4567))
                    label = "(T)  "
                End If
                label = label & PE
                label = EUnits(label, EventData(17) And b4567)
                ev.Graphics.DrawString(label, font9, Brushes.Black, rowpos, colpos)
                ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)
                rowpos = rowpos + colw

            Else
                ' On a two-channel logger, an event without Ch B still gets an empty box so the
                ' row stays aligned with the header.
                If (StatData(6) And b1) <> 0 Then
                    ev.Graphics.DrawRectangle(System.Drawing.Pens.Gray, rowpos, colpos, colw, ht)
                    rowpos = rowpos + colw
                End If
            End If
        Next
        font15.Dispose()
        font12.Dispose()
        font10.Dispose()
        font9.Dispose()

    End Sub


    ''' <summary>
    ''' rowno is a grid row index, not an event number. The row's event is found through column 0,
    ''' and the method clears the mark the same way the deselect branch of CellClick does.
    ''' </summary>
    Public Sub IndexRowDeselect(rowno)


        IndexSelect(DataGridView1.Rows(rowno).Cells(0).Value) = 0
        DataGridView1.Rows(rowno).Cells(9 + chboff).Value = ""
        DataGridView1.Rows(rowno).Cells(9 + chboff).Style.BackColor = SystemColors.Window


    End Sub

End Class

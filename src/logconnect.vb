Public Class logconnect

    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child after its window exists leaves a stray top-level
        ' window behind, so the parent is set before the window is created too.
        MdiParent = vib9000Parent
    End Sub

    ''' <summary>
    ''' Looks for the logger on every serial port while the form loads, so that callers which check
    ''' CommPortNumber right after Show see the result. The first port whose identity reply holds
    ''' the maker's name (the same test TCPConnect makes) is kept; otherwise CommPortNumber is "".
    ''' </summary>
    Private Sub logconnect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        Cursor.Current = Cursors.WaitCursor
        CommPortNumber = ""
        For Each port As String In My.Computer.Ports.SerialPortNames
            Label2.Text = "Trying " & port
            Label2.Update()
            CommPortNumber = port
            LoggerID = ""
            logidentity()
            If InStr(LoggerID, "Alrivia", CompareMethod.Text) > 0 Then Exit For
            CommPortNumber = ""
        Next
        If CommPortNumber = "" Then
            vib9000Parent.ToolStripStatusLabel1.Text = ""
            Label1.Text = "No logger found"
            Label2.Text = ""
            MsgBox("No logger found on the serial ports", MsgBoxStyle.Exclamation, "Logger Connection")
            ' Closed once loading is over, so that the next logger command searches again.
            BeginInvoke(New MethodInvoker(AddressOf Close))
        Else
            Label1.Text = "Connected: " & CommPortNumber
            Label2.Text = Mid(LoggerID, 1, 16) & " S/N " & Mid(LoggerID, 17, Len(LoggerID) - 17)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Close()
    End Sub
End Class

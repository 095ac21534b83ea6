' These windows become children of the main window in their Load. Under Mono a form made a child
' only after its window exists is closed with a paint still queued for the old window, whose
' ObjectDisposedException ends the program; so they are made children as they are created, and
' the line in Load finds it already done.
Partial Class LogTime
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class LogBatCalib
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class systemlog
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class SysLog
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class TCPTest
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class DataVault
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class index
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class eventheader
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class CollectData
    Public Sub New()
        InitializeComponent()
        MdiParent = My.Forms.vib9000Parent
    End Sub
End Class

Partial Class bootload
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class logcalibrate
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class LogIdent
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class LogType
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class logSerial
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

Partial Class LogBSN
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub
End Class

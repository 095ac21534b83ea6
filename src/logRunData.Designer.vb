'Shell: filled by issue 4.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class logRunData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.LabelEvtype = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(12, 12)
        Me.RadioButton1.Name = "RadioButton1"
        '
        'LabelEvtype
        '
        Me.LabelEvtype.Location = New System.Drawing.Point(12, 40)
        Me.LabelEvtype.Name = "LabelEvtype"
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(12, 68)
        Me.Label35.Name = "Label35"
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(12, 96)
        Me.Label37.Name = "Label37"
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(12, 124)
        Me.Label39.Name = "Label39"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 152)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.LabelEvtype)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.ProgressBar1)
        '
        'logRunData
        '
        Me.ClientSize = New System.Drawing.Size(300, 192)
        Me.Name = "logRunData"
        Me.Text = "logRunData"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelEvtype As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class

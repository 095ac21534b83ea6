<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class eventheader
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.DataGridView2 = New System.Windows.Forms.DataGridView
        Me.DataGridView3 = New System.Windows.Forms.DataGridView
        Me.DataGridView4 = New System.Windows.Forms.DataGridView
        Me.DataGridView5 = New System.Windows.Forms.DataGridView
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.AutoSize = True
        Me.Label1.Text = "Reading event"
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(150, 9)
        Me.Label2.AutoSize = True
        Me.Label2.Text = ""
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(430, 240)
        Me.Label4.Size = New System.Drawing.Size(120, 20)
        Me.Label4.Text = ""
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(430, 30)
        Me.Button1.Size = New System.Drawing.Size(110, 26)
        Me.Button1.Text = "Waveform"
        Me.Button1.Enabled = False
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 3
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(430, 60)
        Me.Button2.Size = New System.Drawing.Size(110, 26)
        Me.Button2.Text = "Save"
        Me.Button2.Enabled = False
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 4
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(430, 90)
        Me.Button3.Size = New System.Drawing.Size(110, 26)
        Me.Button3.Text = "Export"
        Me.Button3.Enabled = False
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 5
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(430, 120)
        Me.Button4.Size = New System.Drawing.Size(110, 26)
        Me.Button4.Text = "Peak Max."
        Me.Button4.Enabled = False
        Me.Button4.Name = "Button4"
        Me.Button4.TabIndex = 6
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(430, 150)
        Me.Button5.Size = New System.Drawing.Size(110, 26)
        Me.Button5.Text = "Raw Data"
        Me.Button5.Visible = False
        Me.Button5.Name = "Button5"
        Me.Button5.TabIndex = 7
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(430, 180)
        Me.Button6.Size = New System.Drawing.Size(110, 26)
        Me.Button6.Text = "Peak Max."
        Me.Button6.Visible = False
        Me.Button6.Name = "Button6"
        Me.Button6.TabIndex = 8
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(430, 210)
        Me.Button7.Size = New System.Drawing.Size(110, 26)
        Me.Button7.Text = "Location"
        Me.Button7.Visible = False
        Me.Button7.Name = "Button7"
        Me.Button7.TabIndex = 9
        '
        'DataGridView1
        '
        Me.DataGridView1.Location = New System.Drawing.Point(12, 30)
        Me.DataGridView1.Size = New System.Drawing.Size(400, 210)
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.ColumnHeadersVisible = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.TabIndex = 10
        '
        'DataGridView2
        '
        Me.DataGridView2.Location = New System.Drawing.Point(12, 250)
        Me.DataGridView2.Size = New System.Drawing.Size(540, 110)
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.ReadOnly = True
        Me.DataGridView2.RowHeadersVisible = False
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.TabIndex = 11
        '
        'DataGridView3
        '
        Me.DataGridView3.Location = New System.Drawing.Point(12, 400)
        Me.DataGridView3.Size = New System.Drawing.Size(540, 110)
        Me.DataGridView3.AllowUserToAddRows = False
        Me.DataGridView3.ReadOnly = True
        Me.DataGridView3.RowHeadersVisible = False
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.TabIndex = 12
        '
        'DataGridView4
        '
        Me.DataGridView4.Location = New System.Drawing.Point(12, 400)
        Me.DataGridView4.Size = New System.Drawing.Size(330, 50)
        Me.DataGridView4.AllowUserToAddRows = False
        Me.DataGridView4.ReadOnly = True
        Me.DataGridView4.RowHeadersVisible = False
        Me.DataGridView4.Visible = False
        Me.DataGridView4.Name = "DataGridView4"
        Me.DataGridView4.TabIndex = 13
        '
        'DataGridView5
        '
        Me.DataGridView5.Location = New System.Drawing.Point(12, 400)
        Me.DataGridView5.Size = New System.Drawing.Size(330, 50)
        Me.DataGridView5.AllowUserToAddRows = False
        Me.DataGridView5.ReadOnly = True
        Me.DataGridView5.RowHeadersVisible = False
        Me.DataGridView5.ColumnHeadersVisible = False
        Me.DataGridView5.Visible = False
        Me.DataGridView5.Name = "DataGridView5"
        Me.DataGridView5.TabIndex = 14
        '
        'eventheader
        '
        Me.ClientSize = New System.Drawing.Size(564, 372)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.DataGridView2)
        Me.Controls.Add(Me.DataGridView3)
        Me.Controls.Add(Me.DataGridView4)
        Me.Controls.Add(Me.DataGridView5)
        Me.Name = "eventheader"
        Me.Text = "Event Summary"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView4 As System.Windows.Forms.DataGridView
End Class

''' <summary>
''' An About dialog that fills its title and labels from the application's assembly information on
''' load, and also acts as a hidden switch: clicks on the version label are counted, every third one
''' sets testmode to 1 and shows a set of menu items on vib9000Parent, and every other click sets
''' testmode to 0 and hides them.
''' </summary>
Public NotInheritable Class AboutBox1
    ''' <summary>
    ''' Counts version-label clicks since the form loaded or since the last third click, so between
    ''' clicks it only holds 0, 1 or 2.
    ''' </summary>
    Dim KeyCount As Integer
    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the title of the form.
        KeyCount = 0
        Dim applicationTitle As String
        ' Falls back to the assembly name when no title is set; GetFileNameWithoutExtension drops
        ' any text after the last dot.
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", applicationTitle)
        ' Initialize all of the text displayed on the About Box.
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.TextBoxDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub LabelCompanyName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCompanyName.Click

    End Sub

    Private Sub LogoPictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogoPictureBox.Click

    End Sub

    Private Sub LabelVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelVersion.Click
        KeyCount = KeyCount + 1
        ' Tracing from load: clicks one and two raise KeyCount to 1 and 2 and take the Else
        ' branch, the third reaches 3, shows the items and resets the count to 0, and a fourth
        ' counts as 1 and hides them again.
        If (KeyCount = 3) Then
            KeyCount = 0
            testmode = 1
            vib9000Parent.ToolStripSeparator11.Visible = True
            vib9000Parent.CalibrationDateToolStripMenuItem.Visible = True
            vib9000Parent.BatteryCalibrate.Visible = True
            vib9000Parent.LoggerIdentityToolStripMenuItem1.Visible = True
            vib9000Parent.LoggerTypeToolStripMenuItem1.Visible = True
            vib9000Parent.SerialNumberToolStripMenuItem1.Visible = True
            vib9000Parent.ToolStripSeparator12.Visible = True
            vib9000Parent.MPUIdentity.Visible = True
            vib9000Parent.ModemSetup.Visible = True
            vib9000Parent.TestToolStripMenuItem.Visible = True
            vib9000Parent.VaultToolStripMenuItem.Visible = True
        Else
            ' Any click that is not a third one, including the first two, clears testmode and
            ' hides the items, so they stay visible only until the label is clicked again.
            testmode = 0
            vib9000Parent.TestToolStripMenuItem.Visible = False
            vib9000Parent.VaultToolStripMenuItem.Visible = False
            vib9000Parent.ToolStripSeparator11.Visible = False
            vib9000Parent.CalibrationDateToolStripMenuItem.Visible = False
            vib9000Parent.BatteryCalibrate.Visible = False
            vib9000Parent.LoggerIdentityToolStripMenuItem1.Visible = False
            vib9000Parent.LoggerTypeToolStripMenuItem1.Visible = False
            vib9000Parent.SerialNumberToolStripMenuItem1.Visible = False
            vib9000Parent.ToolStripSeparator12.Visible = False
            vib9000Parent.MPUIdentity.Visible = False
            vib9000Parent.ModemSetup.Visible = False
            vib9000Parent.TestToolStripMenuItem.Visible = False
            vib9000Parent.VaultToolStripMenuItem.Visible = False
        End If
    End Sub
End Class

Option Strict Off
Option Explicit On

Partial Public Class eventheader
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button

    Public Eventdata() As Byte
    Dim EditLocationNew As New EditLocation

    Private Sub eventheader_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Dim a1 As String
        ' The header changes only while the location editor is visible.
        If (EditLocationNew.Visible = True) Then
            Dim q As Integer
            a1 = ""
            a1 = EditLocationNew.TextBox1.Text
            If (Len(a1) > 16) Then
                a1 = Mid$(a1, 1, 16) 'truncate name to 16 char
            End If
            Label4.Text = a1

            'has to loop through the name 
            For q = 1 To 16
                If q <= Len(a1) Then
                    ' q+63 places name characters 1 to 16 at header bytes 64 to 79, e.g. q = 1
                    ' writes byte 64.
                    EvHeadData(q + 63) = Asc(Mid$(a1, q, 1)) 'assigns name
                Else
                    ' Spaces pad short names so all 16 bytes are rewritten and no earlier name
                    ' remains.
                    EvHeadData(q + 63) = Asc(" ") 'assigns name
                End If
            Next

            ' Only bytes 64 to 79 are copied, leaving the rest of Eventdata unchanged.
            For q = 64 To 79
                Eventdata(q) = EvHeadData(q)
            Next q

        End If
    End Sub

    Private Sub eventheader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent 'not sure why the ide removed this line. I keep adding it again
        If KeyMode = 3 Then
            Button5.Visible = True
            Button7.Visible = True
        End If
        If testmode = 1 Then
            Button5.Visible = True
            Button7.Visible = True
        End If

    End Sub

End Class

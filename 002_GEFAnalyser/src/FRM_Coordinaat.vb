Public Class FRM_Coordinaat

    Private Sub FRM_Coordinaat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A coordinate of exactly 0 counts as missing, so its field starts empty.
        If XCoord <> 0 Then
            TXT_X.Text = XCoord
        Else
            TXT_X.Text = ""
        End If
        If YCoord <> 0 Then
            TXT_Y.Text = YCoord
        Else
            TXT_Y.Text = ""
        End If

        If ZCoord <> 0 Then
            TXT_Z.Text = ZCoord
        Else
            TXT_Z.Text = ""
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TXT_X.Text = "" Or TXT_Y.Text = "" Or TXT_Z.Text = "" Then
            MsgBox("Er dient een waarde ingevuld te worden voor alle velden!")
        Else
            ' Hide keeps the form and its typed values alive after it disappears.
            Me.Hide()
        End If

    End Sub
End Class

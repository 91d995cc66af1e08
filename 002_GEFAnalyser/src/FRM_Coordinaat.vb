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
            ' The typed values become the coordinates of the current GEF file. Setting DialogResult ends
            ' the dialog and enables the import form again; the form is only hidden, so its typed values stay.
            XCoord = CDbl(TXT_X.Text)
            YCoord = CDbl(TXT_Y.Text)
            ZCoord = CDbl(TXT_Z.Text)
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub BTN_PickCoordinate_Click(sender As Object, e As EventArgs) Handles BTN_PickCoordinate.Click
        ' A point picked in the drawing fills all three boxes; a cancelled pick leaves them as they are.
        Dim Ptres As Autodesk.AutoCAD.EditorInput.PromptPointResult = AcadDoc.Editor.GetPoint(vbLf & "Prik de locatie van de boring: ")
        If Ptres.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            TXT_X.Text = Ptres.Value.X
            TXT_Y.Text = Ptres.Value.Y
            TXT_Z.Text = Ptres.Value.Z
        End If
    End Sub
End Class

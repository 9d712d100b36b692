''' <summary>
''' Writes "1" or "2" to the OptTransActiv value under MTSheetManager\Opciones, depending on which
''' radio button is checked, then closes the dialog.
''' </summary>
Public Class FrmOpcionesTransferencia
    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        If RbMarcarActivacion.Checked = True Then
            EscribirRegistroData("MTSheetManager", "Opciones", "OptTransActiv", "1")
        ElseIf RbEliminarActivacion.Checked = True Then
            EscribirRegistroData("MTSheetManager", "Opciones", "OptTransActiv", "2")
        End If
        ' OK is returned even when neither option is checked and nothing was written.
        DialogResult = DialogResult.OK
    End Sub
End Class

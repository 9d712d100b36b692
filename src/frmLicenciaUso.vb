''' <summary>
''' Writes "1", "2" or "3" to the LoadOpc value under MTSheetManager\Opciones, depending on the
''' checked radio button, then returns OK.
''' </summary>
Public Class frmLicenciaUso
    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        If RbIniciarPrueba.Checked = True Then
            EscribirRegistroData("MTSheetManager", "Opciones", "LoadOpc", "1")
        ElseIf RbIngresarCodigo.Checked = True Then
            EscribirRegistroData("MTSheetManager", "Opciones", "LoadOpc", "2")
        Else
            EscribirRegistroData("MTSheetManager", "Opciones", "LoadOpc", "3")
        End If
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Cancelling writes nothing to LoadOpc.
    ''' </summary>
    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click

    End Sub
End Class

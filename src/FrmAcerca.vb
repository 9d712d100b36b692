''' <summary>
''' About window: when it loads, it fills labels with the app version, the product id, the server's
''' available version and an activation message picked from a delivery code, then shows or hides
''' four update labels together. Two link labels open addresses through explorer.exe.
''' </summary>
Public Class FrmAcerca
    Private Sub LinkLabelUrl_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelUrl.LinkClicked
        ' Hands UrlHome to explorer.exe as its argument, which opens the address with the system's
        ' default handler.
        Dim processStartInfo As ProcessStartInfo = New ProcessStartInfo("explorer.exe", UrlHome)
        Process.Start(processStartInfo)
    End Sub

    Private Sub FrmAcerca_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblVersion.Text = "Versión " & My.Application.Info.Version.ToString
        ' Without a connection, the label shows fixed text and Str_id_producto is not used.
        If ConexionInternet = True Then
            TxtIdDelProducto.Text = "Id del Producto: " & Str_id_producto
        Else
            TxtIdDelProducto.Text = "Con Id Producto."
        End If
        LblActualizar2.Text = "Versión actual: " & VersionAPP.ToString
        LblActualizar3.Text = "Versión disponible: " & VersionAppServidor
        ' The code is compared as text: "-1" and "-2" share one message, and any other value
        ' outside "-1" to "3" leaves lblInfoActivacion unchanged.
        If VersionEntregaAPP = "-1" Or VersionEntregaAPP = "-2" Then
            lblInfoActivacion.Text = "Producto sin activar. Las características de esta aplicación no están disponibles hasta que active el producto o lo pruebe por 15 días."
        ElseIf VersionEntregaAPP = "0" Then
            lblInfoActivacion.Text = "Producto completo sin activar."
        ElseIf VersionEntregaAPP = "1" Then
            lblInfoActivacion.Text = "Producto completo sin activar con evaluación temporal indefinida."
        ElseIf VersionEntregaAPP = "2" Then
            If DiasREstantes > 0 Then
                lblInfoActivacion.Text = "Producto sin activar. Las características de esta aplicación solo están disponibles durante " & DiasREstantes & " días más."
                ' For DiasREstantes = 5 the plural text "5 días más" stays; for 1 it is
                ' overwritten with the singular "1 día más".
                If DiasREstantes = 1 Then
                    lblInfoActivacion.Text = "Producto sin activar. Las características de esta aplicación solo están disponibles durante " & DiasREstantes & " día más."
                End If
            Else
                lblInfoActivacion.Text = "Producto sin activar. Las características de esta aplicación no están disponibles hasta que active el producto."
            End If
        ElseIf VersionEntregaAPP = "3" Then
            lblInfoActivacion.Text = "Producto activado con una licencia de uso."
        End If

        ' The purchase link LblActualizar4 is visible only when an update exists.
        LblActualizar1.Visible = ExisteActualizacion
        LblActualizar2.Visible = ExisteActualizacion
        LblActualizar3.Visible = ExisteActualizacion
        LblActualizar4.Visible = ExisteActualizacion
    End Sub

    Private Sub LblActualizar4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LblActualizar4.LinkClicked
        ' Same as LinkLabelUrl, but opens UrlCompra.
        Dim processStartInfo As ProcessStartInfo = New ProcessStartInfo("explorer.exe", UrlCompra)
        Process.Start(processStartInfo)
    End Sub
End Class

''' <summary>
''' Activates the application on this PC through a license server. The entered code is first checked
''' with a count request, and the reply leads to an error message, a new activation, an offer of
''' help when the activations are used up, or a transfer from another PC. Each request is built from
''' RutaCoreData plus the code and the machine identifier CodMaqStr, and each reply is compared as
''' plain text. A successful activation or transfer sets the shared VersionEntregaAPP to "3", sets
''' DialogResult to OK and closes the form.
''' </summary>
Public Class FrmActivacion
    ''' <summary>
    ''' The help form is kept in a field so that repeated clicks reuse one window while it stays
    ''' open.
    ''' </summary>
    Private frmAyuda As New FrmAyuda
    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        ' Verificacion
        If txtIDActivacion.Text <> "" Then
            ' The reply chooses a branch below: "-1" and "-2" are errors, "-3" is a wrong code,
            ' "0" is a free slot, "1" means the limit is reached, and a reply starting with "3x"
            ' offers a transfer. Any other reply, including an empty one, falls through without a
            ' message.
            Dim sql_url_count As String = WRequest(RutaCoreData & "sm_count_act.php" & "?ee97304b0a2347=" & txtIDActivacion.Text & "&idpcx=" & CodMaqStr)
            If sql_url_count = "-1" Then
                MsgBox("Ocurrió un error (-1) al verificar el código de activación ingresado.", vbExclamation, "MT Sheet Manager")
            ElseIf sql_url_count = "-2" Then
                MsgBox("Ocurrió un error (-2) al verificar el código de activación ingresado.", vbExclamation, "MT Sheet Manager")
            ElseIf sql_url_count = "-3" Then
                MsgBox("No se pudo activar la aplicación, el código de activación ingresado no es correcto." & vbCr & "Revise el código de activación y vuelva a intentarlo o adquiera un código de activación válido haciendo clic en Comprar Licencia.", vbExclamation, "MT Sheet Manager")
                txtIDActivacion.Focus()
            ElseIf sql_url_count = "0" Then
                ActivarPC(txtIDActivacion.Text)
            ElseIf sql_url_count = "1" Then
                Dim msgRes As DialogResult = MessageBox.Show("No se pudo activar la aplicación en esta PC debido a que el número de activaciones para el código esta completo." & vbCr & "Para activar esta aplicación en varias PCs debe de adquirir un código de activación para cada una de ellas" & vbCr & "o también liberar la licencia de la PC activada para que esté disponible para trasladar la activación a esta PC." & vbCr & vbCr & "¿Desea saber más acerca de este proceso?", "MT Sheet Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If msgRes = DialogResult.Yes Then
                    EscribirRegistroData("MTSheetManager", "Opciones", "ArgumentoAyuda", "05")
                    ' A non-modal form that has been closed is disposed and cannot be shown again,
                    ' so a new instance replaces it.
                    If frmAyuda Is Nothing OrElse frmAyuda.IsDisposed Then
                        frmAyuda = New FrmAyuda
                    End If
                    frmAyuda.Show()
                End If
            ElseIf sql_url_count Like "3x*" Then
                Dim id_licencia As String = Valfdb(sql_url_count, "N")
                Dim id_pc_desde As String = Valfdb(sql_url_count, "P")
                Dim estado As String = Valfdb(sql_url_count, "I")
                Dim msgRes As DialogResult = MessageBox.Show("No se pudo activar la aplicación en esta PC debido a que el número de activaciones para el código esta completo." & vbCr & "Sin embargo, se ha encontrado una transferencia disponible para este código de activación desde la PC " & id_pc_desde & "." & vbCr & vbCr & "¿Desea usar este código de activación disponible y transferirlo aquí ahora?", "MT Sheet Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If msgRes = DialogResult.Yes Then
                    TransferirActivarPC(txtIDActivacion.Text, estado, CodMaqStr)
                Else
                    txtIDActivacion.Focus()
                End If
            End If
        Else
            MsgBox("Debe de ingresar el códido de activación obtenido de la compra de una licencia de uso de esta Aplicación.", vbInformation, "MT Sheet Manager")
            txtIDActivacion.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Sends the activation request with the upper-cased computer and user names, the application's
    ''' Major version as VA and an allowed version as VP.
    ''' </summary>
    Private Sub ActivarPC(strTxtDocActivacion)
        'Verificar Versiones MajorRevision
        Dim AppVersionApp As Integer = My.Application.Info.Version.Major
        Dim AppVersionPermiteData As Integer
        If My.Application.Info.Version.MajorRevision <= 5 Then
            AppVersionPermiteData = My.Application.Info.Version.Major + 1
        Else
            AppVersionPermiteData = My.Application.Info.Version.Major + 2
        End If
        'Verificacion de Codigo Documento y clave internet 
        Dim sql_url_reg_pc As String = WRequest(RutaCoreData & "sm_activar_pc.php" & "?ee97304b0a2347=" & strTxtDocActivacion & "&idpcx=" & CodMaqStr & "&CP=" & UCase(Environ("COMPUTERNAME")) & "&UN=" & UCase(Environ("USERNAME")) & "&VA=" & AppVersionApp & "&VP=" & AppVersionPermiteData)
        If sql_url_reg_pc = "0" Then
            MsgBox("No se pudo activar la aplicación, el código de activación ingresado no es correcto." & vbCr & "Revise el código de activación y vuelva a intentarlo.", vbExclamation, "MT Sheet Manager")
        ElseIf sql_url_reg_pc = "3" Then
            MsgBox("No se pudo activar la aplicación en esta PC debido a que el número de activaciones para el código esta completo.", vbExclamation, "MT Sheet Manager")
        ElseIf (sql_url_reg_pc = "-1" Or sql_url_reg_pc = "-2") Then
            MsgBox("Ocurrió un error desconocido al momento de activar la aplicación.", vbExclamation, "MT Sheet Manager")
        ElseIf sql_url_reg_pc = "1" Then
            VersionEntregaAPP = "3"
            MsgBox("La activación de esta aplicación en esta PC se realizó con éxito.", vbInformation, "MT Sheet Manager")
            ' After a successful activation, the product id is fetched under key D and kept in
            ' Str_id_producto.
            Dim sql_url_reg_pc_idproducto As String = WRequest(RutaCoreData & "sm_ver_x.php" & "?idpcx=" & CodMaqStr & "&CP=" & UCase(Environ("COMPUTERNAME")))
            Str_id_producto = Valfdb(sql_url_reg_pc_idproducto, "D")
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            MsgBox("Error desconocido.", vbInformation, "MT Sheet Manager")
            Me.Close()
        End If
    End Sub
    Private Sub TransferirActivarPC(strTxtDocActivacion, StrIdPCDesde, StrCodMaqStr)
        'Verificacion de Codigo Documento y clave internet 
        Dim sql_url_move_lic_trans As String = WRequest(RutaCoreData & "sm_rescatar_lic.php" & "?ee97304b0a2347=" & strTxtDocActivacion & "&idpcx=" & StrCodMaqStr & "&idpcor=" & StrIdPCDesde & "&CP=" & UCase(Environ("COMPUTERNAME")) & "&UN=" & UCase(Environ("USERNAME")))
        ' Only "1" counts as success. Every other reply shows the same generic error and leaves
        ' the form open.
        If sql_url_move_lic_trans = "1" Then
            VersionEntregaAPP = "3"
            MsgBox("La transferencia del código de activación de esta aplicación a esta PC se realizó con éxito.", vbInformation, "MT Sheet Manager")
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            MsgBox("Ocurrió un error desconocido al momento de activar la aplicación.", vbExclamation, "MT Sheet Manager")
        End If
    End Sub
    Private Sub LinkLabelComprar_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelComprar.LinkClicked
        ' Passing the URL to explorer.exe lets the system open it with its default handler.
        Dim sInfo As New ProcessStartInfo("explorer.exe", UrlCompra)
        Process.Start(sInfo)
    End Sub
    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Puts the cursor in the code box and selects any text already there, so typing replaces it.
    ''' </summary>
    Private Sub FrmActivacion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtIDActivacion.Focus()
        txtIDActivacion.SelectAll()
    End Sub
End Class

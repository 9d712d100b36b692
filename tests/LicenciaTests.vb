' La parte de la licencia del arranque, Acerca de, la ayuda y los diálogos de licencia como los encuentra el
' usuario, con el servidor de licencias sustituto o con uno propio de la prueba en esta máquina.

Public Class LicenciaTests
    Implements IDisposable

    ''' <summary>
    ''' Local address for the test's own license server; UsarServidorDePrueba starts it there and
    ''' points the add-in at it.
    ''' </summary>
    Private Const PREFIJO_PRUEBA As String = "http://127.0.0.1:8933/"

    ''' <summary>Lo que contesta el servidor propio de la prueba, por página.</summary>
    Private ReadOnly respuestasDelServidor As New Dictionary(Of String, String)
    ''' <summary>
    ''' Stays Nothing until a test calls UsarServidorDePrueba, which is why Dispose uses ?. on it.
    ''' </summary>
    Private servidor As ServidorLocal

    Private Sub UsarServidorDePrueba()
        ' The lambda looks up the page on every call, not once, so a test can change
        ' respuestasDelServidor between clicks, as the case loops below do. A page with no entry
        ' gets Nothing.
        servidor = New ServidorLocal(PREFIJO_PRUEBA, Function(pagina) If(respuestasDelServidor.ContainsKey(pagina), respuestasDelServidor(pagina), Nothing))
        ' Pointing Funciones.RutaCoreData at the same prefix makes the add-in's license requests
        ' reach this server, where they are recorded in servidor.Pedidos for the query-string
        ' checks below.
        Funciones.RutaCoreData = PREFIJO_PRUEBA
    End Sub

    ''' <summary>
    ''' Builds a dialog answer for the license-use form: it checks the chosen radio button and then
    ''' clicks the form's AcceptButton. The cast throws if the dialog that comes up is a different
    ''' form.
    ''' </summary>
    Private Shared Function Elegir(opcion As Func(Of frmLicenciaUso, RadioButton)) As Action(Of Form)
        Return Sub(f)
                   opcion(CType(f, frmLicenciaUso)).Checked = True
                   f.AcceptButton.PerformClick()
               End Sub
    End Function

    ''' <summary>Escribe el código en el diálogo de activación y pulsa Aceptar.</summary>
    Private Shared Function Activar(codigo As String) As Action(Of Form)
        ' Types the code and then clicks Aceptar, in that order, so the click handler reads the
        ' new text.
        Return Sub(f)
                   CType(f, FrmActivacion).txtIDActivacion.Text = codigo
                   CType(f, FrmActivacion).BtnAceptar.PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' The key may not exist yet, so ?. returns Nothing instead of throwing. GetValue also returns
    ''' Nothing when LoadOpc is absent, which is what "Cancel saves nothing" is checked against.
    ''' </summary>
    Private Shared Function OpcionGuardada() As Object
        Using clave = Registry.CurrentUser.OpenSubKey("Software\MTSheetManager\Opciones")
            Return clave?.GetValue("LoadOpc")
        End Using
    End Function

    ''' <summary>
    ''' Uses the label's first link for the event arguments, so a LinkLabel with no links would
    ''' throw here.
    ''' </summary>
    Private Shared Sub ClicEnEnlace(enlace As LinkLabel)
        Lanzar(enlace, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(enlace.Links(0)))
    End Sub

    <Fact>
    Public Sub SinActivarElArranqueMuestraLaLicenciaDeUsoYLaEdicionQuedaDeshabilitada()
        Dim respuestas As New Respondedor(Pulsar(DialogResult.Cancel))
        Using anfitrion = IniciarExcel(respuestas)
            Assert.IsType(Of frmLicenciaUso)(respuestas.Dialogos.Single())
            Assert.False(Funciones.ConexionInternet)
            Assert.False(Funciones.CtrlActivados)
            Dim panel = PanelActivo()
            Assert.False(panel.BtnCrearGrupo.Enabled)
            Assert.False(panel.MenuCarpetas.Enabled)
            Assert.False(panel.TreeView1.AllowDrop)
            Assert.True(panel.BtnActivar.Visible)
            ' Single requires the machine to report exactly one disk drive. The machine code must
            ' equal that disk's serial number.
            Dim disco = CType(New ServicioWmi().ExecQuery("SELECT * FROM Win32_DiskDrive"), List(Of ObjetoWmi)).Single()
            Assert.Equal(disco.SerialNumber, Funciones.CodMaqStr)
        End Using
    End Sub

    <Fact>
    Public Sub LaOpcionElegidaSeGuardaYElArranqueActuaSegunElla()
        ' Cancelar no guarda ninguna opción.
        Using clave = Registry.CurrentUser.CreateSubKey("Software\MTSheetManager\Opciones")
            ' Passing False means no exception when the value is already absent, so leftovers from
            ' earlier runs are removed without failing.
            clave.DeleteValue("LoadOpc", False)
        End Using
        Using IniciarExcel()
            Assert.Null(OpcionGuardada())
        End Using

        ' Prueba: sin conexión no hay nada que leer y la edición sigue deshabilitada.
        Using IniciarExcel(New Respondedor(Elegir(Function(f) f.RbIniciarPrueba)))
            ' Each radio button stores its own value under LoadOpc: trial "1", code "2", buy "3".
            Assert.Equal("1", OpcionGuardada())
            Assert.False(Funciones.CtrlActivados)
        End Using

        ' Código: el diálogo de activación, donde el servidor sustituto rechaza el código.
        Dim respuestas As New Respondedor(Elegir(Function(f) f.RbIngresarCodigo), Activar("ABCD-1234"), Pulsar(DialogResult.OK))
        Using IniciarExcel(respuestas)
            Assert.Equal("2", OpcionGuardada())
            Assert.IsType(Of FrmActivacion)(respuestas.Dialogos(1))
            Assert.StartsWith("No se pudo activar la aplicación, el código de activación ingresado no es correcto.", respuestas.Mensajes(2))
            Assert.False(Funciones.CtrlActivados)
        End Using

        ' Comprar: la dirección de compra en el navegador.
        DireccionesAbiertas()
        Using IniciarExcel(New Respondedor(Elegir(Function(f) f.RbIrAComprarLic)))
            Assert.Equal("3", OpcionGuardada())
            Assert.Single(DireccionesAbiertas(1))
        End Using
    End Sub

    <Fact>
    Public Sub ActivarAtiendeCadaRespuestaDelServidor()
        Using IniciarExcel()
            UsarServidorDePrueba()
            Dim casos = {({"", "", ""}, "", "Debe de ingresar el códido de activación"),
                         ({"-1", "", ""}, "X1", "Ocurrió un error (-1)"),
                         ({"-2", "", ""}, "X1", "Ocurrió un error (-2)"),
                         ({"-3", "", ""}, "X1", "No se pudo activar la aplicación, el código de activación ingresado no es correcto." & vbCr & "Revise el código de activación y vuelva a intentarlo o adquiera"),
                         ({"0", "0", ""}, "X1", "No se pudo activar la aplicación, el código de activación ingresado no es correcto." & vbCr & "Revise el código de activación y vuelva a intentarlo."),
                         ({"0", "3", ""}, "X1", "No se pudo activar la aplicación en esta PC debido a que el número de activaciones para el código esta completo."),
                         ({"0", "-2", ""}, "X1", "Ocurrió un error desconocido al momento de activar la aplicación."),
                         ({"1", "", ""}, "X1", "No se pudo activar la aplicación en esta PC debido a que el número de activaciones para el código esta completo." & vbCr & "Para activar"),
                         ({"3x:[N]77[/N][P]PC-VIEJA[/P][I]9[/I]", "", "0"}, "X1", "No se pudo activar la aplicación en esta PC debido a que el número de activaciones para el código esta completo." & vbCr & "Sin embargo, se ha encontrado una transferencia disponible para este código de activación desde la PC PC-VIEJA.")}
            ' All three pages are overwritten on every pass, so one case's answers never carry
            ' into the next.
            For Each caso In casos
                respuestasDelServidor("sm_count_act.php") = caso.Item1(0)
                respuestasDelServidor("sm_activar_pc.php") = caso.Item1(1)
                respuestasDelServidor("sm_rescatar_lic.php") = caso.Item1(2)
                ' The first dialog gets Yes and the next gets OK. Only the start of the first
                ' message is checked.
                Dim respuestas As New Respondedor(Pulsar(DialogResult.Yes), Pulsar(DialogResult.OK))
                ' The form is shown without blocking and disposed after each case, so every case
                ' starts from a fresh activation dialog.
                Using activacion As New FrmActivacion()
                    activacion.Show()
                    activacion.txtIDActivacion.Text = caso.Item2
                    ' Wrapping only the click limits the prepared answers to the dialogs that this
                    ' click opens.
                    Using respuestas
                        activacion.BtnAceptar.PerformClick()
                    End Using
                End Using
                Assert.StartsWith(caso.Item3, respuestas.Mensajes(0))
            Next
            ' Saber más de las activaciones completas abrió la ayuda.
            For Each ayuda In System.Windows.Forms.Application.OpenForms.OfType(Of FrmAyuda)().ToList()
                ayuda.Close()
            Next
            ' La transferencia aceptada pide el rescate con el estado recibido, y su rechazo se avisa.
            Assert.Contains(servidor.Pedidos, Function(p) p.StartsWith("/sm_rescatar_lic.php?ee97304b0a2347=X1&idpcx=" & Funciones.CodMaqStr & "&idpcor=9&"))
            ' After the loop, VersionEntregaAPP must equal "-1".
            Assert.Equal(0, Funciones.VersionEntregaAPP.CompareTo("-1"))
        End Using
    End Sub

    <Fact>
    Public Sub UnaActivacionAceptadaHabilitaLaEdicionDelPanelYOcultaActivar()
        Using IniciarExcel()
            UsarServidorDePrueba()
            ' Count 0 and activate 1 lead to success. The sm_ver_x.php answer carries the product
            ' id between [D] tags.
            respuestasDelServidor("sm_count_act.php") = "0"
            respuestasDelServidor("sm_activar_pc.php") = "1"
            respuestasDelServidor("sm_ver_x.php") = "MT:[D]11111-22222-33333-44444-55555[/D]"
            Dim panel = PanelActivo()
            ' Opened from the panel button this time, not on a standalone form, so the check also
            ' covers how the panel reacts to success.
            Dim respuestas As New Respondedor(Activar("CODIGO-BUENO"), Pulsar(DialogResult.OK))
            Using respuestas
                panel.BtnActivar.PerformClick()
            End Using
            Assert.Equal("La activación de esta aplicación en esta PC se realizó con éxito.", respuestas.Mensajes(1))
            Assert.Contains(servidor.Pedidos, Function(p) p.StartsWith("/sm_activar_pc.php?ee97304b0a2347=CODIGO-BUENO&idpcx=" & Funciones.CodMaqStr & "&"))
            ' "3" is the same state the About table below shows as activated with a license of
            ' use.
            Assert.Equal("3", Funciones.VersionEntregaAPP)
            Assert.Equal("11111-22222-33333-44444-55555", Funciones.Str_id_producto)
            Assert.True(panel.BtnCrearGrupo.Enabled)
            Assert.True(panel.MenuHojas.Enabled)
            Assert.False(panel.BtnActivar.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TransferirLaLicenciaAtiendeCadaOpcionYCadaRespuesta()
        Using anfitrion = IniciarExcel()
            UsarServidorDePrueba()
            Funciones.VersionEntregaAPP = "3"
            Funciones.ConexionInternet = True
            VentanaActiva(anfitrion).ItemNuevoLibro.PerformClick()
            Procesar()
            Dim panel = PanelActivo()
            Assert.True(panel.BtnTransferirLic.Visible)
            respuestasDelServidor("sm_trans_lic.php") = "1"

            ' Each case holds the sm_ver_trans_lic.php answer, the radio to check (empty means
            ' answer the question with Yes), the expected start of the last message and the
            ' expected query fragment. Nothing skips the request check. For example, "1" means
            ' undo the marking and expects accion=d with an empty opttrans.
            Dim casos = {("0", "RbMarcarActivacion", "Se ha provisionado esta activación", "&accion=a&opttrans=1"),
                         ("1", "", "Se deshizo el marcado de transferencia", "&accion=d&opttrans="),
                         ("-1", "", "Algo ocurrió al intentar provisionar", Nothing),
                         ("0", "RbEliminarActivacion", "Se ha eliminado la activación de esta aplicación", "&accion=a&opttrans=2")}
            For Each caso In casos
                respuestasDelServidor("sm_ver_trans_lic.php") = caso.Item1
                servidor.Pedidos.Clear()
                Dim opcion As Action(Of Form) = Sub(f)
                                                    If caso.Item2 = "" Then
                                                        f.DialogResult = DialogResult.Yes
                                                    Else
                                                        ' Find searches nested containers. Single throws if
                                                        ' the radio button is missing or appears twice.
                                                        CType(f.Controls.Find(caso.Item2, True).Single(), RadioButton).Checked = True
                                                        CType(f, FrmOpcionesTransferencia).BtnAceptar.PerformClick()
                                                    End If
                                                End Sub
                Dim respuestas As New Respondedor(opcion, Pulsar(DialogResult.OK))
                Using respuestas
                    panel.BtnTransferirLic.PerformClick()
                End Using
                Assert.StartsWith(caso.Item3, respuestas.Mensajes.Last())
                If caso.Item4 IsNot Nothing Then Assert.Contains(servidor.Pedidos, Function(p) p.StartsWith("/sm_trans_lic.php?idpcx=" & Funciones.CodMaqStr & caso.Item4 & "&"))
            Next
            ' The last case removes the activation, which hides the transfer button and leaves no
            ' OptTransActiv value.
            Assert.False(panel.BtnTransferirLic.Visible)
            Using clave = Registry.CurrentUser.OpenSubKey("Software\MTSheetManager\Opciones")
                Assert.Null(clave.GetValue("OptTransActiv"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AcercaDeMuestraElEstadoDeLaLicenciaLasActualizacionesYLosEnlaces()
        Using IniciarExcel()
            Dim respuestas As New Respondedor(Pulsar(DialogResult.Cancel))
            Using respuestas
                PanelActivo().BtnAcercaDe.PerformClick()
            End Using
            Assert.IsType(Of FrmAcerca)(respuestas.Dialogos.Single())

            ' Each state holds VersionEntregaAPP, DiasREstantes and the exact activation text.
            ' With state "2", 5.0 days gives "5 días más", 1.0 gives the singular "1 día más", and
            ' 0.0 gives the not-available text.
            Dim estados = {("-1", 0.0, "Producto sin activar. Las características de esta aplicación no están disponibles hasta que active el producto o lo pruebe por 15 días."),
                           ("0", 0.0, "Producto completo sin activar."),
                           ("1", 0.0, "Producto completo sin activar con evaluación temporal indefinida."),
                           ("2", 5.0, "Producto sin activar. Las características de esta aplicación solo están disponibles durante 5 días más."),
                           ("2", 1.0, "Producto sin activar. Las características de esta aplicación solo están disponibles durante 1 día más."),
                           ("2", 0.0, "Producto sin activar. Las características de esta aplicación no están disponibles hasta que active el producto."),
                           ("3", 0.0, "Producto activado con una licencia de uso.")}
            For Each estado In estados
                Funciones.VersionEntregaAPP = estado.Item1
                Funciones.DiasREstantes = estado.Item2
                Using acerca As New FrmAcerca()
                    acerca.Show()
                    Assert.Equal(estado.Item3, acerca.lblInfoActivacion.Text)
                    ' No update has been flagged in these runs, so the update link stays hidden.
                    Assert.False(acerca.LblActualizar4.Visible)
                End Using
            Next

            ' Flagging an update with version "1.5" shows the update labels. Setting both URLs
            ' lets the link clicks be matched exactly.
            Funciones.ExisteActualizacion = True
            Funciones.VersionAppServidor = "1.5"
            Funciones.UrlHome = "http://127.0.0.1:8932/"
            Funciones.UrlCompra = "http://127.0.0.1:8932/comprar"
            DireccionesAbiertas()
            Using acerca As New FrmAcerca()
                acerca.Show()
                Assert.True(acerca.LblActualizar1.Visible)
                Assert.Equal("Versión disponible: 1.5", acerca.LblActualizar3.Text)
                ClicEnEnlace(acerca.LinkLabelUrl)
                ClicEnEnlace(acerca.LblActualizar4)
            End Using
            ' Sorting makes the check independent of the order in which the two addresses were
            ' opened.
            Assert.Equal({"http://127.0.0.1:8932/", "http://127.0.0.1:8932/comprar"}, DireccionesAbiertas(2).OrderBy(Function(d) d))
        End Using
    End Sub

    <Fact>
    Public Sub LaAyudaRecuperaSuTamañoMuestraSuTemaUnaVezYSinConexionAvisa()
        Using IniciarExcel()
            Dim ajustes = Global.ExcelAddIn1.My.MySettings.Default
            ' Preset size settings that the help window must apply when it opens.
            ajustes.FrmAyudaWidth = 700
            ajustes.FrmAyudaHeigth = 500
            Funciones.ConexionInternet = True
            Funciones.EscribirRegistroData("MTSheetManager", "Opciones", "ArgumentoAyuda", "05")
            Using ayuda As New FrmAyuda()
                ayuda.Show()
                Assert.Equal(New Size(700, 500), ayuda.Size)
                Assert.Equal("05", ayuda.TreeView1.SelectedNode.Name)
                Using clave = Registry.CurrentUser.OpenSubKey("Software\MTSheetManager\Opciones")
                    Assert.Null(clave.GetValue("ArgumentoAyuda"))
                End Using
                ayuda.Size = New Size(720, 530)
                ' The size is saved only on resize end. Setting Size alone would leave the
                ' settings unchanged.
                Lanzar(ayuda, "OnResizeEnd", EventArgs.Empty)
                Assert.Equal(720, ajustes.FrmAyudaWidth)
                Assert.Equal(530, ajustes.FrmAyudaHeigth)
            End Using

            ' Desde el panel: el tema de inicio; sin conexión, un clic en un tema avisa.
            PanelActivo().BtnAyuda.PerformClick()
            ' Opened from the panel with no pending argument, the help window selects node "01".
            Dim abierta = System.Windows.Forms.Application.OpenForms.OfType(Of FrmAyuda)().Single()
            Assert.Equal("01", abierta.TreeView1.SelectedNode.Name)
            abierta.Close()

            Funciones.ConexionInternet = False
            PanelActivo().BtnAyuda.PerformClick()
            Dim respuestas As New Respondedor(Pulsar(DialogResult.OK))
            Using respuestas
                ' A left click on the first topic while offline must produce exactly the one
                ' no-connection message.
                ClicEnNodo(System.Windows.Forms.Application.OpenForms.OfType(Of FrmAyuda)().Single().TreeView1.Nodes(0), MouseButtons.Left)
            End Using
            Assert.Equal({"La ayuda no se puede mostrar porque no tiene conexión a internet."}, respuestas.Mensajes)
            System.Windows.Forms.Application.OpenForms.OfType(Of FrmAyuda)().Single().Close()
        End Using
    End Sub

    <Fact>
    Public Sub ValfdbLeeUnaEtiquetaDeUnaLetraConTresCaracteresOMasDelante()
        ' "42" is read when at least three characters come before "[a]". With only "xy" in front,
        ' a different letter, or the closing tag before the opening one, the result is "".
        Assert.Equal("42", Funciones.Valfdb("xyz[a]42[/a]", "a"))
        Assert.Equal("", Funciones.Valfdb("xy[a]42[/a]", "a"))
        Assert.Equal("", Funciones.Valfdb("xyz[b]42[/b]", "a"))
        Assert.Equal("", Funciones.Valfdb("xyz[/a]42[a]", "a"))
    End Sub

    <Fact>
    Public Sub LosAyudantesDelRegistroLeenEscribenYBorran()
        Aislar()
        Assert.Equal("nada", Funciones.LeerRegistroData("MTSheetManagerPrueba", "Opciones", "Valor", "nada"))
        Funciones.EscribirRegistroData("MTSheetManagerPrueba", "Opciones", "Valor", "7")
        Assert.Equal("7", Funciones.LeerRegistroData("MTSheetManagerPrueba", "Opciones", "Valor", "nada"))
        Funciones.BorrarRegistroData("MTSheetManagerPrueba", "Opciones", "Valor")
        Assert.Equal("nada", Funciones.LeerRegistroData("MTSheetManagerPrueba", "Opciones", "Valor", "nada"))
        ' Deleting under an application key that does not exist does nothing. Deleting the
        ' already-removed value under an existing key throws ArgumentException.
        Funciones.BorrarRegistroData("MTSheetManagerNoExiste", "Opciones", "Valor")
        Assert.Throws(Of ArgumentException)(Sub() Funciones.BorrarRegistroData("MTSheetManagerPrueba", "Opciones", "Valor"))
    End Sub

    ''' <summary>
    ''' xUnit creates a new instance for each test and disposes it afterwards. That stops the local
    ''' server and turns the connection flag back off, so neither affects the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        servidor?.Dispose()
        Funciones.ConexionInternet = False
    End Sub
End Class

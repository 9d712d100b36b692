' Lo que comparten las pruebas: el Excel sustituto arrancado con su propio código de carga, en el HOME
' propio de pruebas.runsettings, y las respuestas a los cuadros de diálogo.

Friend Module Arranque

    Private aislado As Boolean

    ''' <summary>
    ''' El HOME de pruebas.runsettings, vaciado al empezar: registro y configuración de las pruebas, nunca
    ''' los del equipo.
    ''' </summary>
    Friend Sub Aislar()
        If aislado Then Return
        aislado = True
        Dim carpeta = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        If IO.Path.GetFileName(carpeta) <> "mtsm-pruebas" Then
            Throw New InvalidOperationException("Las pruebas corren con pruebas.runsettings, que les da un HOME propio.")
        End If
        If IO.Directory.Exists(carpeta) Then IO.Directory.Delete(carpeta, True)
        IO.Directory.CreateDirectory(carpeta)
        ' explorer.exe sustituto en el PATH; anota cada dirección que recibe.
        Environment.SetEnvironmentVariable("PATH", AppDomain.CurrentDomain.BaseDirectory & IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("EXPLORER_REGISTRO", RegistroDeExplorer)
    End Sub

    Friend ReadOnly Property RegistroDeExplorer As String
        Get
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "explorer.txt")
        End Get
    End Property

    ''' <summary>
    ''' Las direcciones que recibió explorer.exe desde la última llamada, que las olvida; espera (hasta 5 s)
    ''' a que lleguen las esperadas, pues cada explorer.exe corre en su propio proceso.
    ''' </summary>
    Friend Function DireccionesAbiertas(Optional esperadas As Integer = 0) As String()
        Dim limite = DateTime.Now.AddSeconds(5)
        Dim lineas As String() = {}
        Do
            If IO.File.Exists(RegistroDeExplorer) Then lineas = IO.File.ReadAllLines(RegistroDeExplorer)
            If lineas.Length >= esperadas OrElse DateTime.Now > limite Then Exit Do
            Procesar(50)
        Loop
        IO.File.Delete(RegistroDeExplorer)
        Return lineas
    End Function

    ''' <summary>
    ''' Arranca Excel con el complemento, con My.Settings en sus valores por defecto y el estado de la licencia
    ''' de un proceso nuevo. El diálogo de licencia de uso, que sale en cada arranque sin activar, se cancela,
    ''' salvo que se den otras respuestas.
    ''' </summary>
    Friend Function IniciarExcel(Optional respuestas As Respondedor = Nothing) As ExcelSustituto
        Aislar()
        Global.ExcelAddIn1.My.MySettings.Default.Reset()
        Funciones.VersionEntregaAPP = "-1"
        Funciones.DiasREstantes = 0
        Funciones.VersionAppServidor = ""
        Funciones.ExisteActualizacion = False
        Funciones.UrlCompra = ""
        Funciones.UrlHome = ""
        ' My.Settings de Mono lee applicationSettings de la configuración del ejecutable (en las pruebas,
        ' testhost): las llamadas de licencia van al servidor sustituto de la configuración de las pruebas.
        Funciones.RutaCoreData = Configuration.ConfigurationManager.AppSettings("ServidorDeLicencias")
        Dim anfitrion As ExcelSustituto
        Using If(respuestas, New Respondedor(Pulsar(DialogResult.Cancel)))
            anfitrion = ExcelSustituto.Iniciar(GetType(ThisAddIn).Assembly.Location, {})
        End Using
        Procesar()
        Return anfitrion
    End Function

    ''' <summary>Deja correr los mensajes pendientes, también las continuaciones de 50 y 150 ms.</summary>
    Friend Sub Procesar(Optional milisegundos As Integer = 600)
        Dim fin = DateTime.Now.AddMilliseconds(milisegundos)
        Do
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < fin
    End Sub

    Friend Function VentanaActiva(anfitrion As ExcelSustituto) As VentanaExcel
        Return anfitrion.Ventanas(anfitrion.Aplicacion.ActiveWindow)
    End Function

    Friend Function PanelActivo() As MiPanelControl
        Return CType(Globals.ThisAddIn.ObtenerPanelDeVentanaActiva().Control, MiPanelControl)
    End Function

    ''' <summary>El texto de un cuadro de mensaje (MessageBox o MsgBox) de Mono.</summary>
    Friend Function TextoDeMensaje(formulario As Form) As String
        Dim campo = formulario.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(campo Is Nothing, Nothing, CStr(campo.GetValue(formulario)))
    End Function

    ''' <summary>
    ''' Responde, como el usuario, los cuadros de diálogo que se abran mientras dure, uno tras otro con las
    ''' respuestas dadas; uno más se cancela. Anota cada uno y el texto de los cuadros de mensaje.
    ''' </summary>
    Friend Class Respondedor
        Implements IDisposable

        Public ReadOnly Property Dialogos As New List(Of Form)
        Public ReadOnly Property Mensajes As New List(Of String)
        Private ReadOnly reloj As New Timer() With {.Interval = 50}
        Private ReadOnly respondidos As New Dictionary(Of Form, DateTime)

        Public Sub New(ParamArray respuestas As Action(Of Form)())
            Dim pendientes As New Queue(Of Action(Of Form))(respuestas)
            AddHandler reloj.Tick, Sub()
                                       For Each formulario In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                           If formulario.Modal AndAlso formulario.Visible AndAlso Not Dialogos.Contains(formulario) Then
                                               Dialogos.Add(formulario)
                                               Mensajes.Add(TextoDeMensaje(formulario))
                                               respondidos(formulario) = DateTime.Now
                                               Dim respuesta = If(pendientes.Count > 0, pendientes.Dequeue(), Pulsar(DialogResult.Cancel))
                                               ' Fuera de este Tick, para que un diálogo que abra la respuesta también se responda.
                                               formulario.BeginInvoke(Sub() respuesta(formulario))
                                           End If
                                       Next
                                       ' Un diálogo que sigue abierto mucho después de responderlo se cancela: la prueba
                                       ' falla en sus comprobaciones en vez de quedarse esperando.
                                       For Each par In respondidos.Where(Function(r) r.Key.Visible AndAlso DateTime.Now - r.Value > TimeSpan.FromSeconds(15)).ToList()
                                           respondidos(par.Key) = DateTime.MaxValue
                                           par.Key.DialogResult = DialogResult.Cancel
                                       Next
                                   End Sub
            reloj.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            reloj.Dispose()
        End Sub
    End Class

    ''' <summary>Pulsa el botón que da ese resultado (Sí, No, Aceptar...).</summary>
    Friend Function Pulsar(resultado As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = resultado
    End Function

    ''' <summary>Escribe en el cuadro de texto del InputBox y pulsa Aceptar.</summary>
    Friend Function Escribir(texto As String) As Action(Of Form)
        Return Sub(f)
                   f.Controls.OfType(Of TextBox)().First().Text = texto
                   f.AcceptButton.PerformClick()
               End Sub
    End Function
End Module

Friend Module Raton
    ''' <summary>Lo que hace el sistema ante un gesto del usuario: el método protegido On... del control.</summary>
    Friend Sub Lanzar(control As Control, metodo As String, argumentos As EventArgs)
        control.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {argumentos})
    End Sub

    ''' <summary>El usuario pasa a esa ventana (sin gestor de ventanas, Mono no la activa por sí solo).</summary>
    Friend Sub ActivarVentana(ventana As Form)
        Lanzar(ventana, "OnActivated", EventArgs.Empty)
    End Sub

    ''' <summary>Un clic del usuario sobre un nodo: el TreeView lanza NodeMouseClick.</summary>
    Friend Sub ClicEnNodo(nodo As TreeNode, boton As MouseButtons)
        Lanzar(nodo.TreeView, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(nodo, boton, 1, nodo.Bounds.X + 2, nodo.Bounds.Y + 2))
    End Sub
End Module

Friend Module Arbol
    ''' <summary>Los textos de los nodos, en orden.</summary>
    Friend Function Textos(nodos As TreeNodeCollection) As String()
        Return nodos.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>El primer nodo del árbol con ese texto.</summary>
    Friend Function Nodo(panel As MiPanelControl, texto As String) As TreeNode
        Dim pendientes As New Stack(Of TreeNode)(panel.TreeView1.Nodes.Cast(Of TreeNode)())
        While pendientes.Count > 0
            Dim actual = pendientes.Pop()
            If actual.Text = texto Then Return actual
            For Each hijo As TreeNode In actual.Nodes
                pendientes.Push(hijo)
            Next
        End While
        Return Nothing
    End Function

    ''' <summary>Clic derecho en el nodo (lo selecciona y abre su menú) y clic en el elemento.</summary>
    Friend Sub ElegirEnMenu(nodo As TreeNode, elemento As ToolStripMenuItem)
        ClicEnNodo(nodo, MouseButtons.Right)
        elemento.PerformClick()
        elemento.Owner?.Hide()
    End Sub

    ''' <summary>Suelta el nodo arrastrado sobre otro, o sobre el espacio vacío debajo del último.</summary>
    Friend Sub Soltar(arrastrado As TreeNode, destino As TreeNode)
        Dim arbol = arrastrado.TreeView
        If Not arbol.AllowDrop Then Return
        arbol.ExpandAll()
        Dim punto = If(destino Is Nothing, New Point(5, arbol.ClientSize.Height - 5), New Point(destino.Bounds.X + 2, destino.Bounds.Y + 2))
        Dim enPantalla = arbol.PointToScreen(punto)
        Dim datos As New DragEventArgs(New DataObject(arrastrado), 0, enPantalla.X, enPantalla.Y, DragDropEffects.Move, DragDropEffects.Move)
        Lanzar(arbol, "OnDragDrop", datos)
        Procesar()
    End Sub
End Module

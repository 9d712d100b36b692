' Lo que comparten las pruebas: el Excel sustituto arrancado con su propio código de carga, en el HOME
' propio de pruebas.runsettings, y las respuestas a los cuadros de diálogo.
Imports System.Reflection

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
    End Sub

    ''' <summary>Arranca Excel con el complemento, con My.Settings en sus valores por defecto.</summary>
    Friend Function IniciarExcel(ParamArray archivos As String()) As ExcelSustituto
        Aislar()
        Global.ExcelAddIn1.My.MySettings.Default.Reset()
        Dim excel = ExcelSustituto.Iniciar(GetType(ThisAddIn).Assembly.Location, archivos)
        Procesar()
        Return excel
    End Function

    ''' <summary>Deja correr los mensajes pendientes, también las continuaciones de 50 y 150 ms.</summary>
    Friend Sub Procesar(Optional milisegundos As Integer = 400)
        Dim fin = DateTime.Now.AddMilliseconds(milisegundos)
        Do
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < fin
    End Sub

    Friend Function VentanaActiva(excel As ExcelSustituto) As VentanaExcel
        Return excel.Ventanas(excel.Aplicacion.ActiveWindow)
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
    ''' Responde, como el usuario, cada cuadro de diálogo que se abra mientras dure: el formulario se
    ''' anota y se pasa a responder, que lo cierra (p. ej. con su DialogResult).
    ''' </summary>
    Friend Class Respondedor
        Implements IDisposable

        Public ReadOnly Property Dialogos As New List(Of Form)
        Public ReadOnly Property Mensajes As New List(Of String)
        Private ReadOnly reloj As New Timer() With {.Interval = 50}

        Public Sub New(responder As Action(Of Form))
            AddHandler reloj.Tick, Sub()
                                       For Each formulario In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                           If formulario.Modal AndAlso formulario.Visible AndAlso Not Dialogos.Contains(formulario) Then
                                               Dialogos.Add(formulario)
                                               Mensajes.Add(TextoDeMensaje(formulario))
                                               responder(formulario)
                                           End If
                                       Next
                                   End Sub
            reloj.Start()
        End Sub

        ''' <summary>Responde con el botón dado a todo cuadro de mensaje.</summary>
        Public Sub New(respuesta As DialogResult)
            Me.New(Sub(f) f.DialogResult = respuesta)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            reloj.Dispose()
        End Sub
    End Class
End Module

Friend Module Raton
    ''' <summary>El usuario pasa a esa ventana (sin gestor de ventanas, Mono no la activa por sí solo).</summary>
    Friend Sub ActivarVentana(ventana As Form)
        Dim metodo = GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance)
        metodo.Invoke(ventana, {EventArgs.Empty})
    End Sub

    ''' <summary>Un clic del usuario sobre un nodo: el TreeView lanza NodeMouseClick.</summary>
    Friend Sub ClicEnNodo(nodo As TreeNode, boton As MouseButtons)
        Dim metodo = GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        metodo.Invoke(nodo.TreeView, {New TreeNodeMouseClickEventArgs(nodo, boton, 1, nodo.Bounds.X + 2, nodo.Bounds.Y + 2)})
    End Sub
End Module

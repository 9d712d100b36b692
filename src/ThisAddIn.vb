' Hosts an Excel add-in that checks a machine-bound license at startup and keeps one custom task
' pane per Excel window, keyed by window handle in panelesPorVentana. Startup derives a machine
' code from the system disk's serial number and asks the server for the license state. If the
' product is not activated, the user can choose a trial, an activation code or a purchase before
' CtrlActivados is set. Window and workbook events create panes and remove them on close. Sheet,
' command-bar and window events route through ActualizarPanelDeLibroEspecifico, which reloads the
' matching pane's sheet tree and mirrors its visibility on the ribbon toggle button. Pane geometry
' is restored from My.Settings and written back to it, so each new pane starts with the geometry
' any pane saved last.
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObject(0)>
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Name of the hidden configuration sheet; ActualizarDesdeObjetoHoja ignores activation of this
    ''' sheet so switching to it never reloads the tree.
    ''' </summary>
    Private Const NOMBRE_HOJA_CONFIG = "___ConfigTree"

    Private libroActual As Microsoft.Office.Interop.Excel.Workbook

    ''' <summary>
    ''' Declared WithEvents, so ExcelCommandBars_OnUpdate starts firing only once Startup assigns
    ''' Application.CommandBars to this field.
    ''' </summary>
    Private WithEvents ExcelCommandBars As Microsoft.Office.Core.CommandBars

    ' Resolvemos el problema de clases múltiples de Microsoft.Office.Tools.Excel/Application.
    Public panelesPorVentana As New Dictionary(Of Integer, Microsoft.Office.Tools.CustomTaskPane)()

    ''' <summary>
    ''' Both forms are built with the add-in instance and are only shown modally from Startup.
    ''' </summary>
    Private ReadOnly frmLicenciaUso As New ExcelAddIn1.frmLicenciaUso
    Private ReadOnly formActivacion As New ExcelAddIn1.FrmActivacion

    Private Sub ThisAddIn_Startup() Handles Me.Startup
        ' The connectivity check comes first because both license queries below are skipped when
        ' it fails, leaving the license globals at whatever values they already hold.
        ConexionInternet = TieneInternet()
        ' CodMaqStr must be set before LeerEstadoDeLicencia, which sends it as the idpcx query
        ' parameter.
        CodMaqStr = GetNSDrSys()
        If ConexionInternet Then LeerEstadoDeLicencia("")

        ' Sin activar: el usuario elige probar, ingresar un código o comprar una licencia.
        If VersionEntregaAPP = "-1" AndAlso frmLicenciaUso.ShowDialog() = DialogResult.OK Then
            ' The option is read back from the registry after the dialog closes with OK; any value
            ' other than "1", "2" or "3" falls through and does nothing.
            Select Case LeerRegistroData("MTSheetManager", "Opciones", "LoadOpc", "")
                Case "1"
                    ' Repeats the license query with the trial flag appended, so the state set by
                    ' the server's answer is what CtrlActivados sees below.
                    If ConexionInternet Then LeerEstadoDeLicencia("&prueba=1")
                Case "2"
                    formActivacion.ShowDialog()
                Case "3"
                    ' Opens the purchase URL through explorer.exe; UrlCompra is whatever the last
                    ' server reply set, or its earlier value if the reply had no C tag.
                    Process.Start(New ProcessStartInfo("explorer.exe", UrlCompra))
            End Select
        End If
        ' Activation is decided from the final license state: "0", "1" and "3" always activate,
        ' while "2" needs days left, e.g. "2" with DiasREstantes 5 gives True and with 0 gives
        ' False; "-1" or any other code gives False.
        CtrlActivados = VersionEntregaAPP = "0" OrElse VersionEntregaAPP = "1" OrElse VersionEntregaAPP = "3" OrElse (VersionEntregaAPP = "2" AndAlso DiasREstantes > 0)

        ' Assigning the WithEvents field here hooks OnUpdate only after the license step has
        ' finished.
        ExcelCommandBars = Application.CommandBars
        ' At startup with no workbook open ActiveWindow can be Nothing, in which case
        ' CrearPanelParaVentana returns without creating a pane.
        CrearPanelParaVentana(Application.ActiveWindow)
    End Sub

    ''' <summary>
    ''' Lee del servidor el estado de la licencia de esta PC. Una etiqueta que no viene en la respuesta
    ''' deja su valor como estaba.
    ''' </summary>
    Private Sub LeerEstadoDeLicencia(ByVal prueba As String)
        ' The query string carries the machine code, the upper-cased computer name and the
        ' optional suffix, e.g. "&prueba=1" for a trial request.
        Dim Respuesta As String = WRequest(RutaCoreData & "sm_ver_x.php" & "?idpcx=" & CodMaqStr & "&CP=" & UCase(Environ("COMPUTERNAME")) & prueba)
        VersionEntregaAPP = ValorRecibido(Respuesta, "E", VersionEntregaAPP)
        ' The current value is passed through Str and Val so a missing R tag keeps it. For
        ' example, 7 becomes " 7" and reads back as 7.
        DiasREstantes = Val(ValorRecibido(Respuesta, "R", Str(DiasREstantes)))
        Str_id_producto = ValorRecibido(Respuesta, "D", Str_id_producto)
        VersionAppServidor = ValorRecibido(Respuesta, "V", VersionAppServidor)
        UrlCompra = ValorRecibido(Respuesta, "C", UrlCompra)
        UrlHome = ValorRecibido(Respuesta, "H", UrlHome)
        ' Val reads leading numeric text, so a server version "1.5" compares as 1.5 against
        ' VersionAPP; an empty or non-numeric reply yields 0 and reports no update.
        ExisteActualizacion = Val(VersionAppServidor) > VersionAPP
    End Sub

    ''' <summary>
    ''' Wraps Valfdb so an empty result for a tag falls back to the caller's current value instead
    ''' of clearing it.
    ''' </summary>
    Private Function ValorRecibido(ByVal Respuesta As String, ByVal Etiqueta As String, ByVal ValorActual As String) As String
        Dim Valor As String = Valfdb(Respuesta, Etiqueta)
        Return If(Valor = "", ValorActual, Valor)
    End Function

    ''' <summary>
    ''' Runs whenever Excel raises CommandBars.OnUpdate and refreshes only the active workbook's
    ''' pane, with errors just logged so event delivery is not broken.
    ''' </summary>
    Private Sub ExcelCommandBars_OnUpdate() Handles ExcelCommandBars.OnUpdate

        Try

            If Application.ActiveWorkbook IsNot Nothing Then
                ActualizarPanelDeLibroEspecifico(Application.ActiveWorkbook)
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error en monitoreo OnUpdate: " & ex.Message)
        End Try


    End Sub


#Region "Gestión Aislada de Paneles (CTP)"

    ' Instanciar automáticamente en Ventanas Nuevas
    Private Sub Application_NewWorkbook(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook) Handles Application.NewWorkbook
        ' A new workbook gets a pane only when the active window already belongs to it; otherwise
        ' no pane is created here.
        Dim ventanaActual As Microsoft.Office.Interop.Excel.Window = Application.ActiveWindow
        If ventanaActual IsNot Nothing AndAlso ventanaActual.Parent Is Wb Then
            CrearPanelParaVentana(ventanaActual)
        End If
    End Sub

    Private Sub Application_WorkbookOpen(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook) Handles Application.WorkbookOpen
        ' Excel window collections are 1-based, so Windows(1) is the workbook's first window; the
        ' active-window fallback covers a workbook that reports no windows.
        If Wb.Windows.Count > 0 Then
            CrearPanelParaVentana(Wb.Windows(1))
        Else
            Dim ventanaActual As Microsoft.Office.Interop.Excel.Window = Application.ActiveWindow
            If ventanaActual IsNot Nothing AndAlso ventanaActual.Parent Is Wb Then
                CrearPanelParaVentana(ventanaActual)
            End If
        End If
    End Sub

    ' Sincronizar la Cinta de opciones al cambiar de ventana
    Private Sub Application_WindowActivate(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook, ByVal Wn As Microsoft.Office.Interop.Excel.Window) Handles Application.WindowActivate
        ' When the newly active window has no pane yet, the ribbon button keeps its previous
        ' checked state.
        Dim panelActivo = ObtenerPanelDeVentanaActiva()
        If panelActivo IsNot Nothing Then
            Globals.Ribbons.MiRibbon.btnMostrarOcultar.Checked = panelActivo.Visible
        End If
    End Sub


    ''' <summary>
    ''' Creates at most one pane per window handle, so repeated calls for the same window from
    ''' Startup, NewWorkbook and WorkbookOpen add nothing.
    ''' </summary>
    Public Sub CrearPanelParaVentana(ByVal Wn As Microsoft.Office.Interop.Excel.Window)
        Try
            If Wn Is Nothing Then Exit Sub
            Dim hwnd As Integer = Wn.Hwnd

            If Not panelesPorVentana.ContainsKey(hwnd) Then
                Dim nuevoControl As New MiPanelControl()
                ' The pane title is APP_NAME_STR, the same text used below to find the floating
                ' command bar.
                Dim nuevoPanel As Microsoft.Office.Tools.CustomTaskPane = Me.CustomTaskPanes.Add(nuevoControl, APP_NAME_STR, Wn)

                ' EL BUFFER DE GEOMETRÍA
                nuevoPanel.DockPosition = CType(My.Settings.TaskPaneDockPosition, Microsoft.Office.Core.MsoCTPDockPosition)

                ' A floating pane restores its position and both dimensions; a docked pane
                ' restores only the dimension across its dock side.
                If nuevoPanel.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionFloating Then
                    Try
                        ' The floating command bar is looked up by the pane title, the same
                        ' APP_NAME_STR passed to CustomTaskPanes.Add. If the lookup fails it is
                        ' only logged, and the width and height are still restored.
                        Dim taskPaneBar = Application.CommandBars(APP_NAME_STR)
                        If taskPaneBar IsNot Nothing Then
                            taskPaneBar.Left = My.Settings.TaskPaneFloatingLeft
                            taskPaneBar.Top = My.Settings.TaskPaneFloatingTop
                        End If
                    Catch ex As Exception
                        System.Diagnostics.Debug.WriteLine("No se pudo posicionar la barra de comandos flotante: " & ex.Message)
                    End Try
                    nuevoPanel.Width = My.Settings.TaskPaneWidth

                    nuevoPanel.Height = My.Settings.TaskPaneHeight

                Else
                    ' For example, a saved Right dock with width 300 sets only Width = 300, while
                    ' Top or Bottom sets only Height.
                    If nuevoPanel.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionLeft OrElse nuevoPanel.DockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionRight Then
                        nuevoPanel.Width = My.Settings.TaskPaneWidth
                    Else
                        nuevoPanel.Height = My.Settings.TaskPaneHeight
                    End If

                End If

                ' Handlers are attached after the dock position is restored, so that assignment
                ' does not call SalvarGeometriaPanel.
                AddHandler nuevoPanel.DockPositionChanged, AddressOf Panel_GeometryChanged
                ' Each resize of the hosted control saves this pane's geometry into the shared
                ' settings.
                AddHandler nuevoControl.SizeChanged, Sub()
                                                         SalvarGeometriaPanel(nuevoPanel)
                                                     End Sub

                nuevoPanel.Visible = True
                ' Gives the control the workbook that owns the window; the refresh routines find a
                ' pane by comparing its control's ObtenerLibroAsignado() with a workbook.
                nuevoControl.ActualizarDatos(CType(Wn.Parent, Microsoft.Office.Interop.Excel.Workbook))

                ' Sincronizar la cinta CADA VEZ que muestra o esconde
                AddHandler nuevoPanel.VisibleChanged, AddressOf Panel_VisibleStateChange

                ' The entry is added only after every step above succeeds; if one throws, the
                ' handle stays unregistered and a later call for the same window tries again.
                panelesPorVentana.Add(hwnd, nuevoPanel)
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error al crear y restaurar panel: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no active window, when its handle has no pane, or when reading
    ''' the handle raises a COM exception.
    ''' </summary>
    Public Function ObtenerPanelDeVentanaActiva() As Microsoft.Office.Tools.CustomTaskPane
        Try
            Dim ventanaActual As Microsoft.Office.Interop.Excel.Window = Application.ActiveWindow
            If ventanaActual IsNot Nothing Then
                Dim hwnd As Integer = ventanaActual.Hwnd
                If panelesPorVentana.ContainsKey(hwnd) Then
                    Return panelesPorVentana(hwnd)
                End If
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            System.Diagnostics.Debug.WriteLine("La ventana ya no es accesible en memoria.")
        End Try
        Return Nothing 'Evitar crasheos silenciosos
    End Function

    Private Sub Application_WorkbookBeforeClose(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook, ByRef Cancel As Boolean) Handles Application.WorkbookBeforeClose
        Try
            ' This loops over the workbook's windows rather than the dictionary, so removing
            ' entries from panelesPorVentana inside the loop is allowed. Cancel is never set, so this
            ' handler does not block the close.
            For Each ventana As Microsoft.Office.Interop.Excel.Window In Wb.Windows
                Dim hwnd As Integer = ventana.Hwnd
                If panelesPorVentana.ContainsKey(hwnd) Then
                    Dim panel = panelesPorVentana(hwnd)
                    ' The pane is removed from the VSTO collection before its dictionary entry, so
                    ' no registered handle points to a removed pane.
                    CustomTaskPanes.Remove(panel)
                    panelesPorVentana.Remove(hwnd)

                End If
            Next

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error en BeforeClose: " & ex.Message)
        End Try
    End Sub

#End Region

    ' Sincronizador nativo de botón toggle y visual
    Private Sub Panel_VisibleStateChange(ByVal sender As Object, ByVal e As EventArgs)
        ' Keeps the ribbon toggle in step with visibility changes, including ones made through the
        ' pane's own close button, but only for the pane of the active window.
        Try
            Dim cpTask = CType(sender, Microsoft.Office.Tools.CustomTaskPane)
            ' Windows are compared by Hwnd because that is the same key used in panelesPorVentana.
            Dim ventanaAsociada = CType(cpTask.Window, Microsoft.Office.Interop.Excel.Window)
            Dim ventanaActual = Application.ActiveWindow

            If ventanaAsociada IsNot Nothing AndAlso ventanaActual IsNot Nothing Then
                If ventanaAsociada.Hwnd = ventanaActual.Hwnd Then
                    Globals.Ribbons.MiRibbon.btnMostrarOcultar.Checked = cpTask.Visible
                End If
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error en VisibleStateChange: " & ex.Message)
        End Try
    End Sub

    ' Sincronizadores de Hojas Nativas
    Private Sub Application_WorkbookNewSheet(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook, ByVal Sh As Object) Handles Application.WorkbookNewSheet
        ' A sheet added through Excel reloads the tree of that workbook's pane.
        ActualizarPanelDeLibroEspecifico(Wb)
    End Sub


    ''' <summary>
    ''' Handles a deletion in two phases, because the sheet still exists while this event runs.
    ''' </summary>
    Private Sub Application_SheetBeforeDelete(ByVal Sh As Object) Handles Application.SheetBeforeDelete
        Try
            If Sh IsNot Nothing AndAlso TypeOf Sh Is Microsoft.Office.Interop.Excel.Worksheet Then
                Dim ws As Microsoft.Office.Interop.Excel.Worksheet = CType(Sh, Microsoft.Office.Interop.Excel.Worksheet)
                Dim libro As Microsoft.Office.Interop.Excel.Workbook = CType(ws.Parent, Microsoft.Office.Interop.Excel.Workbook)
                ' The sheet name and workbook are read now while the sheet can still be accessed;
                ' the delayed step uses these captured values.
                Dim nombreEliminado As String = ws.Name

                ' Phase one runs synchronously before deletion and passes the deleted name to the
                ' tab-order sync of the first pane bound to this workbook.
                For Each par As KeyValuePair(Of Integer, Microsoft.Office.Tools.CustomTaskPane) In panelesPorVentana
                    Dim panel = par.Value
                    If panel IsNot Nothing AndAlso panel.Control IsNot Nothing Then
                        Dim micontrol = CType(panel.Control, MiPanelControl)
                        If micontrol.ObtenerLibroAsignado() Is libro Then
                            micontrol.SincronizarOrdenDePestañasEnExcel(nombreEliminado)
                            Exit For
                        End If
                    End If
                Next

                ' Phase two waits 150 ms so that Excel can finish the deletion. The continuation
                ' runs on a thread-pool thread, so the work is marshalled back to a control's UI
                ' thread.
                System.Threading.Tasks.Task.Delay(150).ContinueWith(
    Sub()
        ' Usar el hilo de la interfaz principal (Main Thread) del Panel
        Dim controlDeInterfaz = Globals.ThisAddIn.CustomTaskPanes.Item(0).Control
        ' BeginInvoke queues the delegate on the thread that created the first pane's control,
        ' where the Office and WinForms calls below run.
        controlDeInterfaz.BeginInvoke(
                        Sub()
                            ' Purges the deleted sheet from the configuration of the matching
                            ' pane, then reloads the tree so the sheet no longer appears.
                            For Each par As KeyValuePair(Of Integer, Microsoft.Office.Tools.CustomTaskPane) In panelesPorVentana
                                Dim panel = par.Value
                                If panel IsNot Nothing AndAlso panel.Control IsNot Nothing Then
                                    Dim micontrol = CType(panel.Control, MiPanelControl)
                                    If micontrol.ObtenerLibroAsignado() Is libro Then
                                        micontrol.PurgarHojaEliminadaDeConfiguracion(nombreEliminado)
                                        Exit For
                                    End If
                                End If
                            Next
                            ActualizarPanelDeLibroEspecifico(libro)
                        End Sub
                            )
    End Sub
)

            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error en BeforeDelete unificado: " & ex.Message)

        End Try
    End Sub


    ' Sincronizadores de Hojas Nativas
    Private Sub Application_SheetDeactivate(Sh As Object) Handles Application.SheetDeactivate
        ' Both deactivate and activate go through one routine, so one sheet switch can reload the
        ' tree twice, once for the sheet left and once for the sheet entered.
        ActualizarDesdeObjetoHoja(Sh)
    End Sub
    Private Sub Application_SheetActivate(Sh As Object) Handles Application.SheetActivate
        ActualizarDesdeObjetoHoja(Sh)
    End Sub


    ''' <summary>
    ''' Filters sheet events down to real worksheets other than the configuration sheet and reloads
    ''' only when Funciones.RecargarHojasOnClic is on.
    ''' </summary>
    Private Sub ActualizarDesdeObjetoHoja(ByVal Sh As Object)

        Try
            If Sh IsNot Nothing Then
                ' Solo procesamos si es una hoja real de Excel
                If TypeOf Sh Is Microsoft.Office.Interop.Excel.Worksheet Then
                    ' Chart sheets fail the TypeOf test above and are ignored.
                    Dim ws As Microsoft.Office.Interop.Excel.Worksheet = DirectCast(Sh, Microsoft.Office.Interop.Excel.Worksheet)

                    ' FILTRO: Si es la hoja oculta de configuración, la ignoramos por completo
                    If ws.Name = NOMBRE_HOJA_CONFIG Then Exit Sub

                    Dim libroPadre As Microsoft.Office.Interop.Excel.Workbook = DirectCast(ws.Parent, Microsoft.Office.Interop.Excel.Workbook)
                    If Funciones.RecargarHojasOnClic Then
                        ActualizarPanelDeLibroEspecifico(libroPadre)
                    End If

                End If
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error al procesar cambio de hoja: " & ex.Message)
        End Try
    End Sub

    ' MOTOR DE SINCRONIZACIÓN (SINGULAR)
    Private Sub ActualizarPanelDeLibroEspecifico(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook)
        ' Finds the pane bound to Wb, reloads its tree with the active sheet highlighted by name,
        ' and updates the ribbon if that pane belongs to the active window.
        Try
            If Wb IsNot Nothing Then
                For Each par As KeyValuePair(Of Integer, Microsoft.Office.Tools.CustomTaskPane) In panelesPorVentana
                    Dim panel = par.Value
                    If panel IsNot Nothing AndAlso panel.Control IsNot Nothing Then
                        Dim mipaneldoc As MiPanelControl = CType(panel.Control, MiPanelControl)
                        If mipaneldoc.ObtenerLibroAsignado() Is Wb Then
                            Dim hojaActiva As Microsoft.Office.Interop.Excel.Worksheet = Nothing
                            Dim hojaActivaNombre As String = ""
                            Try
                                ' If the active sheet is a chart, the cast throws and the catch
                                ' falls back to an empty name, so the tree still reloads.
                                hojaActiva = CType(Wb.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet)
                                If hojaActiva IsNot Nothing Then
                                    hojaActivaNombre = hojaActiva.Name
                                End If
                            Catch
                                hojaActivaNombre = ""
                            End Try
                            mipaneldoc.CargarHojasEnArbol(hojaActivaNombre)

                            ' --- Lógica para sincronizar el botón visualmente ---
                            If Application.ActiveWindow IsNot Nothing AndAlso par.Key = Application.ActiveWindow.Hwnd Then
                                ' The ribbon button follows only the pane of the active window;
                                ' refreshing a workbook shown in another window leaves the button
                                ' alone.
                                Globals.Ribbons.MiRibbon.btnMostrarOcultar.Checked = panel.Visible
                            End If
                            ' Stops at the first pane bound to Wb, so only one pane is refreshed
                            ' per call.
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error crítico en ActualizarPanelDeLibroEspecifico: " & ex.Message)
        End Try

    End Sub

    ' --- GESTIÓN DE GEOMETRÍA Y PERSISTENCIA ---

    Private Sub Panel_GeometryChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Raised on dock-position changes; the shared save routine records the new dock and size.
        Dim panelCambiado As Microsoft.Office.Tools.CustomTaskPane = CType(sender, Microsoft.Office.Tools.CustomTaskPane)
        SalvarGeometriaPanel(panelCambiado)
    End Sub

    ''' <summary>
    ''' Writes dock position, width and height to the single shared settings set, so the pane
    ''' changed last determines the geometry of the next pane created.
    ''' </summary>
    Private Sub SalvarGeometriaPanel(ByVal panel As Microsoft.Office.Tools.CustomTaskPane)
        Try
            'Para compatibilidad con el panel vacío
            If panel IsNot Nothing AndAlso panel.Control IsNot Nothing Then

                ' The enum is stored as an integer and cast back to MsoCTPDockPosition when a pane
                ' is created.
                My.Settings.TaskPaneDockPosition = CInt(panel.DockPosition)

                My.Settings.TaskPaneWidth = panel.Width
                My.Settings.TaskPaneHeight = panel.Height
                ' Settings are saved on every change rather than at shutdown, so the geometry
                ' persists even if Excel closes without a clean shutdown.
                My.Settings.Save()
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error al guardar geometría general: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the machine code from the serial number of the physical disk that holds the Program
    ''' Files drive. It returns an empty string when no logical disk on any drive matches.
    ''' </summary>
    Public Function GetNSDrSys() As String
        Dim ws, wmi, drv, wpd, ldp As Object
        Dim sCmd As String
        Dim sNumSerie As String
        ' Uses late-bound WMI through GetObject, so every member access below is resolved at run
        ' time.
        ws = GetObject("winmgmts:\\.\root\cimv2")
        wmi = ws.ExecQuery("SELECT * FROM Win32_DiskDrive")

        ' Takes the drive letter from the Program Files path, e.g. "C:\Program Files" gives "C:",
        ' which is the form of a logical disk's DeviceID.
        Dim sLetraDriveCfg As Object = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion", "ProgramFilesDir", "").Substring(0, 2)
        sNumSerie = ""

        For Each drv In wmi
            ' Backslashes are doubled for the WQL string literal, e.g. \\.\PHYSICALDRIVE0 becomes
            ' \\\\.\\PHYSICALDRIVE0.
            sCmd = Replace(drv.DeviceID, "\", "\\")
            ' Walks from each physical drive to its partitions and then to its logical disks, to
            ' find which drive holds the Program Files letter.
            sCmd = "ASSOCIATORS OF {Win32_DiskDrive.DeviceID=""" & sCmd & """} WHERE AssocClass = Win32_DiskDriveToDiskPartition"
            wpd = ws.ExecQuery(sCmd)

            For Each drv2 In wpd
                sCmd = "ASSOCIATORS OF {Win32_DiskPartition.DeviceID=""" & drv2.DeviceID & """} WHERE AssocClass = Win32_LogicalDiskToPartition"
                ldp = ws.ExecQuery(sCmd)

                For Each dp In ldp
                    ' A match overwrites the result, so if several drives matched, the last one
                    ' found would win.
                    If dp.DeviceID = sLetraDriveCfg Then sNumSerie = drv.SerialNumber
                Next
            Next
        Next

        Return sNumSerie

    End Function

    Public Function TieneInternet() As Boolean
        Try
            ' Any exception during the ping, such as a name-resolution failure, is treated as no
            ' connection.
            TieneInternet = My.Computer.Network.Ping("www.sheetmanager.example")
        Catch
            TieneInternet = False
        End Try

    End Function

#Region "Código generado por VSTO"

    ''' <summary>
    ''' Declared WithEvents; the collection is created in InitializeControls and disposed in
    ''' OnShutdown.
    ''' </summary>
    Friend WithEvents CustomTaskPanes As Microsoft.Office.Tools.CustomTaskPaneCollection

    Friend WithEvents VstoSmartTags As Microsoft.Office.Tools.SmartTagCollection

    <System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0")>
    Friend WithEvents Application As Microsoft.Office.Interop.Excel.Application

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.ApplicationFactory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
        Globals.Factory = factory
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        ' The Application host item is fetched before Globals.ThisAddIn is set and before the
        ' controls are initialized, so every later step can reach Excel.
        Me.Application = Me.GetHostItem(Of Microsoft.Office.Interop.Excel.Application)(GetType(Microsoft.Office.Interop.Excel.Application), "Application")
        Globals.ThisAddIn = Me
        System.Windows.Forms.Application.EnableVisualStyles()
        ' Initialization runs in a fixed order: cached data, then controls, which creates
        ' CustomTaskPanes, then components and data.
        Me.InitializeCachedData()
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub FinishInitialization()
        ' Raises Startup, so ThisAddIn_Startup runs only after Initialize has created
        ' CustomTaskPanes.
        Me.OnStartup()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub InitializeDataBindings()
        ' Binding runs between BeginInit and EndInit on the add-in and both collections.
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeCachedData()
        ' Without a data host there is no cached data to restore, so the fill is skipped.
        If Me.DataHost Is Nothing Then
            Return
        End If
        If Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub BindToData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Sub StartCaching(ByVal MemberName As String)
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub BeginInitialization()
        Me.BeginInit()
        Me.CustomTaskPanes.BeginInit()
        Me.VstoSmartTags.BeginInit()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub EndInitialization()
        Me.VstoSmartTags.EndInit()
        Me.CustomTaskPanes.EndInit()
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeControls()
        ' Creates the pane collection that CrearPanelParaVentana adds to and WorkbookBeforeClose
        ' removes from.
        Me.CustomTaskPanes = Globals.Factory.CreateCustomTaskPaneCollection(Nothing, Nothing, "CustomTaskPanes", "CustomTaskPanes", Me)
        Me.VstoSmartTags = Globals.Factory.CreateSmartTagCollection(Nothing, Nothing, "VstoSmartTags", "VstoSmartTags", Me)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    <System.Diagnostics.DebuggerNonUserCode(),
     System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "18.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub OnShutdown()
        ' Disposes the smart tags and task panes before the base shutdown runs.
        Me.VstoSmartTags.Dispose()
        Me.CustomTaskPanes.Dispose()
        MyBase.OnShutdown()
    End Sub

#End Region
End Class

' El arranque, la cinta, un panel por ventana, el clic en una hoja, la geometría y el tema del panel: el
' complemento cargado en el Excel sustituto, usado como lo usa el usuario.

Public Class ExcelConElComplementoTests

    ''' <summary>
    ''' IniciarExcel resets these settings on each start, so values written in one test don't reach
    ''' the next.
    ''' </summary>
    Private Shared ReadOnly Property Ajustes As Global.ExcelAddIn1.My.MySettings
        Get
            Return Global.ExcelAddIn1.My.MySettings.Default
        End Get
    End Property

    ''' <summary>
    ''' Its Checked state follows whether the active window's panel is visible.
    ''' </summary>
    Private Shared ReadOnly Property Cinta As Microsoft.Office.Tools.Ribbon.RibbonToggleButton
        Get
            Return Globals.Ribbons.MiRibbon.btnMostrarOcultar
        End Get
    End Property

    <Fact>
    Public Sub AlArrancarHayUnPanelParaLaVentanaActivaYLaCintaEstaMarcada()
        Using anfitrion = IniciarExcel()
            Assert.True(Globals.ThisAddIn.ObtenerPanelDeVentanaActiva().Visible)
            ' A fresh Excel opens a workbook with Hoja1..Hoja3, all of them loose.
            Assert.Equal({"Hoja1", "Hoja2", "Hoja3"}, Textos(PanelActivo().TreeView1.Nodes(0).Nodes))
            Assert.True(Cinta.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub LaCintaOcultaYMuestraElPanelDeLaVentanaActivaOAvisaQueNoHayPanel()
        Using anfitrion = IniciarExcel()
            Dim boton = VentanaActiva(anfitrion).BotonCinta("PRIRONOR Sheet Manager")
            boton.PerformClick()
            Assert.False(Globals.ThisAddIn.ObtenerPanelDeVentanaActiva().Visible)
            boton.PerformClick()
            Assert.True(Globals.ThisAddIn.ObtenerPanelDeVentanaActiva().Visible)

            ' Un libro abierto con los eventos desactivados no recibe panel.
            anfitrion.Aplicacion.EnableEvents = False
            VentanaActiva(anfitrion).ItemNuevoLibro.PerformClick()
            anfitrion.Aplicacion.EnableEvents = True
            Dim respuestas As New Respondedor(Pulsar(DialogResult.OK))
            Using respuestas
                VentanaActiva(anfitrion).BotonCinta("PRIRONOR Sheet Manager").PerformClick()
            End Using
            Assert.Equal({"No se encontró un panel para esta ventana."}, respuestas.Mensajes)
        End Using
    End Sub

    <Fact>
    Public Sub CadaVentanaTieneSuPanelYLaCintaSigueAlPanelDeLaVentanaActiva()
        Using anfitrion = IniciarExcel()
            Dim primera = VentanaActiva(anfitrion)
            primera.ItemNuevoLibro.PerformClick()
            Procesar()
            Dim segunda = VentanaActiva(anfitrion)
            Dim panelSegunda = Globals.ThisAddIn.ObtenerPanelDeVentanaActiva()
            Assert.NotSame(primera, segunda)
            ' There is one CustomTaskPane per window, so the second workbook makes two.
            Assert.Equal(2, Globals.ThisAddIn.CustomTaskPanes.Count)
            Assert.Same(segunda.Ventana, panelSegunda.Window)

            ' Closing the pane through its frame unchecks the ribbon. Activating the first window,
            ' done by hand because Mono won't, checks it again, since that pane is still visible.
            segunda.Marcos(panelSegunda).BotonCerrar.PerformClick()
            Assert.False(Cinta.Checked)

            ActivarVentana(primera)
            Assert.True(Cinta.Checked)

            segunda.ItemCerrarLibro.PerformClick()
            Procesar()
            Assert.Equal(1, Globals.ThisAddIn.CustomTaskPanes.Count)
            Assert.False(anfitrion.Ventanas.ContainsKey(segunda.Ventana))
        End Using
    End Sub

    <Fact>
    Public Sub UnClicEnUnaHojaDelArbolLaActivaEnExcel()
        Using anfitrion = IniciarExcel()
            ' Node index 2 is Hoja3, the third loose sheet.
            ClicEnNodo(PanelActivo().TreeView1.Nodes(0).Nodes(2), MouseButtons.Left)
            Assert.Equal("Hoja3", CType(anfitrion.Aplicacion.ActiveWorkbook.ActiveSheet, Excel.Worksheet).Name)

            ' Una hoja oculta de un grupo no se activa, y el panel sigue recargando al cambiar de hoja en Excel.
            Dim ruta = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Oculta.txt")
            IO.File.WriteAllText(ruta, "[Hoja1]" & vbLf & "[Hoja2]" & vbLf & "[Oculta] oculta" & vbLf & "[___ConfigTree] muyoculta" & vbLf & "A1=Grupo" & vbLf & "C1=Oculta" & vbLf)
            anfitrion.Abrir(ruta)
            Procesar()
            Dim panel = PanelActivo()
            ' The hidden sheet is clicked but must not become active. Activating Hoja2 in Excel
            ' then moves the selection to Hoja2.
            ClicEnNodo(Nodo(panel, "Oculta"), MouseButtons.Left)
            CType(anfitrion.Aplicacion.ActiveWorkbook.Sheets("Hoja2"), Excel.Worksheet).Activate()
            Assert.Equal("Hoja2", panel.TreeView1.SelectedNode.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LaGeometriaDelPanelSeGuardaYElPanelSiguienteLaRecupera()
        Using anfitrion = IniciarExcel()
            Dim marco = VentanaActiva(anfitrion).Marcos(Globals.ThisAddIn.ObtenerPanelDeVentanaActiva())
            ' After the separator drag, 440 is saved as the width, and the next pane opens at that
            ' width.
            marco.ArrastrarSeparador(-50, 0)
            Assert.Equal(440, Ajustes.TaskPaneWidth)
            marco.ItemsPosicion(Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionLeft).PerformClick()
            ' The left dock is saved as 0, the value of msoCTPDockPositionLeft.
            Assert.Equal(0, Ajustes.TaskPaneDockPosition)

            VentanaActiva(anfitrion).ItemNuevoLibro.PerformClick()
            Procesar()
            Dim nuevo = Globals.ThisAddIn.ObtenerPanelDeVentanaActiva()
            Assert.Equal(Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionLeft, nuevo.DockPosition)
            Assert.Equal(440, nuevo.Width)

            ' The settings are written before the next pane exists, so it opens floating at
            ' 120,80. The Left of its command bar matches that position.
            Ajustes.TaskPaneDockPosition = Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionFloating
            Ajustes.TaskPaneFloatingLeft = 120
            Ajustes.TaskPaneFloatingTop = 80
            VentanaActiva(anfitrion).ItemNuevoLibro.PerformClick()
            Procesar()
            Dim flotante = Globals.ThisAddIn.ObtenerPanelDeVentanaActiva()
            Assert.Equal(Microsoft.Office.Core.MsoCTPDockPosition.msoCTPDockPositionFloating, flotante.DockPosition)
            Assert.Equal(New Point(120, 80), VentanaActiva(anfitrion).Marcos(flotante).Flotante.Location)
            Assert.True(flotante.Control.Visible)
            Assert.Equal(120, anfitrion.Aplicacion.CommandBars("MT Sheet Manager").Left)
        End Using
    End Sub

    <Fact>
    Public Sub ElTemaDeOfficeColoreaElArbol()
        ' Aislar runs first so that the registry write lands in the test HOME and not the
        ' machine's.
        Aislar()
        Using clave = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\16.0\Common")
            ' The theme value is written before Excel starts, because the panel reads it when it
            ' loads. With 4, the tree expects a background of 41,41,41 and white text.
            clave.SetValue("UI Theme", 4, RegistryValueKind.DWord)
        End Using
        Try
            Using anfitrion = IniciarExcel()
                Dim panel = PanelActivo()
                panel.SplitContainer1.Panel1.Refresh()
                Assert.Equal(Color.FromArgb(41, 41, 41), panel.TreeView1.BackColor)
                Assert.Equal(Color.White, panel.TreeView1.ForeColor)
            End Using
        Finally
            ' The whole Office key is removed, so the other tests start with no theme set.
            Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Office")
        End Try
    End Sub
End Class

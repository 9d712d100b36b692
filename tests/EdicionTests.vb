' Los trabajos de edición del panel, detrás de la comprobación de licencia, en el Excel sustituto.

Public Class EdicionTests
    Implements IDisposable

    Private Const CLAVE_CONFIG As String = "%~?qeC.c?jWJT5H}"

    ''' <summary>Ventas: Hoja1, Hoja2; Compras (descrito): Hoja3; sueltas Hoja4 y Hoja5.</summary>
    Private Const LIBRO_CON_GRUPOS As String =
        "[Hoja1]" & vbLf & "[Hoja2]" & vbLf & "[Hoja3]" & vbLf & "[Hoja4]" & vbLf & "[Hoja5]" & vbLf &
        "[___ConfigTree] muyoculta" & vbLf & "A1=Ventas" & vbLf & "C1=Hoja1" & vbLf & "D1=Hoja2" & vbLf &
        "A2=Compras" & vbLf & "B2=De proveedores" & vbLf & "C2=Hoja3" & vbLf

    Private ReadOnly anfitrion As ExcelSustituto = IniciarExcel()

    ''' <summary>El arranque ya corrió; el panel de un libro que se abre ahora carga con los controles habilitados.</summary>
    Private Function PanelHabilitado(Optional contenido As String = Nothing) As MiPanelControl
        ' The flag is set before the workbook opens, because the panel reads it while loading.
        ' Dispose puts it back to False.
        Funciones.CtrlActivados = True
        If contenido Is Nothing Then
            ' As the first test shows, this new workbook has Hoja1..Hoja3 and no ___ConfigTree
            ' sheet.
            VentanaActiva(anfitrion).ItemNuevoLibro.PerformClick()
        Else
            ' The file goes in the Personal folder, which Aislar emptied. In the content, each
            ' bracketed line names a sheet, with an optional visibility word after it. Cell lines
            ' such as A1=Ventas fill the sheet named above them.
            Dim ruta = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Grupos.txt")
            IO.File.WriteAllText(ruta, contenido)
            anfitrion.Abrir(ruta)
        End If
        ' This lets the queued panel load finish before PanelActivo reads the pane of the new
        ' window.
        Procesar()
        Return PanelActivo()
    End Function

    Private ReadOnly Property Libro As Excel.Workbook
        Get
            Return anfitrion.Aplicacion.ActiveWorkbook
        End Get
    End Property

    Private ReadOnly Property Config As Excel.Worksheet
        Get
            Return CType(Libro.Sheets("___ConfigTree"), Excel.Worksheet)
        End Get
    End Property

    ''' <summary>Los textos de una fila de ___ConfigTree, hasta su última celda con valor.</summary>
    Private Function Fila(numero As Integer) As String()
        ' Only columns A..J are read. Trailing empty cells are trimmed, but an empty description
        ' cell between values stays as Nothing, e.g. {"Ventas", Nothing, "Hoja1", "Hoja2"}.
        Dim textos = Enumerable.Range(1, 10).Select(Function(c) CStr(Config.Cells(numero, c).Value)).ToList()
        While textos.Count > 0 AndAlso textos.Last() Is Nothing
            textos.RemoveAt(textos.Count - 1)
        End While
        Return textos.ToArray()
    End Function

    Private Function Pestañas() As String()
        Return Libro.Sheets.Cast(Of Excel.Worksheet)().Select(Function(h) h.Name).ToArray()
    End Function

    <Fact>
    Public Sub CrearGrupoDesdeElBotonYElMenuRaizCreaLaHojaDeConfiguracion()
        Dim panel = PanelHabilitado()
        Using New Respondedor(Escribir("Ventas"))
            panel.BtnCrearGrupo.PerformClick()
        End Using
        ' The second answer is an empty name. Row 3 stays empty, so that answer creates no group.
        Using New Respondedor(Escribir("Compras"), Escribir(""))
            ElegirEnMenu(panel.TreeView1.Nodes(0), panel.ItemCrearGrupoRaiz)
            ElegirEnMenu(panel.TreeView1.Nodes(0), panel.ItemCrearGrupoRaiz)
        End Using

        ' Groups come first in creation order, then the loose sheets.
        Assert.Equal({"Ventas", "Compras", "Hoja1", "Hoja2", "Hoja3"}, Textos(panel.TreeView1.Nodes(0).Nodes))
        Assert.Equal({"Ventas"}, Fila(1))
        Assert.Equal({"Compras"}, Fila(2))
        Assert.Empty(Fila(3))
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVeryHidden, Config.Visible)
        ' The configuration sheet is left protected: unprotecting it with a wrong password raises
        ' COMException.
        Assert.Throws(Of COMException)(Sub() Config.Unprotect("otra"))
    End Sub

    <Fact>
    Public Sub RenombrarGrupo()
        Dim panel = PanelHabilitado(LIBRO_CON_GRUPOS)
        Using New Respondedor(Escribir("Ventas 2026"))
            ElegirEnMenu(Nodo(panel, "Ventas"), panel.ItemRenombrar)
        End Using
        ' Renaming changes only column A. The empty description and the sheet list stay as they
        ' were.
        Assert.Equal({"Ventas 2026", Nothing, "Hoja1", "Hoja2"}, Fila(1))
        Assert.Equal({"Hoja1", "Hoja2"}, Textos(Nodo(panel, "Ventas 2026").Nodes))
    End Sub

    <Fact>
    Public Sub DescripcionDelGrupoEnLaColumnaBYEnLaEtiqueta()
        Dim panel = PanelHabilitado(LIBRO_CON_GRUPOS)
        Using New Respondedor(Escribir("Ventas del año"))
            ElegirEnMenu(Nodo(panel, "Ventas"), panel.ItemEditarDescripcion)
        End Using
        Assert.Equal("Ventas del año", CStr(Config.Cells(1, 2).Value))
        Assert.Equal("Ventas del año", panel.lblDescripcion.Text)

        Using New Respondedor(Escribir(""))
            ElegirEnMenu(Nodo(panel, "Ventas"), panel.ItemEditarDescripcion)
        End Using
        ' An empty answer clears column B, and the label falls back to the "sin descripción" text.
        Assert.Null(Config.Cells(1, 2).Value)
        Assert.Equal("Grupo ""Ventas"" sin descripción.", panel.lblDescripcion.Text)
    End Sub

    <Fact>
    Public Sub ColorDelGrupoEnSusPestañasYEnElNodo()
        Dim panel = PanelHabilitado(LIBRO_CON_GRUPOS)
        ' The dialog starts on this color, so pressing OK accepts Orange, which is stored in the
        ' tabs as an OLE value.
        panel.ColorDialog1.Color = Color.Orange
        Using New Respondedor(Pulsar(DialogResult.OK))
            ElegirEnMenu(Nodo(panel, "Ventas"), panel.ItemEstablecerColor)
        End Using
        For Each nombre In {"Hoja1", "Hoja2"}
            Assert.Equal(ColorTranslator.ToOle(Color.Orange), CType(Libro.Sheets(nombre), Excel.Worksheet).Tab.Color)
        Next
        ' The assertions read False as the Tab.Color of a sheet with no color.
        Assert.Equal(False, CType(Libro.Sheets("Hoja3"), Excel.Worksheet).Tab.Color)
        Assert.Equal(Color.Orange, Nodo(panel, "Ventas").ForeColor)

        ElegirEnMenu(Nodo(panel, "Ventas"), panel.ItemQuitarColor)
        Assert.Equal(False, CType(Libro.Sheets("Hoja1"), Excel.Worksheet).Tab.Color)
        Assert.Equal(Color.Empty, Nodo(panel, "Ventas").ForeColor)
    End Sub

    <Fact>
    Public Sub EliminarUnGrupoYTodosLosGrupos()
        Dim panel = PanelHabilitado(LIBRO_CON_GRUPOS)
        Using New Respondedor(Pulsar(DialogResult.Yes))
            ' Deleting Ventas removes its row, so Compras moves up to row 1. Hoja1 and Hoja2
            ' become loose.
            ElegirEnMenu(Nodo(panel, "Ventas"), panel.ItemEliminar)
        End Using
        Assert.Equal({"Compras", "De proveedores", "Hoja3"}, Fila(1))
        Assert.Equal({"Compras", "Hoja1", "Hoja2", "Hoja4", "Hoja5"}, Textos(panel.TreeView1.Nodes(0).Nodes))

        ClicEnNodo(panel.TreeView1.Nodes(0), MouseButtons.Right)
        ' The item is read after a right-click on the root, which opens the root menu. It is
        ' available only while some group exists.
        Assert.True(panel.ItemEliminarTodasLasCarpetas.Available)
        ' Yes confirms the deletion, and OK closes the message box that follows it.
        Using New Respondedor(Pulsar(DialogResult.Yes), Pulsar(DialogResult.OK))
            panel.ItemEliminarTodasLasCarpetas.PerformClick()
        End Using
        ' PerformClick was called directly here, not through ElegirEnMenu, so the menu is hidden
        ' by hand.
        panel.MenuRaiz.Hide()
        Assert.Empty(Fila(1))
        Assert.Equal({"Hoja1", "Hoja2", "Hoja3", "Hoja4", "Hoja5"}, Textos(panel.TreeView1.Nodes(0).Nodes))
        ClicEnNodo(panel.TreeView1.Nodes(0), MouseButtons.Right)
        Assert.False(panel.ItemEliminarTodasLasCarpetas.Available)
        panel.MenuRaiz.Hide()
    End Sub

    <Fact>
    Public Sub AsignarUnaHojaSueltaAUnGrupoYSacarlaDeEl()
        Dim panel = PanelHabilitado(LIBRO_CON_GRUPOS)
        ' Hoja4 goes to Compras with the first answer. "Gastos" for Hoja5 names no group, so the
        ' error box, the third dialog, is closed with OK, and Hoja5 stays loose.
        Dim respuestas As New Respondedor(Escribir("Compras"), Escribir("Gastos"), Pulsar(DialogResult.OK))
        Using respuestas
            ElegirEnMenu(Nodo(panel, "Hoja4"), panel.ItemAsignarHojaAGrupo)
            ElegirEnMenu(Nodo(panel, "Hoja5"), panel.ItemAsignarHojaAGrupo)
        End Using
        Assert.Equal("El grupo ingresado no existe.", respuestas.Mensajes(2))
        Assert.Equal({"Compras", "De proveedores", "Hoja3", "Hoja4"}, Fila(2))
        Assert.Equal({"Hoja3", "Hoja4"}, Textos(Nodo(panel, "Compras").Nodes))

        ' Hoja1 leaves row 1 and is listed after the groups, next to Hoja5.
        ElegirEnMenu(Nodo(panel, "Hoja1"), panel.ItemSacarDeCarpeta)
        Assert.Equal({"Ventas", Nothing, "Hoja2"}, Fila(1))
        Assert.Equal({"Ventas", "Compras", "Hoja1", "Hoja5"}, Textos(panel.TreeView1.Nodes(0).Nodes))
    End Sub

    <Fact>
    Public Sub ArrastrarHojasEntreGruposYFueraDeEllosYLasPestañasSiguenAlArbol()
        Dim panel = PanelHabilitado(LIBRO_CON_GRUPOS)
        ' Dropping on a group node appends the sheet to the end of that group's row.
        Soltar(Nodo(panel, "Hoja4"), Nodo(panel, "Compras"))
        Assert.Equal({"Compras", "De proveedores", "Hoja3", "Hoja4"}, Fila(2))
        ' Dropping on a sheet of another group inserts the dragged sheet before it and removes it
        ' from its former row. The tabs are then re-sorted: configuration sheet, groups, loose
        ' sheets.
        Soltar(Nodo(panel, "Hoja4"), Nodo(panel, "Hoja1"))
        Assert.Equal({"Ventas", Nothing, "Hoja4", "Hoja1", "Hoja2"}, Fila(1))
        Assert.Equal({"Compras", "De proveedores", "Hoja3"}, Fila(2))
        Assert.Equal({"___ConfigTree", "Hoja4", "Hoja1", "Hoja2", "Hoja3", "Hoja5"}, Pestañas())

        ' Dropping a grouped Hoja2 on the loose Hoja5 takes it out of Ventas and puts its tab just
        ' before Hoja5.
        Soltar(Nodo(panel, "Hoja2"), Nodo(panel, "Hoja5"))
        Assert.Equal({"___ConfigTree", "Hoja4", "Hoja1", "Hoja3", "Hoja2", "Hoja5"}, Pestañas())
        ' A drop on the root node, or on the empty space below the last node, makes the sheet
        ' loose.
        Soltar(Nodo(panel, "Hoja1"), panel.TreeView1.Nodes(0))
        Soltar(Nodo(panel, "Hoja3"), Nothing)
        Assert.Equal({"Ventas", Nothing, "Hoja4"}, Fila(1))
        Assert.Equal({"Compras", "De proveedores"}, Fila(2))
        ' Loose sheets keep their existing tab order. After Hoja1 is freed, the order is Hoja4 |
        ' Hoja3 | Hoja1, Hoja2, Hoja5. Freeing Hoja3 then yields Hoja4 | Hoja3, Hoja1, Hoja2,
        ' Hoja5.
        Assert.Equal({"___ConfigTree", "Hoja4", "Hoja3", "Hoja1", "Hoja2", "Hoja5"}, Pestañas())
        Assert.Equal({"Ventas", "Compras", "Hoja3", "Hoja1", "Hoja2", "Hoja5"}, Textos(panel.TreeView1.Nodes(0).Nodes))

        ' Dos grupos con el mismo nombre: la hoja va al primero y el otro queda como estaba.
        panel = PanelHabilitado("[Hoja1]" & vbLf & "[Hoja2]" & vbLf & "[___ConfigTree] muyoculta" & vbLf & "A1=Ventas" & vbLf &
                                "A2=Ventas" & vbLf & "B2=Otro" & vbLf & "C2=Hoja1" & vbLf)
        ' Both rows are named Ventas. Only row 1 gains Hoja2, and row 2 is left untouched.
        Soltar(Nodo(panel, "Hoja2"), panel.TreeView1.Nodes(0).Nodes(0))
        Assert.Equal({"Ventas", Nothing, "Hoja2"}, Fila(1))
        Assert.Equal({"Ventas", "Otro", "Hoja1"}, Fila(2))
    End Sub

    <Fact>
    Public Sub RenombrarHojasAgrupadasYSueltasConLasReglasDeExcel()
        Dim panel = PanelHabilitado(LIBRO_CON_GRUPOS)
        ' The answers, in order, are: Enero for Hoja1; Notas for Hoja4; 32 characters; OK on the
        ' length error; Ene/Feb, which Excel refuses because of the slash; OK on the failure
        ' message. So Mensajes(3) and Mensajes(5) are the two error boxes.
        Dim respuestas As New Respondedor(Escribir("Enero"), Escribir("Notas"), Escribir(New String("x"c, 32)), Pulsar(DialogResult.OK),
                                          Escribir("Ene/Feb"), Pulsar(DialogResult.OK))
        Using respuestas
            ElegirEnMenu(Nodo(panel, "Hoja1"), panel.ItemRenombrarHoja)
            ElegirEnMenu(Nodo(panel, "Hoja4"), panel.ItemRenombrarHojaSuelta)
            ElegirEnMenu(Nodo(panel, "Enero"), panel.ItemRenombrarHoja)
            ElegirEnMenu(Nodo(panel, "Enero"), panel.ItemRenombrarHoja)
        End Using
        Assert.Equal({"Ventas", Nothing, "Enero", "Hoja2"}, Fila(1))
        ' Renaming does not re-sort the tabs, so ___ConfigTree stays last, where the file put it.
        Assert.Equal({"Enero", "Hoja2", "Hoja3", "Notas", "Hoja5", "___ConfigTree"}, Pestañas())
        Assert.Equal("El nombre de la hoja no puede superar los 31 caracteres.", respuestas.Mensajes(3))
        Assert.StartsWith("No se pudo renombrar la hoja.", respuestas.Mensajes(5))
        Assert.Equal({"Enero", "Hoja2"}, Textos(Nodo(panel, "Ventas").Nodes))
    End Sub

    <Fact>
    Public Sub DuplicarUnaHojaLaCopiaJuntoALaOriginalEnSuGrupoYEnLasPestañas()
        Dim panel = PanelHabilitado(LIBRO_CON_GRUPOS)
        ElegirEnMenu(Nodo(panel, "Hoja1"), panel.ItemDuplicarHoja)
        Procesar()
        ' The copy gets Excel's " (2)" name and is inserted right after the original, both in the
        ' group row and in the tree.
        Assert.Equal({"Ventas", Nothing, "Hoja1", "Hoja1 (2)", "Hoja2"}, Fila(1))
        Assert.Equal({"Hoja1", "Hoja1 (2)", "Hoja2"}, Textos(Nodo(panel, "Ventas").Nodes))

        ElegirEnMenu(Nodo(panel, "Hoja4"), panel.ItemDuplicarHojaSuelta)
        Procesar()
        ' The loose copy's tab follows Hoja4, and the tree selects the copy.
        Assert.Equal({"___ConfigTree", "Hoja1", "Hoja1 (2)", "Hoja2", "Hoja3", "Hoja4", "Hoja4 (2)", "Hoja5"}, Pestañas())
        Assert.Equal("Hoja4 (2)", panel.TreeView1.SelectedNode.Text)
    End Sub

    <Fact>
    Public Sub EliminarUnaHojaDesdeElPanelODesdeExcelLaQuitaDeSuGrupo()
        Dim panel = PanelHabilitado(LIBRO_CON_GRUPOS)
        Using New Respondedor(Pulsar(DialogResult.Yes))
            ElegirEnMenu(Nodo(panel, "Hoja2"), panel.ItemEliminarHoja)
        End Using
        Procesar()
        Assert.DoesNotContain("Hoja2", Pestañas())
        Assert.Equal({"Ventas", Nothing, "Hoja1"}, Fila(1))
        ' After editing its row, the configuration sheet is still protected.
        Assert.Throws(Of COMException)(Sub() Config.Unprotect("otra"))

        CType(Libro.Sheets("Hoja3"), Excel.Worksheet).Activate()
        VentanaActiva(anfitrion).ItemEliminarHoja.PerformClick()
        Procesar()
        Assert.Equal({"Compras", "De proveedores"}, Fila(2))
        Assert.Equal({"Ventas", "Compras", "Hoja4", "Hoja5"}, Textos(panel.TreeView1.Nodes(0).Nodes))

        ' The only visible sheet cannot be deleted. The Respondedor has no answers, so it cancels
        ' the refusal message, which is still recorded.
        Dim ultima = PanelHabilitado("[Sola]" & vbLf & "[Oculta] oculta" & vbLf)
        Dim respuestas As New Respondedor()
        Using respuestas
            ElegirEnMenu(Nodo(ultima, "Sola"), ultima.ItemEliminarHojaSuelta)
        End Using
        Assert.StartsWith("No se puede eliminar la hoja porque", respuestas.Mensajes(0))
        Assert.Contains("Sola", Pestañas())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        anfitrion.Dispose()
        ' This resets the flag set by PanelHabilitado, so the next test starts with the controls
        ' disabled.
        Funciones.CtrlActivados = False
    End Sub
End Class

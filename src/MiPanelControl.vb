Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Diagnostics
Imports System.Threading.Tasks
Imports System.Windows.Forms ' Necesario para Control.Invoke y . .   BeginInvoke()

''' <summary>
''' Task pane control that shows the workbook's sheets as a tree: a root, group nodes named GRUPO_
''' plus a row number, and sheet nodes named HOJA whose Tag holds the sheet name. The data lives in
''' the ___ConfigTree sheet of libroActual.
''' </summary>
Public Class MiPanelControl

    ' Referencia al libro de Excel que estamos usando
    Private libroActual As Excel.Workbook
    ''' <summary>
    ''' Every lookup of the config sheet goes by this name. Each row holds the group name in column
    ''' A, the description in B, and sheet names from C rightwards with no gaps. Every reader stops
    ''' at the first empty cell.
    ''' </summary>
    Private Const NOMBRE_HOJA_CONFIG As String = "___ConfigTree"
    ''' <summary>
    ''' Password passed to every Protect and Unprotect of the config sheet. A workbook protected
    ''' with one value cannot be unprotected with another.
    ''' </summary>
    Private Const CLAVE_HOJA_CONFIG As String = "%~?qeC.c?jWJT5H}"


    ''' <summary>
    ''' Libera un objeto de COM para evitar fugas de memoria.
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Private Sub ReleaseObject(obj As Object)
        Try
            ' ReleaseComObject throws for objects that are not COM objects; the error is
            ' swallowed.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
        Catch
            ' Manejar cualquier error que pueda ocurrir al liberar el objeto
        End Try
    End Sub


    ' Variable de instancia para evitar el look paralelo con doble clic en Treeview
    Private arrastrandoNodo As Boolean = False

    Private Sub MiPanelControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddHandler SplitContainer1.Panel1.Paint, AddressOf Panel_Paint
        AddHandler SplitContainer1.Panel2.Paint, AddressOf Panel_Paint

        BtnTransferirLic.Visible = False

        ' Activar is shown for "2", with DiasREstantes as its text, and for "-1". The transfer
        ' button is shown only for "3" with a connection.
        If Funciones.VersionEntregaAPP = "2" Then
            BtnActivar.Text = Funciones.DiasREstantes
            BtnActivar.Visible = True
        ElseIf Funciones.VersionEntregaAPP = "-1" Then
            BtnActivar.Visible = True
        End If

        If Funciones.DiasREstantes <= 1 Then
            BtnActivar.BackColor = Color.Red
            BtnActivar.ForeColor = Color.Yellow
        End If

        If Funciones.VersionEntregaAPP = "3" And Funciones.ConexionInternet Then
            BtnTransferirLic.Visible = True
        End If

        ' Every editing entry point follows CtrlActivados. BtnActivar_Click sets the same list and
        ' has to be kept in step.
        BtnCrearGrupo.Enabled = Funciones.CtrlActivados
        MenuRaiz.Enabled = Funciones.CtrlActivados
        MenuCarpetas.Enabled = Funciones.CtrlActivados
        MenuHojas.Enabled = Funciones.CtrlActivados
        MenuHojasSueltas.Enabled = Funciones.CtrlActivados
        TreeView1.AllowDrop = Funciones.CtrlActivados
    End Sub


    Private ColorLetraDefTreeview As Color = SystemColors.WindowText
    Private Sub Panel_Paint(sender As Object, e As PaintEventArgs)

        ' For a theme name not listed below, colorFondo stays Color.Empty and the text colour
        ' keeps its last value. Theme names are compared as exact strings.
        Dim colorFondo As Color
        Dim tema As String = Funciones.ObtenerTemaOffice()

        If tema = "Gris Oscuro" Then
            colorFondo = Color.FromArgb(102, 102, 102)
            ControlPaint.DrawBorder(e.Graphics, CType(sender, Control).ClientRectangle, Color.FromArgb(138, 138, 138), ButtonBorderStyle.Solid)
            ' DrawNode paints unselected, uncoloured nodes with ColorLetraDefTreeview.
            ColorLetraDefTreeview = Color.White
            TreeView1.ForeColor = ColorLetraDefTreeview
        ElseIf tema = "Negro" Or tema = "Configuración del Sistema (Negro)" Then
            colorFondo = Color.FromArgb(41, 41, 41)
            ControlPaint.DrawBorder(e.Graphics, CType(sender, Control).ClientRectangle, Color.FromArgb(87, 87, 87), ButtonBorderStyle.Solid)
            ColorLetraDefTreeview = Color.White
            TreeView1.ForeColor = ColorLetraDefTreeview
        ElseIf tema = "Multicolor" Then
            colorFondo = Color.FromArgb(240, 240, 240)
            ControlPaint.DrawBorder(e.Graphics, CType(sender, Control).ClientRectangle, Color.FromArgb(212, 212, 212), ButtonBorderStyle.Solid)
            ColorLetraDefTreeview = SystemColors.WindowText
            TreeView1.ForeColor = ColorLetraDefTreeview
        ElseIf tema = "Blanco" Or tema = "Configuración del Sistema (Blanco)" Then
            colorFondo = Color.FromArgb(255, 255, 255)
            ControlPaint.DrawBorder(e.Graphics, CType(sender, Control).ClientRectangle, Color.FromArgb(232, 232, 232), ButtonBorderStyle.Solid)
            ColorLetraDefTreeview = SystemColors.WindowText
            TreeView1.ForeColor = ColorLetraDefTreeview
        End If

        TreeView1.BackColor = colorFondo
        TreeView1.LineColor = Color.DarkGray
        SplitContainer1.Panel1.BackColor = colorFondo

    End Sub

    ''' <summary>
    ''' Recibe el libro activo del Ribbon (Fichero1) y lo almacena.
    ''' </summary>
    ''' <param name="xlWorkbook"></param>
    ''' <remarks></remarks>
    Public Sub ActualizarDatos(xlWorkbook As Excel.Workbook)
        libroActual = xlWorkbook
        If libroActual IsNot Nothing Then
            Try
                Dim hojaActiva As Excel.Worksheet = libroActual.ActiveSheet

                ' ActiveSheet may be a chart. Assigning it to a Worksheet then throws, and the
                ' Catch loads the tree with nothing selected.
                Dim nombreHojaActiva As String = If(hojaActiva?.Name, "")

                CargarHojasEnArbol(nombreHojaActiva)
            Catch
                ' Si falla al obtener la hoja activa, carga todo sin seleccion
                CargarHojasEnArbol()
            End Try
        Else
            TreeView1.Nodes.Clear()
            MessageBox.Show("No hay ningún libro abierto.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub


    ''' <summary>
    ''' Lista todas las hojas de cálculo dentro del libro y las muestra en el TreeView.
    ''' </summary>
    Public Sub CargarHojasEnArbol(Optional ByVal nombreHojaASeleccionar As String = "")

        ' 1-Recordar carpetas expandidas

        Dim CarpExpan As New List(Of String)

        Dim RaizOld As TreeNode
        Dim Carpetas As TreeNode

        If TreeView1.Nodes.Count > 0 Then

            RaizOld = TreeView1.Nodes(0)
            For Each Carpetas In RaizOld.Nodes
                If Carpetas.Name.StartsWith("GRUPO_") AndAlso Carpetas.IsExpanded Then
                    ' Keyed by lower-case text rather than node Name, because the row-based Name
                    ' may differ after a reload. Two groups with the same text both reopen
                    ' expanded.
                    CarpExpan.Add(Carpetas.Text.ToLower)
                End If
            Next
        End If



        ' Usamos BeginUpdate para que el TreeView se cargue de golpe sin parpadeos
        TreeView1.BeginUpdate()
        TreeView1.Nodes.Clear()

        Try
            ' Exit Try still runs Finally, so EndUpdate is always called and the tree is left
            ' empty.
            If libroActual Is Nothing Then Exit Try

            ' ==========================================================
            ' 2. CONSTRUCCIÓN DE LA ESTRUCTURA DE GRUPOS
            ' ==========================================================

            ' a) Creamos la Rama Raíz general en el árbol
            Dim nodoRaiz As New TreeNode("Hojas y grupos de hojas", 0, 0)
            nodoRaiz.Tag = "RaizGruposHojas"
            TreeView1.Nodes.Add(nodoRaiz)

            ' Lista para controlar hojas que ya pertenecen a algún grupo (para que no se dupliquen en la raíz)
            Dim hojasAsignadas As New List(Of String)

            ' b) Leemos la "Hoja Espía" (que llamé ___ConfigTree) para extraer los grupos y sus hojas
            Dim hojaConfig As Excel.Worksheet = Nothing
            Try
                hojaConfig = libroActual.Sheets(NOMBRE_HOJA_CONFIG)
            Catch
                ' Si la hoja no existe aún en el libro, se ignora el error
            End Try

            Dim nodoASeleccionar As TreeNode = Nothing

            If hojaConfig IsNot Nothing Then
                ' End(xlUp) from the last row gives the last filled row of column A, or 1 when the
                ' column is empty. An empty row 1 is then skipped by the empty-name check.
                Dim ultimaFila As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

                ' Recorremos la hoja espía FILA por FILA (Empezamos desde la fila 1 para leer todos los grupos)
                For fila As Integer = 1 To ultimaFila
                    Dim nombreGrupo As String = CStr(hojaConfig.Cells(fila, 1).Value)

                    If Not String.IsNullOrEmpty(nombreGrupo) Then
                        ' RECUPERAMOS LA DESCRIPCIÓN SILENCIOSAMENTE desde la Columna B (2)
                        ' Protección anti-errores: si la celda está vacía o nula, guardamos una cadena vacía
                        Dim descripcionGrupo As String = CStr(hojaConfig.Cells(fila, 2).Value)
                        If descripcionGrupo Is Nothing Then descripcionGrupo = ""

                        ' Creamos y añadimos el nodo del grupo (Carpeta visual)
                        Dim nodoGrupo As New TreeNode(nombreGrupo, 2, 2)
                        ' The ID is the row number, so it changes whenever rows are rewritten or
                        ' deleted. Other code only tests the GRUPO_ prefix, and expanded state is
                        ' remembered by text for the same reason.
                        nodoGrupo.Name = "GRUPO_" & fila.ToString() ' ID único
                        nodoGrupo.Tag = descripcionGrupo            ' ¡Aquí viaja oculta la descripción!
                        nodoRaiz.Nodes.Add(nodoGrupo)

                        ' Leemos las hojas asignadas a esta fila, partiendo desde la Columna C (3)
                        Dim columnaHoja As Integer = 3
                        Dim nombreHoja As String = CStr(hojaConfig.Cells(fila, columnaHoja).Value)

                        ' Matriz de colores de cada hoja del grupo
                        Dim ListaDeColores As New List(Of Object)

                        ' Matriz para evitar al grupo hojas duplicadas
                        Dim hojasProcesadas As New List(Of String)

                        ' Seguimos recorriendo hacia la derecha mientras haya nombres de hojas
                        Do While Not String.IsNullOrEmpty(nombreHoja)

                            ' Si ya está en el grupo, rompemos el bucle y nos salimos definitivamente
                            If hojasProcesadas.Contains(nombreHoja.ToLower) Then
                                ' A repeated name ends the whole row. Later names in that row are
                                ' not shown in the group and, unless another row lists them,
                                ' appear as loose sheets.
                                Exit Do
                            End If

                            ' Verificamos si esa hoja de "área de trabajo" realmente aún existe físicamente en el Libro de Excel
                            If ExisteHojaFisica(nombreHoja) Then

                                ' Creamos el nodo de la hoja dentro del grupo
                                Dim nodoHoja As New TreeNode(nombreHoja, 3, 3)
                                nodoHoja.Tag = nombreHoja
                                nodoHoja.Name = "HOJA"
                                nodoGrupo.Nodes.Add(nodoHoja)

                                ' Registramos que esta hoja ya fue agregada a este grupo
                                hojasProcesadas.Add(nombreHoja.ToLower())

                                ' Obtenemos la referencia directa al objeto Hoja y guardamos su color
                                Dim hojaObjeto As Excel.Worksheet = libroActual.Sheets(nombreHoja)
                                ' Tab.Color is False for a tab with no colour, and an OLE colour
                                ' number otherwise.
                                ListaDeColores.Add(hojaObjeto.Tab.Color)

                                ' Memorizamos el nodo correspondiente a la hoja activa
                                If Not String.IsNullOrEmpty(nombreHojaASeleccionar) AndAlso nombreHoja.ToLower() = nombreHojaASeleccionar.ToLower() Then
                                    nodoASeleccionar = nodoHoja
                                End If

                                ' Marcamos en la lista de control que ya la retiramos de la raíz
                                If Not hojasAsignadas.Contains(nombreHoja.ToLower()) Then
                                    hojasAsignadas.Add(nombreHoja.ToLower())
                                End If

                            End If

                            ' Movemos el cursor a la celda de la derecha
                            columnaHoja += 1
                            nombreHoja = CStr(hojaConfig.Cells(fila, columnaHoja).Value)
                        Loop

                        If ListaDeColores.Count > 0 Then

                            Dim primerColor As Object = ListaDeColores(0)
                            Dim todasIguales As Boolean = True

                            For Each colorActual As Object In ListaDeColores
                                If Not colorActual.Equals(primerColor) Then
                                    todasIguales = False
                                    Exit For
                                End If
                            Next

                            ' Obtenemos el color final (solo si todas son iguales y tienen un valor válido)
                            Dim colorFinalGrupo As Color = Color.Empty

                            ' One shared colour colours the group. Mixed colours or no colour
                            ' leave Color.Empty, which DrawNode replaces with the theme text
                            ' colour. OLE order is 0x00BBGGRR: orange RGB(255,128,0) is 255 +
                            ' 128*256 = 33023.
                            If todasIguales AndAlso Not primerColor.Equals(False) Then
                                ' Excel guarda el color en formato OLE (Long)
                                Dim oleColor As Integer = Convert.ToInt32(primerColor)

                                ' Convertimos el OLE a un objeto Color nativo de .NET
                                colorFinalGrupo = ColorTranslator.FromOle(oleColor)
                            End If

                            ' Evitamos reescribir la propiedad del nodo si el color que encontramos es exactamente
                            ' el mismo que ya tiene asignado actualmente
                            If nodoGrupo.ForeColor <> colorFinalGrupo Then
                                nodoGrupo.ForeColor = colorFinalGrupo
                            End If
                        End If

                    End If
                Next
            End If

            ' ==========================================================
            ' 3. HOJAS SUELTAS (Las que no están grupadas en ninguna carpeta)
            ' ==========================================================
            For Each hoja As Excel.Worksheet In libroActual.Worksheets
                ' Omitimos la hoja espía, las hojas ocultas y las hojas que ya grupamos arriba
                If hoja.Name <> NOMBRE_HOJA_CONFIG And hoja.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                    If Not hojasAsignadas.Contains(hoja.Name.ToLower()) Then
                        Dim nodoHojaSuelta As New TreeNode(hoja.Name, 3, 3)
                        nodoHojaSuelta.Tag = hoja.Name
                        nodoHojaSuelta.Name = "HOJA"
                        nodoRaiz.Nodes.Add(nodoHojaSuelta)

                        ' Buscamos si esta hoja suelta es la que está activa en Excel
                        If Not String.IsNullOrEmpty(nombreHojaASeleccionar) AndAlso hoja.Name.ToLower() = nombreHojaASeleccionar.ToLower() Then
                            nodoASeleccionar = nodoHojaSuelta
                        End If
                    End If
                End If
            Next

            ' Desplegamos el nodo raíz automáticamente
            nodoRaiz.Expand()


            For Each Carpetas In nodoRaiz.Nodes
                If Carpetas.Name.StartsWith("GRUPO_") Then
                    If CarpExpan.Contains(Carpetas.Text.ToLower) Then
                        Carpetas.Expand()
                        Carpetas.ImageIndex = 1
                        Carpetas.SelectedImageIndex = 1
                    Else
                        Carpetas.ImageIndex = 2
                        Carpetas.SelectedImageIndex = 2
                    End If
                End If
            Next


            ' --- GARANTIZAR LA SELECCIÓN VISUAL EN EL ÁRBOL ---
            If nodoASeleccionar IsNot Nothing Then
                ' Desplegamos la rama completa hacia arriba para que sea visible (aunque sea una carpeta colapsada)
                Dim nodoActual As TreeNode = nodoASeleccionar.Parent
                While nodoActual IsNot Nothing
                    nodoActual.Expand()
                    nodoActual = nodoActual.Parent
                End While

                ' Seleccionamos el nodo en el TreeView
                ' Gracias a AfterSelect, esto disparará automáticamente ActualizarEtiquetaDescripcion()
                TreeView1.SelectedNode = nodoASeleccionar

                ' Hacemos que la vista de la barra de desplazamiento se mueva para que se vea el nodo pintado
                nodoASeleccionar.EnsureVisible()

                ' Called directly as well, so the label is set whether or not AfterSelect fires.
                ActualizarEtiquetaDescripcion(nodoASeleccionar)

            End If
            ' --------------------------------------------------------------------------

        Catch ex As Exception
            Debug.WriteLine("Error al cargar árbol: " & ex.Message)
        Finally
            TreeView1.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Devuelve el libro de Excel al que este control está asociado.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtenerLibroAsignado() As Excel.Workbook
        Return libroActual
    End Function


    ' ==========================================================
    ' LÓGICA PRINCIPAL DE CLICS E INTERACCIÓN DEL ÁRBOL
    ' ==========================================================

    ' Centraliza todos los clics en el árbol

    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        ' The drag guard applies only while the controls are activated.
        If Funciones.CtrlActivados = True Then
            '' ' SI ESTÁ ARRASTRANDO, CANCELAMOS EL EVENTO DE CLIC DE INMEDIATO
            If arrastrandoNodo Then Return
        End If


        ' DERECHO
        If e.Button = MouseButtons.Right Then
            ' Right-click also selects the node, because every menu handler acts on SelectedNode.
            TreeView1.SelectedNode = e.Node

            If e.Node IsNot Nothing AndAlso e.Node.Name.StartsWith("GRUPO_") Then
                '' ' Clic derecho en un GRUPO (Carpeta)
                TreeView1.ContextMenuStrip = MenuCarpetas
                MenuCarpetas.Show(TreeView1, e.Location)

            ElseIf e.Node.Name.StartsWith("HOJA") Then
                '' ' Clic derecho en una HOJA
                If e.Node.Parent IsNot Nothing AndAlso e.Node.Parent.Name.StartsWith("GRUPO_") Then
                    TreeView1.ContextMenuStrip = MenuHojas
                    MenuHojas.Show(TreeView1, e.Location)
                Else
                    TreeView1.ContextMenuStrip = MenuHojasSueltas
                    MenuHojasSueltas.Show(TreeView1, e.Location)
                End If

            ElseIf e.Node.Parent Is Nothing Then
                '' ' Clic derecho en la raíz general
                TreeView1.ContextMenuStrip = MenuRaiz
                MenuRaiz.Show(TreeView1, e.Location)
            Else
                TreeView1.ContextMenuStrip = Nothing
            End If


        ElseIf e.Button = MouseButtons.Left Then
            ' --- LÓGICA DE CLIC IZQUIERDO (ACTIVAR) ---
            If e.Node IsNot Nothing AndAlso e.Node.Name = "HOJA" Then
                Try
                    Dim nombreHoja As String = e.Node.Tag.ToString()
                    ' Verificamos que el libro exista y la hoja exista físicamente
                    If libroActual IsNot Nothing AndAlso ExisteHojaFisica(nombreHoja) Then
                        Dim hojaTarget As Excel.Worksheet = libroActual.Sheets(nombreHoja)

                        ' Desactivamos temporalmente la recarga de hojas al activar desde el panel
                        Funciones.RecargarHojasOnClic = False

                        ' Disparamos la activación nativa
                        hojaTarget.Activate()

                        ' Reactivamos para que el programa siga siendo dinámico
                        Funciones.RecargarHojasOnClic = True
                    End If
                Catch ex As Exception
                    Funciones.RecargarHojasOnClic = True
                    Debug.WriteLine("Error al activar hoja por clic: " & ex.Message)
                End Try
            End If
        End If
    End Sub

    Private Sub TreeView1_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterExpand
        If e.Node IsNot Nothing AndAlso e.Node.Name.StartsWith("GRUPO_") Then
            ' Index 1 is folder-open and 2 is folder-close in ImageList1. The loader picks the
            ' same icons when it restores expanded state.
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        End If
    End Sub

    Private Sub TreeView1_AfterCollapse(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCollapse
        If e.Node IsNot Nothing AndAlso e.Node.Name.StartsWith("GRUPO_") Then
            e.Node.ImageIndex = 2
            e.Node.SelectedImageIndex = 2
        End If
    End Sub

    Private Sub BtnCrearGrupo_Click(sender As Object, e As EventArgs) Handles BtnCrearGrupo.Click
        If libroActual Is Nothing Then
            MessageBox.Show("No hay ningún libro activo para crear el grupo.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim nombreNuevoGrupo As String = InputBox("Ingrese el nombre del nuevo grupo de hojas:", "Crear Grupo")

        If String.IsNullOrWhiteSpace(nombreNuevoGrupo) Then Exit Sub

        Try
            Dim hojaConfig As Excel.Worksheet = ObtenerOCrearHojaOculta(libroActual)
            ' Buscamos la siguiente fila vacía en la columna A para escribir el nuevo nombre de grupo
            Dim primeraFilaLibre As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row
            Dim nuevaFila As Integer

            ' End(xlUp) returns 1 both for an empty column and for one filled only in A1; checking
            ' A1 tells them apart. An empty column gives row 1; with only A1 filled the new group
            ' goes to row 2.
            If primeraFilaLibre = 1 AndAlso hojaConfig.Cells(1, 1).Value Is Nothing Then
                nuevaFila = 1
            Else
                nuevaFila = primeraFilaLibre + 1
            End If

            ' LO AGREGAMOS FORZANDO QUE SEA TEXTO USANDO UNA COMILLA SIMPLE
            ' Esto no lo verás en el TreeView 1 pero evitará que Excel corrompa nombres
            hojaConfig.Cells(nuevaFila, 1).Value = "'" & nombreNuevoGrupo.Trim()

            ' Refrescamos el Árbol para que el nuevo grupo aparezca allí
            CargarHojasEnArbol()

        Catch ex As Exception
            MessageBox.Show("Error al guardar el nuevo grupo: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub



    ''' <summary>
    ''' Se asume que la hoja está oculta y protegida para evitar cambios indeseados en ella
    ''' Pero sólo es para usuarios normales, los que conozcan Excel y Visual Basic
    ''' pueden cambiarla para hacerla visible o quitarle la protección, el programa
    ''' por tanto debe validarla en su proceso
    ''' </summary>
    ''' <param name="Wb"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ObtenerOCrearHojaOculta(Wb As Excel.Workbook) As Excel.Worksheet
        Try
            Dim ExHojaEspia As Excel.Worksheet
            ExHojaEspia = CType(Wb.Sheets(NOMBRE_HOJA_CONFIG), Excel.Worksheet)
            ' UserInterfaceOnly is not stored with the workbook, so it is applied again on every
            ' fetch. It lets this code write cells while the sheet stays locked for the user.
            ExHojaEspia.Protect(CLAVE_HOJA_CONFIG, UserInterfaceOnly:=True, AllowFormattingCells:=False, AllowSorting:=False)
            Return ExHojaEspia

        Catch
            ' Si falla es porque la hoja no existe, entonces la creamos
            Dim ExHojaEspia As Excel.Worksheet
            ExHojaEspia = CType(Wb.Sheets.Add(), Excel.Worksheet)
            ExHojaEspia.Name = NOMBRE_HOJA_CONFIG
            ' xlSheetVeryHidden keeps the sheet out of Excel's Unhide dialog; only code can show
            ' it again.
            ExHojaEspia.Visible = Excel.XlSheetVisibility.xlSheetVeryHidden
            ExHojaEspia.Protect(CLAVE_HOJA_CONFIG, UserInterfaceOnly:=True, AllowFormattingCells:=False, AllowSorting:=False)
            Return ExHojaEspia
        End Try
    End Function


    ''' <summary>
    ''' Removes the sheet from the first group row that lists it and, when nombreGrupoDestino is not
    ''' empty, appends it to that group. An empty destination only ungroups the sheet. The tree is
    ''' then reloaded with the sheet selected.
    ''' </summary>
    Private Sub AsignarHojaAGrupoEnExcel(nombreHoja As String, nombreGrupoDestino As String)
        If libroActual Is Nothing Then Exit Sub

        Try
            Dim hojaConfig As Excel.Worksheet = ObtenerOCrearHojaOculta(libroActual)
            Dim ultimaFilaUsada As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row
            Dim hojaEncontrada As Boolean = False

            For fila As Integer = 1 To ultimaFilaUsada
                Dim columnaHojaReferencia As Integer = 3
                Dim rangoCelda As Excel.Range = CType(hojaConfig.Cells(fila, columnaHojaReferencia), Excel.Range)

                Dim buscandoHueco As Boolean = True
                Dim hojasGrupoActual As New List(Of String)
                Dim conteniaLaHoja As Boolean = False

                While buscandoHueco
                    Dim valorCelda As Object = rangoCelda.Value
                    If valorCelda Is Nothing Then
                        buscandoHueco = False
                    Else
                        Dim nombreHojaCelda As String = CStr(valorCelda)
                        If nombreHojaCelda.ToLower() <> nombreHoja.ToLower() Then
                            hojasGrupoActual.Add(nombreHojaCelda)
                        Else
                            conteniaLaHoja = True
                        End If
                        columnaHojaReferencia += 1
                        rangoCelda = CType(hojaConfig.Cells(fila, columnaHojaReferencia), Excel.Range)
                    End If
                End While

                If conteniaLaHoja Then
                    ' Limpiamos la fila desde la columna C en adelante hasta la última celda usada de la fila
                    Dim rangoABorrar As Excel.Range = hojaConfig.Range(hojaConfig.Cells(fila, 3), hojaConfig.Cells(fila, hojaConfig.Columns.Count).End(Excel.XlDirection.xlToLeft))
                    rangoABorrar.ClearContents()

                    ' Re-escribimos las celdas consecutivamente sin dejar huecos
                    For i As Integer = 0 To hojasGrupoActual.Count - 1
                        hojaConfig.Cells(fila, 3 + i).Value = hojasGrupoActual(i)
                    Next

                    hojaEncontrada = True
                    Exit For
                End If
            Next

            ' --- LÓGICA DE INSERCIÓN EN EL GRUPO DE DESTINO ---
            If Not String.IsNullOrEmpty(nombreGrupoDestino) Then
                Dim filaGrupoDestino As Integer = 0

                ' Buscamos en qué fila de la columna A vive el grupo de destino
                For i As Integer = 1 To ultimaFilaUsada
                    ' Match is exact and case-sensitive, and the first row wins. The search stops
                    ' at the last row counted before the removal.
                    If CStr(hojaConfig.Cells(i, 1).Value) = nombreGrupoDestino Then
                        filaGrupoDestino = i
                        Exit For
                    End If
                Next

                ' Si encontramos la carpeta de destino, buscamos el último hueco libre y empujamos la hoja ahí
                If filaGrupoDestino > 0 Then
                    Dim ultimaColumnaVacia As Integer = 3
                    ' Buscamos el primer hueco libre empezando en la Columna C (3)
                    While hojaConfig.Cells(filaGrupoDestino, ultimaColumnaVacia).Value IsNot Nothing
                        ultimaColumnaVacia += 1
                    End While

                    ' Escribimos la hoja al final de la serie consecutiva
                    hojaConfig.Cells(filaGrupoDestino, ultimaColumnaVacia).Value = nombreHoja
                End If
            End If

            CargarHojasEnArbol(nombreHoja)

        Catch ex As Exception
            MessageBox.Show("Error al reasignar la hoja de grupo: " & ex.Message, "Error")
        End Try
    End Sub

    Private Sub TreeView1_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles TreeView1.ItemDrag
        Dim nodo As TreeNode = CType(e.Item, TreeNode)

        ' Solo permitimos arrastrar nodos que sean hojas
        If nodo IsNot Nothing AndAlso nodo.Name = "HOJA" Then

            Try
                ' Activamos la bandera indicando que ha comenzado el arrastre
                arrastrandoNodo = True


                If libroActual IsNot Nothing Then
                    Dim nombreHoja As String = nodo.Tag.ToString()
                    If ExisteHojaFisica(nombreHoja) Then
                        Dim hojaObjetivo As Excel.Worksheet = libroActual.Sheets(nombreHoja)
                        ' Select(True) replaces the current sheet selection with the dragged
                        ' sheet.
                        hojaObjetivo.Select(True)
                    End If
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
            End Try

            ' Iniciamos el arrastre del nodo en el TreeView; cancelado o soltado fuera del árbol, ningún DragDrop libera la bandera
            If TreeView1.DoDragDrop(nodo, DragDropEffects.Move) = DragDropEffects.None Then arrastrandoNodo = False
        End If
    End Sub

    Private Sub TreeView1_DragEnter(sender As Object, e As DragEventArgs) Handles TreeView1.DragEnter
        ' Only TreeNode data is accepted, so drags from outside the tree are refused.
        If e.Data.GetDataPresent(GetType(TreeNode)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub TreeView1_DragDrop(sender As Object, e As DragEventArgs) Handles TreeView1.DragDrop
        Try
            ' 1. Obtenemos coordenadas del mouse y el nodo destino
            Dim puntoPantalla As Point = New Point(e.X, e.Y)
            Dim puntoCliente As Point = TreeView1.PointToClient(puntoPantalla)
            Dim nodoDestino As TreeNode = TreeView1.GetNodeAt(puntoCliente)

            ' 2. Obtenemos el nodo arrastrado
            Dim nodoArrastrado As TreeNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
            If nodoArrastrado Is Nothing Then Exit Sub

            Dim nombreHojaArrastrada As String = nodoArrastrado.Tag.ToString()


            ' ==========================================================
            ' FASE A: ACTUALIZACIÓN INMEDIATA DE DATOS
            ' ==========================================================
            ' Llamamos a las funciones síncronas del libro primero. Esto actualizará
            ' la hoja "___ConfigTree" de inmediato en la memoria del libro.

            If nodoDestino IsNot Nothing Then
                '  CASO: HAY UN NODO DESTINO
                If nodoDestino.Name = "HOJA" AndAlso nodoDestino IsNot nodoArrastrado Then
                    Dim nodoPadre As TreeNode = nodoDestino.Parent
                    Dim nombreHojaReferencia As String = nodoDestino.Tag.ToString()

                    ' A HOJA node always has a parent, either the root or a group, so nodoPadre is
                    ' not Nothing here.
                    If nodoPadre.Name.StartsWith("GRUPO_") Then
                        ' insertarAntes defaults to True, so the dragged sheet is placed before
                        ' the sheet it was dropped on.
                        MoverHojaDeGrupoEnExcel(nombreHojaArrastrada, nodoPadre.Text, nombreHojaReferencia)
                    Else
                        MoverHojaDeGrupoEnExcel(nombreHojaArrastrada, "", "")
                        ' Dropping onto a loose sheet ungroups the dragged sheet and puts its tab
                        ' directly before that sheet.
                        OrdenarPestañasAlSoltarEnHoja(nombreHojaArrastrada, nombreHojaReferencia)
                    End If

                ElseIf nodoDestino.Name.StartsWith("GRUPO_") Then
                    MoverHojaDeGrupoEnExcel(nombreHojaArrastrada, nodoDestino.Text, "")

                ElseIf nodoDestino.Parent Is Nothing Then
                    ' Encontró la raíz general ("Hojas y grupos de hojas")
                    MoverHojaDeGrupoEnExcel(nombreHojaArrastrada, "", "")
                End If
            Else
                ' CASO: SOLTADO EN ESPACIO VACÍO DEL PANEL (ZONA MUERTA)
                ' nodoDestino es Nothing porque se dejó caer debajo del último elemento visible
                MoverHojaDeGrupoEnExcel(nombreHojaArrastrada, "", "")
            End If

            ' --- REFUERZO CRÍTICO DE SINCRONIZACIÓN ---
            SincronizarOrdenDePestañasEnExcel("")

            ' ==========================================================
            ' FASE B: ACTUALIZACIÓN VISUAL DIFERIDA EN SEGUNDO PLANO
            ' ==========================================================
            ' Finalmente, inyectamos una tarea en segundo plano con un leve tiempo de cortesía
            ' para refrescar el árbol y devolver el foco a la hoja arrastrada.
            Task.Delay(50).ContinueWith(Sub()
                    ' ContinueWith runs on a pool thread, so the refresh is sent back to the
                    ' control's UI thread with BeginInvoke. The rebuild cannot start until this
                    ' handler has returned.
                    Me.BeginInvoke(Sub()
                            ' Liberamos la bandera de arrastre justo antes de redibujar el TreeView
                            arrastrandoNodo = False

                            ' Refrescar la estructura visual del árbol
                            CargarHojasEnArbol(nombreHojaArrastrada)

                            ' Devolver la activación directamente a la hoja de Excel
                            If libroActual IsNot Nothing AndAlso ExisteHojaFisica(nombreHojaArrastrada) Then
                                Dim hojaObjetivo As Excel.Worksheet = libroActual.Sheets(nombreHojaArrastrada)
                                hojaObjetivo.Activate()
                            End If
                        End Sub)
                End Sub)

        Catch ex As Exception
            Debug.WriteLine("Error en DragDrop unificado seguro: " & ex.Message)
            arrastrandoNodo = False
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole config sheet from memory with the sheet moved. The sheet is removed from
    ''' every group, then inserted into the destination before or after nombreHojaReferencia, or
    ''' appended. Errors only go to the debug output.
    ''' </summary>
    Private Sub MoverHojaDeGrupoEnExcel(nombreHoja As String, nombreGrupoDestino As String, Optional nombreHojaReferencia As String = "", Optional insertarAntes As Boolean = True)
        If libroActual Is Nothing Then Exit Sub

        Try
            Dim hojaConfig As Excel.Worksheet = ObtenerOCrearHojaOculta(libroActual)
            Dim ultimaFilaExcelInicial As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

            ' 1. Lista temporal en memoria, en el orden de las filas (dos grupos pueden llamarse igual). Clave: nombre de carpeta; Tupla Item1: descripción, Item2: hojas
            Dim listaGrupos As New List(Of KeyValuePair(Of String, Tuple(Of String, List(Of String))))

            ' 2. Leemos absolutamente todo lo que hay en la hoja de Excel incluyendo la descripción guardada en la columna B
            For fila As Integer = 1 To ultimaFilaExcelInicial
                Dim nombreGrupoCelda As String = CStr(hojaConfig.Cells(fila, 1).Value)
                If String.IsNullOrEmpty(nombreGrupoCelda) Then Continue For

                Dim descripcionVisual As String = CStr(hojaConfig.Cells(fila, 2).Value)
                If descripcionVisual Is Nothing Then descripcionVisual = ""

                ' Creamos una lista temporal de hojas para este grupo
                Dim hojasDelGrupo As New List(Of String)
                Dim columnaHoja As Integer = 3

                ' Leemos consecutivamente desde la columna C en adelante
                While hojaConfig.Cells(fila, columnaHoja).Value IsNot Nothing
                    Dim h As String = CStr(hojaConfig.Cells(fila, columnaHoja).Value)

                    ' Si NO es la hoja que queremos extraer ahora mismo
                    If h.ToLower() <> nombreHoja.ToLower() Then
                        hojasDelGrupo.Add(h)
                    End If
                    columnaHoja += 1
                End While
                ' Guardamos el grupo recuperado con sus hojas intactas
                listaGrupos.Add(New KeyValuePair(Of String, Tuple(Of String, List(Of String)))(nombreGrupoCelda, Tuple.Create(descripcionVisual, hojasDelGrupo)))
            Next

            ' Inyectamos la hoja movida en la estructura de memoria recién modificada (en el primer grupo con ese nombre)
            Dim grupoDestino = listaGrupos.Find(Function(g) g.Key = nombreGrupoDestino)
            If Not String.IsNullOrEmpty(nombreGrupoDestino) AndAlso grupoDestino.Key IsNot Nothing Then
                Dim hojasDelGrupoDestino As List(Of String) = grupoDestino.Value.Item2

                ' Si nos llega una hoja de referencia para ubicarla dentro del renglón
                If Not String.IsNullOrEmpty(nombreHojaReferencia) Then
                    Dim indiceReferencia As Integer = -1
                    For i As Integer = 0 To hojasDelGrupoDestino.Count - 1
                        If hojasDelGrupoDestino(i).ToLower() = nombreHojaReferencia.ToLower() Then
                            indiceReferencia = i
                            Exit For
                        End If
                    Next

                    ' If the reference is not found in the destination row, the sheet goes to the
                    ' end of that row.
                    If indiceReferencia <> -1 Then
                        If insertarAntes Then
                            hojasDelGrupoDestino.Insert(indiceReferencia, nombreHoja)
                        Else
                            hojasDelGrupoDestino.Insert(indiceReferencia + 1, nombreHoja)
                        End If
                    Else
                        hojasDelGrupoDestino.Add(nombreHoja)
                    End If
                Else
                    hojasDelGrupoDestino.Add(nombreHoja)
                End If
            End If

            ' 3. LIMPIAMOS LAS FILAS USADAS ANTES DE ESCRIBIR PARA QUITAR HUECOS O BASURA
            Dim rangoLimpieza As Excel.Range = hojaConfig.Range("A1", hojaConfig.Cells(hojaConfig.Rows.Count, hojaConfig.Columns.Count))
            ' Clearing the whole sheet and rewriting it from row 1 drops empty rows, rows with no
            ' name in column A and anything else on the sheet. It also renumbers every group, so
            ' GRUPO_ node names change on the next reload.
            rangoLimpieza.ClearContents()

            ' 4. ESCRIBIMOS TODA LA ESTRUCTURA PARTIENDO DE LA FILA 1 CON LA DESCRIPCIÓN INCLUIDA
            Dim filaRedibujo As Integer = 1
            For Each kvp As KeyValuePair(Of String, Tuple(Of String, List(Of String))) In listaGrupos

                ' A. Forzamos y escribimos el nombre del grupo como TEXTO en la Columna A
                hojaConfig.Cells(filaRedibujo, 1).Value = "'" & kvp.Key

                ' B. Escribimos el Item1 (Descripción) recuperado en la Columna B
                If Not String.IsNullOrEmpty(kvp.Value.Item1) Then
                    ' An empty description is written as an empty cell, which is how the loader
                    ' reads it back.
                    hojaConfig.Cells(filaRedibujo, 2).Value = kvp.Value.Item1
                Else
                    hojaConfig.Cells(filaRedibujo, 2).Value = Nothing
                End If

                ' C. Escribimos los nombres de las hojas del grupo (Item2)
                ' colocándolos de forma consecutiva a partir de la columna C
                Dim columnaRedibujo As Integer = 3
                For Each nombreHojaDelGrupo As String In kvp.Value.Item2
                    hojaConfig.Cells(filaRedibujo, columnaRedibujo).Value = nombreHojaDelGrupo
                    columnaRedibujo += 1
                Next

                filaRedibujo += 1
            Next

        Catch ex As Exception
            Debug.WriteLine("Error crítico en MoverHojaDeGrupoEnExcel con persistencia de descripción: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the tab only; the config sheet is not touched.
    ''' </summary>
    Private Sub OrdenarPestañasAlSoltarEnHoja(nombreHojaArrastrada As String, nombreHojaDestino As String)
        If libroActual Is Nothing Then Exit Sub

        Try
            ' Desactivamos actualizaciones para mantener el rendimiento constante
            libroActual.Application.ScreenUpdating = False
            libroActual.Application.DisplayAlerts = False

            ' Mover comandando a Excel directamente la pestaña
            If ExisteHojaFisica(nombreHojaArrastrada) AndAlso ExisteHojaFisica(nombreHojaDestino) Then
                Dim hojaArrastrada As Excel.Worksheet = libroActual.Sheets(nombreHojaArrastrada)
                Dim hojaDestino As Excel.Worksheet = libroActual.Sheets(nombreHojaDestino)

                ' Excel acepta mover una hoja específicamente antes (Before) de otra
                hojaArrastrada.Move(Before:=hojaDestino)
            End If

        Catch ex As Exception
            Debug.WriteLine("Error al ordenar pestañas por referencia: " & ex.Message)
        Finally
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Excel matches sheet names regardless of case. A chart sheet with this name fails the cast
    ''' and returns False.
    ''' </summary>
    Private Function ExisteHojaFisica(nombreHoja As String) As Boolean
        If libroActual Is Nothing Then Return False
        Try
            Dim hoja As Excel.Worksheet = CType(libroActual.Sheets(nombreHoja), Excel.Worksheet)
            Return hoja IsNot Nothing
        Catch
            Return False
        End Try
    End Function


    ' Borra el nombre de la hoja del área de trabajo dentro de ___ConfigTree
    Public Sub PurgarHojaEliminadaDeConfiguracion(nombreHojaBorrada As String)
        If libroActual Is Nothing Then Exit Sub

        ' Inicializamos la variable hoja de configuración fuera del Try
        Dim hojaConfig As Excel.Worksheet = Nothing

        Try
            Try
                hojaConfig = CType(libroActual.Sheets(NOMBRE_HOJA_CONFIG), Excel.Worksheet)
            Catch
                ' Si no existe la hoja de configuración, simplemente salimos de la subrutina de forma limpia
                Exit Sub
            End Try

            If hojaConfig IsNot Nothing Then
                ' Desactivamos actualizaciones temporalmente para velocidad y protección de hilos VSTO
                libroActual.Application.EnableEvents = False
                libroActual.Application.ScreenUpdating = False

                ' LIBERAMOS LA PROTECCIÓN PARA PODER MODIFICAR LAS CELDAS
                hojaConfig.Unprotect(CLAVE_HOJA_CONFIG)

                Dim ultimaFila As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row
                Dim rangoBorrado As Excel.Range = Nothing

                ' Recorremos toda la matriz buscando en qué celda vive la hoja borrada
                For fila As Integer = 1 To ultimaFila
                    Dim col As Integer = 3
                    While hojaConfig.Cells(fila, col).Value IsNot Nothing
                        Dim valorHoja As String = CStr(hojaConfig.Cells(fila, col).Value)
                        If valorHoja.ToLower() = nombreHojaBorrada.ToLower() Then
                            ' La capturamos y rompemos el loop para borrarla
                            rangoBorrado = CType(hojaConfig.Cells(fila, col), Excel.Range)
                            GoTo HojaEncontrada
                        End If
                        col += 1
                    End While
                    If rangoBorrado IsNot Nothing Then Exit For
                Next

HojaEncontrada:
                ' Desplazamos hacia la izquierda para no dejar huecos
                If rangoBorrado IsNot Nothing Then
                    ' Shifting left keeps the row contiguous for the readers. Only the first match
                    ' is removed, because the GoTo leaves both loops.
                    rangoBorrado.Delete(Excel.XlDeleteShiftDirection.xlShiftToLeft)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine("Error en la extirpación por celda: " & ex.Message)
        Finally
            ' Garantizamos que, esté lo que esté ocurriendo, la hoja vuelva a quedar protegida
            If libroActual IsNot Nothing AndAlso hojaConfig IsNot Nothing Then
                hojaConfig.Protect(CLAVE_HOJA_CONFIG, UserInterfaceOnly:=True, AllowFormattingCells:=False, AllowSorting:=False)

                ' Reactivamos actualizaciones
                libroActual.Application.EnableEvents = True
                libroActual.Application.ScreenUpdating = True
            End If
        End Try
    End Sub

    Private Sub ItemEliminar_Click(sender As Object, e As EventArgs) Handles ItemEliminar.Click
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse libroActual Is Nothing Then Exit Sub

        ' Pedimos confirmación al usuario porque es una acción destructiva de estructura
        Dim eleccion As DialogResult = MessageBox.Show("¿Está seguro de que desea eliminar el grupo '" & nodoSeleccionado.Text & "'? " & vbCrLf &
                                                       "Las hojas internas no se borrarán, quedarán fuera de las carpetas.",
                                                       "Confirmar eliminación",
                                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If eleccion = DialogResult.Yes Then
            Try
                Dim hojaConfig As Excel.Worksheet = ObtenerOCrearHojaOculta(libroActual)
                Dim ultimaFilaUsada As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row
                Dim nombreGrupoEliminar As String = nodoSeleccionado.Text

                For fila As Integer = 1 To ultimaFilaUsada
                    If CStr(hojaConfig.Cells(fila, 1).Value) = nombreGrupoEliminar Then
                        ' Borramos la fila completa del grupo de golpe
                        Dim filaAEliminar As Excel.Range = CType(hojaConfig.Rows(fila), Excel.Range)
                        filaAEliminar.Delete(Excel.XlDeleteShiftDirection.xlShiftUp) ' xlShiftUp sube las filas inferiores
                        Exit For
                    End If
                Next

                ' Recargamos el TreeView visual para reflejar que el grupo desapareció y las hojas quedaron sueltas
                CargarHojasEnArbol()

            Catch ex As Exception
                MessageBox.Show("Error al eliminar el grupo: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub


    Private Sub ItemRenombrar_Click(sender As Object, e As EventArgs) Handles ItemRenombrar.Click
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse libroActual Is Nothing Then Exit Sub

        Dim nombreAnterior As String = nodoSeleccionado.Text

        Dim nuevoNombre As String = InputBox("Ingrese el nuevo nombre para el grupo seleccionado:", "Renombrar Grupo", nombreAnterior)

        ' Validamos que el usuario no haya cancelado y que el nombre sea diferente
        If String.IsNullOrWhiteSpace(nuevoNombre) OrElse nuevoNombre.Trim() = nombreAnterior Then Exit Sub

        Try
            Dim hojaConfig As Excel.Worksheet = ObtenerOCrearHojaOculta(libroActual)
            Dim ultimaFilaUsada As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

            For fila As Integer = 1 To ultimaFilaUsada
                If CStr(hojaConfig.Cells(fila, 1).Value) = nombreAnterior Then
                    ' Inyectamos el texto nuevo con la comilla simple inicial
                    hojaConfig.Cells(fila, 1).Value = "'" & nuevoNombre.Trim()
                    Exit For
                End If
            Next

            ' Refrescamos la interfaz visual
            CargarHojasEnArbol()

        Catch ex As Exception
            MessageBox.Show("Error al renombrar el grupo: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Saca la hoja de su grupo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ItemSacarDeCarpeta_Click(sender As Object, e As EventArgs) Handles ItemSacarDeCarpeta.Click
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse libroActual Is Nothing Then Exit Sub

        Try
            Dim nombreHoja As String = nodoSeleccionado.Tag.ToString()
            ' An empty destination only removes the sheet from its group.
            AsignarHojaAGrupoEnExcel(nombreHoja, "")

        Catch ex As Exception
            MessageBox.Show("Error al sacar la hoja del grupo: " & ex.Message, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Asigna manualmente un grupo a la hoja
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ItemAsignarHojaAGrupo_Click(sender As Object, e As EventArgs) Handles ItemAsignarHojaAGrupo.Click

        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse nodoSeleccionado.Name <> "HOJA" Then
            MessageBox.Show("Por favor, seleccione una HOJA en el árbol primero.", "Atención")
            Exit Sub
        End If

        Dim gruposDisponibles As New List(Of String)
        ' Group names come from the tree, not from the config sheet, so they are as of the last
        ' reload.
        For Each nodo As TreeNode In TreeView1.Nodes(0).Nodes
            If nodo.Name.StartsWith("GRUPO_") Then
                gruposDisponibles.Add(nodo.Text)
            End If
        Next

        If gruposDisponibles.Count = 0 Then
            MessageBox.Show("No hay grupos creados todavía. Cree un grupo primero.", "Atención")
            Exit Sub
        End If

        Dim msgInfo As String = "Escriba el nombre del grupo al que desea asignar la hoja:" & vbCrLf &
                                String.Join(", ", gruposDisponibles)

        Dim grupoSeleccionado As String = InputBox(msgInfo, "Asignar Grupo", gruposDisponibles(0))

        ' Contains is exact and case-sensitive. Cancel returns an empty string, which shows no
        ' message.
        If gruposDisponibles.Contains(grupoSeleccionado) Then

            ' Asignamos la hoja al grupo en Excel y el TreeView se recarga al final
            AsignarHojaAGrupoEnExcel(nodoSeleccionado.Tag.ToString(), grupoSeleccionado)

        ElseIf Not String.IsNullOrEmpty(grupoSeleccionado) Then
            MessageBox.Show("El grupo ingresado no existe.", "Error")
        End If
    End Sub


    Private Sub RenombrarHoja()
        ' Mismos procedimientos para las hojas estén dentro o fuera de un grupo
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse nodoSeleccionado.Name <> "HOJA" OrElse libroActual Is Nothing Then Exit Sub

        Dim nombreActualHoja As String = nodoSeleccionado.Tag.ToString()

        Dim nuevoNombreHoja As String = InputBox("Ingrese el nuevo nombre para la hoja de Excel:", "Renombrar Hoja", nombreActualHoja)

        ' This comparison is case-sensitive, so a change of case alone goes through to Excel.
        If String.IsNullOrWhiteSpace(nuevoNombreHoja) OrElse nuevoNombreHoja.Trim() = nombreActualHoja Then Exit Sub

        nuevoNombreHoja = nuevoNombreHoja.Trim()
        ' Excel limits sheet names to 31 characters.
        If nuevoNombreHoja.Length > 31 Then
            MessageBox.Show("El nombre de la hoja no puede superar los 31 caracteres.", "Error de Excel", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Try
            ' 1 Renombramos la pestaña original de Excel
            Dim hojaFisica As Excel.Worksheet = CType(libroActual.Sheets(nombreActualHoja), Excel.Worksheet)
            ' The Excel sheet is renamed first, so if Excel rejects the name the Catch runs before
            ' the config is touched. Only the first occurrence in the config is updated.
            hojaFisica.Name = nuevoNombreHoja

            Dim hojaConfig As Excel.Worksheet = ObtenerOCrearHojaOculta(libroActual)
            Dim ultimaFila As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

            For fila As Integer = 1 To ultimaFila
                Dim columnaHoja As Integer = 3
                Dim rangoCelda As Excel.Range = CType(hojaConfig.Cells(fila, columnaHoja), Excel.Range)

                While rangoCelda.Value IsNot Nothing
                    If CStr(rangoCelda.Value).ToLower() = nombreActualHoja.ToLower() Then
                        ' Reemplazamos el nombre viejo con el nombre nuevo manteniéndolo en la misma columna y fila
                        rangoCelda.Value = nuevoNombreHoja
                        GoTo HojaEncontrada
                    End If
                    columnaHoja += 1
                    rangoCelda = CType(hojaConfig.Cells(fila, columnaHoja), Excel.Range)
                End While
            Next

HojaEncontrada:
            ' FORZAMOS EL REFRESCO INMEDIATO DE VISTA Y TAMAÑOS
            CargarHojasEnArbol(nuevoNombreHoja)

        Catch ex As Exception
            MessageBox.Show("No se pudo renombrar la hoja. Asegúrese de que el nombre no contenga caracteres prohibidos (\, /, ?, *, [, ]) y que no exista otra hoja con el mismo nombre." & vbCrLf & vbCrLf & "Error: " & ex.Message, "Error de Excel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ItemRenombrarHoja_Click(sender As Object, e As EventArgs) Handles ItemRenombrarHoja.Click
        RenombrarHoja()
    End Sub

    Private Sub ItemRenombrarHojaSuelta_Click(sender As Object, e As EventArgs) Handles ItemRenombrarHojaSuelta.Click
        RenombrarHoja()
    End Sub


    ' *********************************************************************************************
    '  ELIMINAR HOJAS DEL LIBRO (Se usa el mismo procedimiento para cuando está en un grupo o no)
    ' *********************************************************************************************

    Private Sub EliminarHojaDeLibro()
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode

        ' Nos aseguramos de seleccionar un nodo de tipo HOJA válido
        If nodoSeleccionado Is Nothing OrElse nodoSeleccionado.Name <> "HOJA" OrElse libroActual Is Nothing Then Exit Sub

        Dim nombreHoja As String = nodoSeleccionado.Tag.ToString()

        ' Verificamos que no sea la única hoja visible del libro para evitar dejar el archivo sin hojas
        Dim totalHojasVisibles As Integer = 0
        For Each sh As Excel.Worksheet In libroActual.Worksheets
            If sh.Visible = Excel.XlSheetVisibility.xlSheetVisible Then totalHojasVisibles += 1
        Next

        If totalHojasVisibles <= 1 Then
            MessageBox.Show("No se puede eliminar la hoja porque un libro de Excel debe contener al menos una hoja de cálculo visible.", "Error de Excel", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Pedimos la confirmación de seguridad con severidad alta (Exclamación) porque Excel NO PERMITE reversar esta acción
        Dim eleccion As DialogResult = MessageBox.Show("¿Está completamente seguro de que desea eliminar la hoja '" & nombreHoja & "'?" & vbCrLf &
                                                       "Esta acción borrará todos sus datos permanentemente y no se puede deshacer.",
                                                       "Confirmar eliminación de hoja",
                                                       MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

        If eleccion = DialogResult.Yes Then
            Try
                ' Silenciamos la pregunta nativa de Excel ("¿Desea eliminar permanentemente?") que ya hicimos
                libroActual.Application.DisplayAlerts = False

                ' Disparamos la orden de eliminación del objeto de Excel
                Dim hojaAEliminar As Excel.Worksheet = CType(libroActual.Sheets(nombreHoja), Excel.Worksheet)
                ' The config rows are not changed here; the loader skips names whose sheet no
                ' longer exists.
                hojaAEliminar.Delete()
            Catch ex As Exception
                MessageBox.Show("No se pudo eliminar la hoja seleccionada. Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Garantizamos la re-habilitación final de las alertas de Excel
                If libroActual IsNot Nothing Then
                    libroActual.Application.DisplayAlerts = True
                End If

            End Try
        End If
    End Sub

    Private Sub ItemEliminarHoja_Click(sender As Object, e As EventArgs) Handles ItemEliminarHoja.Click
        EliminarHojaDeLibro()
    End Sub

    Private Sub ItemEliminarHojaSuelta_Click(sender As Object, e As EventArgs) Handles ItemEliminarHojaSuelta.Click
        EliminarHojaDeLibro()
    End Sub

    ' *********************************************************************************************
    ' FIN DE ELIMINAR HOJAS DEL LIBRO (Se usa el mismo procedimiento para cuando está en un grupo o no)
    ' *********************************************************************************************

    ' *********************************************************************************************
    ' DUPLICAR HOJAS EN EL LIBRO (Se usa el mismo procedimiento para cuando está en un grupo o no)
    ' *********************************************************************************************

    Private Sub DuplicarHoja()
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode

        If nodoSeleccionado Is Nothing OrElse nodoSeleccionado.Name <> "HOJA" OrElse libroActual Is Nothing Then Exit Sub

        Dim nombreHoja As String = nodoSeleccionado.Tag.ToString()

        Try
            ' 1. Apagamos refrescos visuales pesados para mantener la velocidad
            libroActual.Application.ScreenUpdating = False
            libroActual.Application.DisplayAlerts = False

            Dim hojaOriginal As Excel.Worksheet = CType(libroActual.Sheets(nombreHoja), Excel.Worksheet)

            ' 2. DUPLICADO FÍSICO Y CAPTURA DE NOMBRE EXACTO
            ' Le pedimos a Excel que duplique e inserte el nuevo objeto justo a la derecha de la hoja original
            hojaOriginal.Copy(After:=hojaOriginal)

            ' Tras el comando Copy, Excel deja activa la hoja recién creada,
            ' así que la leemos directamente de la Hoja Activa del libro.
            Dim nuevaHoja As Excel.Worksheet = CType(libroActual.ActiveSheet, Excel.Worksheet)

            ' Guardamos el nombre con el que Excel registró oficialmente la copia
            Dim nombreFinalAutogenerado As String = nuevaHoja.Name

            ' 3. PERSISTENCIA ORDENADA EN LA HOJA ESPÍA
            ' Determinamos el grupo visual del padre (si lo tiene)
            Dim nombrePadreGrupo As String = ""
            If nodoSeleccionado.Parent IsNot Nothing AndAlso nodoSeleccionado.Parent.Name.StartsWith("GRUPO_") Then
                nombrePadreGrupo = nodoSeleccionado.Parent.Text
            End If

            ' Copies of loose sheets need no config entry. The tab sync keeps them right after the
            ' original, because loose sheets keep their relative tab order.
            If Not String.IsNullOrEmpty(nombrePadreGrupo) Then
                Dim hojaConfig As Excel.Worksheet = ObtenerOCrearHojaOculta(libroActual)
                Dim ultimaFila As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

                For fila As Integer = 1 To ultimaFila
                    If CStr(hojaConfig.Cells(fila, 1).Value) = nombrePadreGrupo Then
                        ' Recolectamos las hojas actuales de ese grupo
                        Dim hojasActuales As New List(Of String)
                        Dim col As Integer = 3
                        While hojaConfig.Cells(fila, col).Value IsNot Nothing
                            hojasActuales.Add(CStr(hojaConfig.Cells(fila, col).Value))
                            col += 1
                        End While

                        ' Buscamos dónde estaba la hoja original para meter la copia a su lado en la lista virtual
                        Dim pos As Integer = -1
                        For i As Integer = 0 To hojasActuales.Count - 1
                            If hojasActuales(i).ToLower() = nombreHoja.ToLower() Then
                                pos = i
                                Exit For
                            End If
                        Next

                        ' Insertamos usando estrictamente el nombre asignado por Excel
                        If pos <> -1 Then
                            hojasActuales.Insert(pos + 1, nombreFinalAutogenerado)
                        Else
                            hojasActuales.Add(nombreFinalAutogenerado)
                        End If

                        ' Limpiamos solo las celdas de hojas de esta fila
                        Dim ultimoColRef As Integer = hojaConfig.Cells(fila, hojaConfig.Columns.Count).End(Excel.XlDirection.xlToLeft).Column
                        ' With no sheet names in the row, End(xlToLeft) can stop in column A or B.
                        ' The floor of 3 keeps the group name and description out of the cleared
                        ' range.
                        If ultimoColRef < 3 Then ultimoColRef = 3
                        Dim rangoBorre As Excel.Range = hojaConfig.Range(hojaConfig.Cells(fila, 3), hojaConfig.Cells(fila, ultimoColRef))
                        rangoBorre.ClearContents()

                        ' Inyectamos los nombres actualizados y en el orden exacto
                        col = 3
                        For Each n As String In hojasActuales
                            hojaConfig.Cells(fila, col).Value = n
                            col += 1
                        Next
                        Exit For
                    End If
                Next
            End If

            ' 4. Reordenamos las pestañas y forzamos el pintado del Árbol de forma asíncrona
            ' para evitar bloqueos involuntarios a Excel
            SincronizarOrdenDePestañasEnExcel()
            Task.Delay(50).ContinueWith(Sub()
                                            Me.BeginInvoke(Sub()
                                                               CargarHojasEnArbol(nombreFinalAutogenerado)
                                                               If libroActual IsNot Nothing AndAlso ExisteHojaFisica(nombreFinalAutogenerado) Then
                                                                   Dim hojaCopiada As Excel.Worksheet = libroActual.Sheets(nombreFinalAutogenerado)
                                                                   hojaCopiada.Activate()
                                                               End If
                                                           End Sub)
                                        End Sub)

        Catch ex As Exception
            MessageBox.Show("No se pudo duplicar la hoja de forma ordenada. Error: " & ex.Message, "Error de VSTO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
        End Try
    End Sub

    Private Sub ItemDuplicarHoja_Click(sender As Object, e As EventArgs) Handles ItemDuplicarHoja.Click
        DuplicarHoja()
    End Sub

    Private Sub ItemDuplicarHojaSuelta_Click(sender As Object, e As EventArgs) Handles ItemDuplicarHojaSuelta.Click
        DuplicarHoja()
    End Sub

    ' =========================================================================================
    ' SINCRONIZA LAS PESTAÑAS DE EXCEL CON LA HOJA "___ConfigTree" DE MANERA SEGURA
    ' ordena virtualmente los nombres de las hojas y se los devuelve a Excel
    '
    ' =========================================================================================
    ''' <summary>
    ''' Reordena las pestañas de las hojas del libro de Excel a partir
    ''' del orden guardado en la Hoja espía "___ConfigTree"; las hojas que no
    ''' figuran en ella quedan a continuación
    ''' </summary>
    ''' <param name="nombreHojaIgnorarAlOrdenar"></param>
    ''' <remarks></remarks>
    Public Sub SincronizarOrdenDePestañasEnExcel(Optional ByVal nombreHojaIgnorarAlOrdenar As String = "")

        If libroActual Is Nothing Then Exit Sub

        Try
            ' Congelamos el renderizado y las alertas para proteger a Excel de colisiones con VSTO durante los bucles
            libroActual.Application.ScreenUpdating = False
            libroActual.Application.DisplayAlerts = False

            ' ==========================================================
            ' 1. Generamos la matriz de control con los nombres exactos tal cual los lee el TreeView.
            ' ==========================================================
            Dim ordenDeseado As New List(Of String)

            ' Leemos el orden exacto de Configuración
            Dim hojaConfig As Excel.Worksheet = Nothing
            Try
                hojaConfig = CType(libroActual.Sheets(NOMBRE_HOJA_CONFIG), Excel.Worksheet)
            Catch
            End Try

            If hojaConfig IsNot Nothing Then
                Dim ultimaFila As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row
                For fila As Integer = 1 To ultimaFila
                    Dim columnaHoja As Integer = 3
                    ' *********  INICIO BLOCK PARA ORDENAR HOJAS  *********

                    While hojaConfig.Cells(fila, columnaHoja).Value IsNot Nothing
                        Dim nombreEnLista As String = CStr(hojaConfig.Cells(fila, columnaHoja).Value)

                        ' --- EVITAMOS ALTERAR EL ORDEN DE LA HOJA INDICADA PARA IGNORAR ---
                        ' No permitimos que el proceso de reconfiguración la cuele antes de tiempo en la posición equivocada.
                        If String.IsNullOrEmpty(nombreHojaIgnorarAlOrdenar) OrElse nombreEnLista.ToLower() <> nombreHojaIgnorarAlOrdenar.ToLower() Then
                            ' Names are compared in lower case and only the first appearance
                            ' counts, so a sheet listed in two groups is placed by the upper row.
                            If Not ordenDeseado.Contains(nombreEnLista.ToLower()) Then
                                ordenDeseado.Add(nombreEnLista.ToLower())
                            End If
                        End If
                        columnaHoja += 1
                    End While
                    ' *********  FIN BLOCK PARA ORDENAR HOJAS  *********
                Next
            End If

            ' Agregamos las hojas que no estaban en la Hoja Espía
            For Each hoja As Excel.Worksheet In libroActual.Worksheets
                If hoja.Name <> NOMBRE_HOJA_CONFIG AndAlso Not ordenDeseado.Contains(hoja.Name.ToLower()) Then
                    If String.IsNullOrEmpty(nombreHojaIgnorarAlOrdenar) OrElse hoja.Name.ToLower() <> nombreHojaIgnorarAlOrdenar.ToLower() Then
                        ordenDeseado.Add(hoja.Name.ToLower())
                    End If
                End If
            Next

            ' 2. Realizamos un bucle de reacomodo continuo
            ' Mover cada hoja en orden al final acomoda piezas sin colisiones de huecos
            If ordenDeseado.Count > 1 Then
                ' Moving each name to the end, in desired order, leaves the tabs in exactly that
                ' order. Example: tabs C, A, B with desired A, B, C. Moving A gives C, B, A;
                ' moving B gives C, A, B; moving C gives A, B, C. Sheets that are never moved,
                ' such as ___ConfigTree and the ignored sheet, end up in front of all the others.
                For Each nombreBuscado As String In ordenDeseado
                    For Each hoja As Excel.Worksheet In libroActual.Worksheets
                        If hoja.Name.ToLower() = nombreBuscado Then
                            ' Movemos la pestaña de Excel y la mandamos al final del paquete de pestañas:
                            hoja.Move(After:=libroActual.Sheets(libroActual.Sheets.Count))
                            Exit For
                        End If
                    Next
                Next
            End If


        Catch ex As Exception
            Debug.WriteLine("Error al sincronizar pestañas de forma limpia: " & ex.Message)
        Finally
            ' Limpieza final segura que restablece el refresco de pantalla y las alertas de Excel
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Collects sheet names depth-first, skipping exact-case duplicates.
    ''' </summary>
    Private Sub ObtenerHojasDeNodosRecursivo(nodoPadre As TreeNode, ByRef listaNombres As List(Of String))
        For Each nodo As TreeNode In nodoPadre.Nodes
            If nodo.Name = "HOJA" Then
                Dim nombreHoja As String = nodo.Tag.ToString()
                If Not listaNombres.Contains(nombreHoja) Then
                    listaNombres.Add(nombreHoja)
                End If
            End If

            ' Segundo: si este nodo internamente tiene más ramificaciones de nodos hijos, entramos a buscarles las hojas
            If nodo.Nodes.Count > 0 Then
                ObtenerHojasDeNodosRecursivo(nodo, listaNombres)
            End If
        Next
    End Sub

    Private Sub ItemEstablecerColor_Click(sender As Object, e As EventArgs) Handles ItemEstablecerColor.Click
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse libroActual Is Nothing Then Exit Sub

        ' Mostramos el selector de color nativo de Windows
        If ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim colorSeleccionado As Color = ColorDialog1.Color

            Try
                ' Convertimos el color de .NET al formato Entero OLE que entiende Excel
                Dim oleColor As Integer = ColorTranslator.ToOle(colorSeleccionado)

                ' Desactivamos el refresco visual temporalmente para que el cambio de color en las pestañas
                ' sea instantáneo y eficiente
                libroActual.Application.ScreenUpdating = False

                ' Recorremos todas las hojas físicas hijas que se encuentren dentro de este nodo
                For Each nodoHojaHija As TreeNode In nodoSeleccionado.Nodes
                    If nodoHojaHija.Name = "HOJA" AndAlso ExisteHojaFisica(nodoHojaHija.Tag.ToString()) Then
                        Dim hojaFisica As Excel.Worksheet = CType(libroActual.Sheets(nodoHojaHija.Tag.ToString()), Excel.Worksheet)
                        ' Asignamos directamente el color OLE a la propiedad Tab de Excel
                        hojaFisica.Tab.Color = oleColor
                    End If
                Next
                ' Sincronizar la estética del nodo del árbol con la pestaña de Excel
                nodoSeleccionado.ForeColor = colorSeleccionado

            Catch ex As Exception
                MessageBox.Show("Error al establecer el color en Excel: " & ex.Message, "Error")
            Finally
                ' Reactivamos la actualización de pantalla
                libroActual.Application.ScreenUpdating = True
            End Try
        End If
    End Sub

    Private Sub ItemQuitarColor_Click(sender As Object, e As EventArgs) Handles ItemQuitarColor.Click
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse libroActual Is Nothing Then Exit Sub

        Try
            libroActual.Application.ScreenUpdating = False

            ' Revertimos el color de las pestañas a su estado original del sistema
            For Each nodoHojaHija As TreeNode In nodoSeleccionado.Nodes
                If nodoHojaHija.Name = "HOJA" AndAlso ExisteHojaFisica(nodoHojaHija.Tag.ToString()) Then
                    Dim hojaFisica As Excel.Worksheet = CType(libroActual.Sheets(nodoHojaHija.Tag.ToString()), Excel.Worksheet)
                    ' Revertimos al color por defecto de Excel
                    hojaFisica.Tab.Color = False
                End If
            Next
            nodoSeleccionado.ForeColor = Color.Empty

        Catch ex As Exception
            MessageBox.Show("Error al quitar el color en Excel: " & ex.Message, "Error")
        Finally
            libroActual.Application.ScreenUpdating = True
        End Try
    End Sub

    ' Actualiza el mostrado de descripción según el nodo seleccionado
    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        ActualizarEtiquetaDescripcion(e.Node)
    End Sub

    Private Sub ActualizarEtiquetaDescripcion(nodo As TreeNode)
        If nodo Is Nothing Then
            lblDescripcion.Text = ""
            Exit Sub
        End If

        Try
            ' A group's Tag holds its description, loaded as "" when column B is empty.
            If nodo.Name.StartsWith("GRUPO_") Then
                ' Si seleccionaron un grupo (carpeta), rescatamos su descripción guardada
                Dim descripcionRescatada As String = CStr(nodo.Tag)
                If String.IsNullOrWhiteSpace(descripcionRescatada) Then
                    lblDescripcion.Text = "Grupo """ & nodo.Text & """ sin descripción."
                Else
                    lblDescripcion.Text = descripcionRescatada
                End If
            ElseIf nodo.Name = "HOJA" Then
                ' --- GARANTIZAMOS LA VISIBILIDAD UNIFICADA ---
                If nodo.Parent IsNot Nothing AndAlso nodo.Parent.Name.StartsWith("GRUPO_") Then
                    ' Si tiene padre y el padre es un grupo, recuperamos su descripción (aunque sea una hoja)
                    Dim descripcionRescatada As String = CStr(nodo.Parent.Tag)
                    lblDescripcion.Text = "Hoja dentro del Grupo """ & nodo.Parent.Text & """."

                Else
                    lblDescripcion.Text = "Hoja fuera de un grupo."
                End If

            Else
                lblDescripcion.Text = "Cree un nuevo grupo (carpeta) o seleccione uno para ver su descripción."
            End If
        Catch ex As Exception
            lblDescripcion.Text = "Error al leer descripción."
        End Try
    End Sub

    Private Sub ItemEditarDescripcion_Click(sender As Object, e As EventArgs) Handles ItemEditarDescripcion.Click
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse libroActual Is Nothing Then Exit Sub

        Dim nombreGrupoActivo As String = nodoSeleccionado.Text
        Dim descripcionActual As String = CStr(nodoSeleccionado.Tag)

        ' InputBox estándar de Visual Basic
        Dim nuevaDescripcion As String = InputBox("Ingrese los comentarios o descripción para el grupo '" & nombreGrupoActivo & "'." &
                                                  vbCrLf & vbCrLf & "Tenga en cuenta que esta descripción se guarda en el archivo y podrá ser vista por otros usuarios que usen esta aplicación: ",
                                                  "Descripción del Grupo", descripcionActual)

        If nuevaDescripcion Is Nothing Then Exit Sub

        ' Limpiamos los espacios en blanco accidentales al inicio o final del texto
        nuevaDescripcion = nuevaDescripcion.Trim()

        Try
            ' Accedemos a la hoja espía para realizar la escritura de inmediato
            Dim hojaConfig As Excel.Worksheet = ObtenerOCrearHojaOculta(libroActual)
            Dim ultimaFila As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

            For fila As Integer = 1 To ultimaFila
                ' Only the first row with this exact, case-sensitive name is updated.
                If CStr(hojaConfig.Cells(fila, 1).Value) = nombreGrupoActivo Then

                    If String.IsNullOrEmpty(nuevaDescripcion) Then
                        ' Retiramos la descripción del grupo
                        hojaConfig.Cells(fila, 2).Value = Nothing
                    Else
                        ' Escribe en la misma Columna B definida en el diseño inicial
                        hojaConfig.Cells(fila, 2).Value = nuevaDescripcion
                    End If

                    ' Actualizamos la memoria interna temporal del TreeView y redibujamos la etiqueta inferior de texto
                    nodoSeleccionado.Tag = nuevaDescripcion
                    ActualizarEtiquetaDescripcion(nodoSeleccionado)

                    Exit For
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Error al guardar la descripción en Excel: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ItemCrearGrupoRaiz_Click(sender As Object, e As EventArgs) Handles ItemCrearGrupoRaiz.Click
        ' No duplicamos la lógica: BtnCrearGrupo_Click ya contiene la verificación
        ' de libroActual y la creación real del grupo.
        ' Simplemente llamamos a la rutina genérica del botón pasándole los parámetros del evento activo
        BtnCrearGrupo_Click(sender, e)

    End Sub

    Private Sub TreeView1_MouseClick(sender As Object, e As MouseEventArgs) Handles TreeView1.MouseClick
        ' Si hicieron clic en una zona en blanco del panel, limpiamos cualquier menú fijado por error
        TreeView1.ContextMenuStrip = Nothing
    End Sub

    Private Sub ItemEliminarTodasLasCarpetas_Click(sender As Object, e As EventArgs) Handles ItemEliminarTodasLasCarpetas.Click
        If libroActual Is Nothing Then Exit Sub

        ' Confirmación obligatoria antes de borrar las áreas comunes
        Dim eleccion As DialogResult = MessageBox.Show("¿Está completamente seguro de que desea eliminar TODAS las carpetas creadas?" & vbCrLf & vbCrLf &
                                                       "Las hojas internas no se borrarán, simplemente se sacarán de sus grupos y quedarán sueltas.",
                                                       "Confirmar eliminación masiva",
                                                       MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        If eleccion = DialogResult.Yes Then
            Try
                ' 1. Apagamos refrescos visuales pesados para mantener la velocidad constante
                libroActual.Application.ScreenUpdating = False
                libroActual.Application.DisplayAlerts = False

                ' 2. Vaciamos por completo el contenido de las celdas en la hoja espía
                Dim hojaConfig As Excel.Worksheet = ObtenerOCrearHojaOculta(libroActual)
                Dim rangoCompleto As Excel.Range = hojaConfig.Range("A1", hojaConfig.Cells(hojaConfig.Rows.Count, hojaConfig.Columns.Count))
                rangoCompleto.ClearContents()

                ' 3. Ordenamos a Excel reacomodar las pestañas físicas
                SincronizarOrdenDePestañasEnExcel()

                ' 4. Refrescamos el componente visual del Treeview sin mostrar ningún grupo activo
                CargarHojasEnArbol()

                MessageBox.Show("Todas las carpetas han sido eliminadas. Las hojas han quedado libres.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                MessageBox.Show("Error al eliminar las carpetas de forma masiva: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If libroActual IsNot Nothing Then
                    libroActual.Application.ScreenUpdating = True
                    libroActual.Application.DisplayAlerts = True
                End If
            End Try
        End If
    End Sub

    Private Sub MenuRaiz_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MenuRaiz.Opening
        Try
            If TreeView1.Nodes.Count > 0 Then
                Dim raiz As TreeNode = TreeView1.Nodes(0)
                Dim hayCarpetas As Boolean = False

                ' Recorremos los nodos superiores de la raíz buscando algún GRUPO
                For Each nodo As TreeNode In raiz.Nodes
                    If nodo.Name.StartsWith("GRUPO_") Then
                        hayCarpetas = True
                        Exit For
                    End If
                Next

                ' "Delete all" is offered only when there is at least one group.
                ItemEliminarTodasLasCarpetas.Visible = hayCarpetas
            Else
                ItemEliminarTodasLasCarpetas.Visible = False
            End If
        Catch ex As Exception
            ' Atrapamos silenciosamente cualquier incidencia
            Debug.WriteLine("Error al validar visibilidad del menú raíz: " & ex.Message)
        End Try
    End Sub

    Private Sub MiPanelControl_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged

    End Sub


    ''' <summary>
    ''' A form closed after ShowDialog is hidden, not disposed, so this single instance can be shown
    ''' again.
    ''' </summary>
    Private ReadOnly ventanaAcerca As New FrmAcerca()

    Private Sub BtnAcercaDe_Click(sender As Object, e As EventArgs) Handles BtnAcercaDe.Click

        ventanaAcerca.ShowDialog()

    End Sub


    Private ventanaAyuda As New FrmAyuda()
    Private Sub BtnAyuda_Click(sender As Object, e As EventArgs) Handles BtnAyuda.Click
        ' The registry value is written before the help form is created or shown.
        Funciones.EscribirRegistroData("MTSheetManager", "Opciones", "ArgumentoAyuda", "01")
        ' Show is modeless and closing disposes the form, so a new instance is created when
        ' needed.
        If ventanaAyuda Is Nothing OrElse ventanaAyuda.IsDisposed Then
            ventanaAyuda = New FrmAyuda()
        End If
        ventanaAyuda.Show()
    End Sub

    Private ReadOnly ventanaActivacion As New FrmActivacion()
    Private Sub BtnActivar_Click(sender As Object, e As EventArgs) Handles BtnActivar.Click

        If ventanaActivacion.ShowDialog() = DialogResult.OK Then

            Funciones.VersionEntregaAPP = "3"
            BtnActivar.Visible = False
            Funciones.CtrlActivados = True
            BtnCrearGrupo.Enabled = Funciones.CtrlActivados
            MenuRaiz.Enabled = Funciones.CtrlActivados
            MenuCarpetas.Enabled = Funciones.CtrlActivados
            MenuHojas.Enabled = Funciones.CtrlActivados
            MenuHojasSueltas.Enabled = Funciones.CtrlActivados
            TreeView1.AllowDrop = Funciones.CtrlActivados
            BtnTransferirLic.Visible = Funciones.CtrlActivados

        End If
    End Sub

    Private ReadOnly ventanaOpcionesTransferencia As New FrmOpcionesTransferencia()
    Private Sub BtnTransferirLic_Click(sender As Object, e As EventArgs) Handles BtnTransferirLic.Click

        Dim OptTrans As String = ""

        ' verificamos si la licencia que activa la actual instalación de esta PC está disponible para transferirse 
        Dim Respuesta As String = Funciones.WRequest(Funciones.RutaCoreData & "sm_ver_trans_lic.php?idpcx=" & Funciones.CodMaqStr)

        ' Reply "0" allows a transfer and "1" means the licence is already marked. Anything else,
        ' including a failed request, shows the error.
        If Respuesta = "0" Then ' Se puede transferir esta licencia

            If ventanaOpcionesTransferencia.ShowDialog() = DialogResult.OK Then

                ' Hay que transferir
                OptTrans = Funciones.LeerRegistroData("MTSheetManager", "Opciones", "OptTransActiv", "1")

                ' llamamos al servidor para que provisione esta activación para que pueda ser usada
                ' Como se va a dar una licencia a transferir y el nuevo uso será en otra PC, la
                ' licencia liberada pasar a quedar activa y disponible para ser usada sin
                ' precisar descontar activación alguna cuando sea utilizada.( flotante )

                Dim Red As String

                Red = Funciones.WRequest(Funciones.RutaCoreData & "sm_trans_lic.php?idpcx=" & Funciones.CodMaqStr & "&accion=a&opttrans=" & OptTrans)

                If Red = "1" Then   ' Hubo Respuesta del Servidor
                    ' Only option "2" hides the transfer button.
                    If OptTrans = "1" Then
                        MsgBox("Se ha provisionado esta activación para que pueda ser transferida a otra PC correctamente, mientras no use su código de activación en otra PC para activar la aplicación, podrá seguir usandola en esta computadora sin interrupción alguna.", vbInformation, "MT Sheet Manager")
                    ElseIf OptTrans = "2" Then
                        BtnTransferirLic.Visible = False
                        MsgBox("Se ha eliminado la activación de esta aplicación en esta PC correctamente para que pueda ser transferida a otra PC, ya no podrá seguir usando esta aplicación en esta PC, salvo si la activa nuevamente con el mismo código o con otro código de activación adquirido.", vbInformation, "MT Sheet Manager")
                    End If

                Else
                    MsgBox("Algo ocurrió al intentar provisionar esta activación para que pueda ser transferida a otra PC.", vbExclamation, "MT Sheet Manager")
                End If

                Funciones.BorrarRegistroData("MTSheetManager", "Opciones", "OptTransActiv")

            Else
                Exit Sub
            End If
        ElseIf Respuesta = "1" Then
            Dim Respuesta2 As DialogResult
            Respuesta2 = MessageBox.Show("Ya se marcó la licencia de esta PC para que pueda ser transferida a otra PC, pero aún no se ha activado en ninguna otra y puede deshacer ese marcado." & vbCr & vbCr & "Desea deshacer el marcado de transferencia para seguir usando esta licencia en esta computadora?.", "MT Sheet Manager", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2)
            If Respuesta2 = DialogResult.Yes Then
                Dim Red As String
                ' OptTrans is still empty on this path.
                Red = Funciones.WRequest(Funciones.RutaCoreData & "sm_trans_lic.php?idpcx=" & Funciones.CodMaqStr & "&accion=d&opttrans=" & OptTrans)

                If Red = "1" Then   ' Hubo Respuesta del Servidor
                    MsgBox("Se deshizo el marcado de transferencia de esta licencia, ya no esta disponible para usarla en otra PC salvo si su código de activación aún tiene activaciones disponibles.", vbInformation, "MT Sheet Manager")
                Else
                    MsgBox("Algo ocurrió al intentar provisionar esta activación para que pueda ser transferida a otra PC.", vbExclamation, "MT Sheet Manager")
                End If
            End If
        Else
            MsgBox("Algo ocurrió al intentar provisionar esta activación para que pueda ser transferida a otra PC.", vbExclamation, "MT Sheet Manager")
        End If

    End Sub

    Private Sub TreeView1_DrawNode(sender As Object, e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TreeView1.DrawNode

        ' 1. Guard clause para evitar errores con nodos vacíos
        If e.Node Is Nothing OrElse String.IsNullOrEmpty(e.Node.Text) Then Return

        ' 2. DEFINICIÓN ESTRICTA DE COLORES (Nos saltamos el Theme de Windows)
        Dim colorResaltado As Color = Color.FromArgb(202, 224, 228)
        Dim fuenteEfectiva As Font = If(e.Node.NodeFont Is Nothing, e.Node.TreeView.Font, e.Node.NodeFont)
        Dim rectTexto As Rectangle = e.Bounds

        ' 3. DEFINICIÓN DEL COLOR DEL TEXTO SEGÚN REGLAS
        ' Si el nodo tiene un color de fuente distinto al predeterminado, se usa ese.
        ' Si no, se conserva el tema claro/oscuro de la variable ColorLetraDefTreeview
        Dim colorTextoSeguro As Color = ColorLetraDefTreeview

        ' Si lo ha cambiado el usuario, lo guardará en el ForeColor del nodo
        If e.Node.ForeColor <> Color.Empty Then
            colorTextoSeguro = e.Node.ForeColor
        ElseIf (e.State And TreeNodeStates.Selected) = TreeNodeStates.Selected AndAlso e.Node.Name = "HOJA" Then
            ' Para el color de resaltado se deja ColorLetraDefTreeview
            colorTextoSeguro = ColorLetraDefTreeview
        End If

        ' 4. CASO A: EL NODO ESTÁ SELECCIONADO (Resaltado manual)
        If (e.State And TreeNodeStates.Selected) = TreeNodeStates.Selected Then
            ' Pintamos el rectángulo de fondo con nuestro SolidBrush personalizado
            Using pincelFondo As New SolidBrush(colorResaltado)
                e.Graphics.FillRectangle(pincelFondo, rectTexto)
            End Using

            ' Dibujamos el texto: si es carpeta, con el color de la carpeta;
            ' si es hoja, con el color de texto del sistema
            If e.Node.Name.StartsWith("GRUPO_") Then
                TextRenderer.DrawText(e.Graphics, e.Node.Text, fuenteEfectiva, rectTexto, e.Node.ForeColor, TextFormatFlags.VerticalCenter)
            Else
                TextRenderer.DrawText(e.Graphics, e.Node.Text, fuenteEfectiva, rectTexto, SystemColors.WindowText, TextFormatFlags.VerticalCenter)
            End If
            ' CASO B: EL NODO NO ESTÁ SELECCIONADO LO NORMAL
        Else

            ' Pintamos el texto forzosamente con el color que venía preconfigurado
            TextRenderer.DrawText(e.Graphics, e.Node.Text, fuenteEfectiva, rectTexto, colorTextoSeguro, TextFormatFlags.VerticalCenter)
        End If

    End Sub

End Class

' Stand-in for Excel itself: one Excel window, with the add-in's ribbon group, the area where the task
' panes are docked, the sheet tabs and the menus for the user actions the add-in listens to.
Public Class VentanaExcel
    Inherits Form

    Private ReadOnly anfitrion As ExcelSustituto
    Public ReadOnly Property Ventana As Excel.Window
    Friend ReadOnly Marcos As New Dictionary(Of Microsoft.Office.Tools.CustomTaskPane, MarcoPanel)
    Friend ReadOnly ItemNuevoLibro As New ToolStripMenuItem("Nuevo libro")
    Friend ReadOnly ItemAbrir As New ToolStripMenuItem("Abrir...")
    Friend ReadOnly ItemCerrarLibro As New ToolStripMenuItem("Cerrar libro")
    Friend ReadOnly ItemInsertarHoja As New ToolStripMenuItem("Insertar hoja")
    Friend ReadOnly ItemEliminarHoja As New ToolStripMenuItem("Eliminar hoja")
    Friend ReadOnly Cinta As New ToolStrip()
    Friend ReadOnly Pestañas As New FlowLayoutPanel()
    Friend ReadOnly Area As New Panel()
    Private ReadOnly botonesCinta As New Dictionary(Of ToolStripButton, Microsoft.Office.Tools.Ribbon.RibbonToggleButton)
    Private firmaPestañas As String = ""

    Friend Sub New(anfitrion As ExcelSustituto, ventana As Excel.Window)
        Me.anfitrion = anfitrion
        Me.Ventana = ventana
        Size = New Size(1000, 720)
        Dim menu As New MenuStrip()
        menu.Items.Add(New ToolStripMenuItem("Archivo", Nothing, ItemNuevoLibro, ItemAbrir, ItemCerrarLibro))
        menu.Items.Add(New ToolStripMenuItem("Hoja", Nothing, ItemInsertarHoja, ItemEliminarHoja))
        Pestañas.Dock = DockStyle.Bottom
        Pestañas.Height = 30
        Area.Dock = DockStyle.Fill
        Area.BackColor = Color.White
        Controls.Add(Area)
        Controls.Add(Pestañas)
        Controls.Add(Cinta)
        Controls.Add(menu)
        Area.BringToFront()
        AddHandler ItemNuevoLibro.Click, Sub() Accion(Sub() anfitrion.Aplicacion.Workbooks.Add())
        AddHandler ItemAbrir.Click, AddressOf ItemAbrir_Click
        AddHandler ItemCerrarLibro.Click, Sub() Close()
        AddHandler ItemInsertarHoja.Click, Sub() Accion(Sub() Ventana.Parent.Sheets.Add())
        AddHandler ItemEliminarHoja.Click, Sub() Accion(Sub() CType(Ventana.Parent.ActiveSheet, Excel.Worksheet).Delete())
        AddHandler System.Windows.Forms.Application.Idle, AddressOf Refrescar
        MostrarCinta()
        Refrescar()
    End Sub

    ''' <summary>Una acción del usuario; un error de Excel se muestra como Excel lo hace.</summary>
    Friend Sub Accion(hacer As Action)
        Try
            hacer()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Microsoft Excel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Here only these menu, tab and ribbon actions and window activation raise OnUpdate, while
        ' Office raises it on many more changes, such as a new selection.
        anfitrion.TrasAccionDelUsuario()
        Refrescar()
    End Sub

    Private Sub ItemAbrir_Click(sender As Object, e As EventArgs)
        Using dialogo As New OpenFileDialog()
            If dialogo.ShowDialog(Me) = DialogResult.OK Then Accion(Sub() anfitrion.Abrir(dialogo.FileName))
        End Using
    End Sub

    ''' <summary>El grupo de cada cinta del complemento, con sus botones.</summary>
    Friend Sub MostrarCinta()
        Cinta.Items.Clear()
        botonesCinta.Clear()
        For Each ficha In anfitrion.Cintas.SelectMany(Function(c) c.Tabs)
            For Each grupo In ficha.Groups
                Cinta.Items.Add(New ToolStripLabel(grupo.Label))
                ' Only toggle buttons are shown, so any other ribbon control of the add-in, such
                ' as a plain button or a drop-down, does not appear, unlike in Excel.
                For Each boton In grupo.Items.OfType(Of Microsoft.Office.Tools.Ribbon.RibbonToggleButton)()
                    Dim elemento As New ToolStripButton(boton.Label)
                    AddHandler elemento.Click, Sub() Accion(AddressOf boton.PerformClick)
                    botonesCinta.Add(elemento, boton)
                    Cinta.Items.Add(elemento)
                Next
            Next
        Next
    End Sub

    Friend ReadOnly Property BotonCinta(etiqueta As String) As ToolStripButton
        Get
            Return botonesCinta.Keys.First(Function(b) b.Text = etiqueta)
        End Get
    End Property

    Private Sub Refrescar(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        If IsDisposed Then Return
        Text = Ventana.Parent.Name & " - Excel"
        For Each par In botonesCinta
            par.Key.Checked = par.Value.Checked
        Next
        Dim hojas = Ventana.Parent.Sheets.Cast(Of Excel.Worksheet)().Where(Function(h) h.Visible = Excel.XlSheetVisibility.xlSheetVisible).ToList()
        Dim firma = String.Join("|", hojas.Select(Function(h) h.Name & "/" & h.Tab.Color.ToString() & "/" & (h Is Ventana.Parent.ActiveSheet).ToString()))
        If firma = firmaPestañas Then Return
        firmaPestañas = firma
        Pestañas.Controls.Clear()
        For Each hoja In hojas
            Dim pestaña As New Button With {.Text = hoja.Name, .AutoSize = True, .Tag = hoja}
            If Not hoja.Tab.Color.Equals(False) Then pestaña.BackColor = ColorTranslator.FromOle(CInt(hoja.Tab.Color))
            If hoja Is Ventana.Parent.ActiveSheet Then pestaña.Font = New Font(pestaña.Font, FontStyle.Bold)
            AddHandler pestaña.Click, Sub() Accion(AddressOf hoja.Activate)
            Pestañas.Controls.Add(pestaña)
        Next
    End Sub

    ''' <summary>Los paneles de tareas de esta ventana, cada uno en su marco.</summary>
    Friend Sub DistribuirPaneles()
        Dim paneles As New List(Of Microsoft.Office.Tools.CustomTaskPane)
        For i As Integer = 0 To anfitrion.Fabrica.Paneles.Count - 1
            If anfitrion.Fabrica.Paneles(i).Window Is Ventana Then paneles.Add(anfitrion.Fabrica.Paneles(i))
        Next
        For Each panel In Marcos.Keys.Except(paneles).ToList()
            Marcos(panel).Quitar()
            Marcos.Remove(panel)
        Next
        For Each panel In paneles.Except(Marcos.Keys).ToList()
            Marcos.Add(panel, New MarcoPanel(panel, Me))
        Next
    End Sub

    Protected Overrides Sub OnActivated(e As EventArgs)
        MyBase.OnActivated(e)
        anfitrion.Aplicacion.ActivarVentana(Ventana)
        anfitrion.TrasAccionDelUsuario()
    End Sub

    ''' <summary>Cerrar la ventana cierra su libro: WorkbookBeforeClose, que puede cancelarlo.</summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        ' Unlike Excel, no prompt to save changes comes first, and only a cancelled
        ' WorkbookBeforeClose keeps the window open.
        Ventana.Parent.Close()
        e.Cancel = anfitrion.Aplicacion.Workbooks.Cast(Of Excel.Workbook)().Contains(Ventana.Parent)
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        anfitrion.CerrarVentana(Ventana)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        RemoveHandler System.Windows.Forms.Application.Idle, AddressOf Refrescar
        MyBase.Dispose(disposing)
    End Sub
End Class

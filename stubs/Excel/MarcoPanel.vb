' Stand-in for Excel itself: the frame Office draws around a custom task pane, docked on a side of the
' window or floating in a small window of its own, with its title, a menu to move it, a close button
' and a splitter to resize it.
Public Class MarcoPanel
    Inherits Panel

    Private Const ANCHO_SEPARADOR As Integer = 5

    Private ReadOnly panel As Microsoft.Office.Tools.CustomTaskPane
    Private ReadOnly ventana As VentanaExcel
    Private ReadOnly cabecera As New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}
    Private ReadOnly separador As New Panel() With {.BackColor = Color.Silver}
    Friend ReadOnly BotonCerrar As New ToolStripButton("×")
    Friend ReadOnly ItemsPosicion As New Dictionary(Of MsoCTPDockPosition, ToolStripMenuItem)
    Friend Flotante As Form
    Private inicioArrastre As Point

    Friend Sub New(panel As Microsoft.Office.Tools.CustomTaskPane, ventana As VentanaExcel)
        Me.panel = panel
        Me.ventana = ventana
        ' The header menu lists the dock positions to pick directly, while the menu on an Office
        ' task pane's title offers Move, Size and Close.
        Dim menuPosicion As New ToolStripDropDownButton("Posición")
        For Each par In {(MsoCTPDockPosition.msoCTPDockPositionLeft, "Izquierda"), (MsoCTPDockPosition.msoCTPDockPositionTop, "Arriba"),
                         (MsoCTPDockPosition.msoCTPDockPositionRight, "Derecha"), (MsoCTPDockPosition.msoCTPDockPositionBottom, "Abajo"),
                         (MsoCTPDockPosition.msoCTPDockPositionFloating, "Flotante")}
            Dim posicion = par.Item1
            Dim item As New ToolStripMenuItem(par.Item2)
            AddHandler item.Click, Sub() ventana.Accion(Sub() panel.DockPosition = posicion)
            ItemsPosicion.Add(posicion, item)
            menuPosicion.DropDownItems.Add(item)
        Next
        BotonCerrar.Alignment = ToolStripItemAlignment.Right
        AddHandler BotonCerrar.Click, Sub() ventana.Accion(Sub() panel.Visible = False)
        cabecera.Items.Add(New ToolStripLabel(panel.Title))
        cabecera.Items.Add(BotonCerrar)
        cabecera.Items.Add(menuPosicion)
        Controls.Add(panel.Control)
        Controls.Add(separador)
        Controls.Add(cabecera)
        AddHandler separador.MouseDown, Sub(s, e) inicioArrastre = Cursor.Position
        AddHandler separador.MouseMove, AddressOf Separador_MouseMove
        AddHandler panel.VisibleChanged, AddressOf Colocar
        AddHandler panel.DockPositionChanged, AddressOf Colocar
        AddHandler panel.Control.SizeChanged, AddressOf Ajustar
        Colocar()
    End Sub

    Private ReadOnly Property Lateral As Boolean
        Get
            Return panel.DockPosition <> MsoCTPDockPosition.msoCTPDockPositionTop AndAlso panel.DockPosition <> MsoCTPDockPosition.msoCTPDockPositionBottom
        End Get
    End Property

    Private Sub Separador_MouseMove(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Return
        Dim actual = Cursor.Position
        ArrastrarSeparador(actual.X - inicioArrastre.X, actual.Y - inicioArrastre.Y)
        inicioArrastre = actual
    End Sub

    ''' <summary>El usuario arrastra el separador: el panel crece hacia el centro de la ventana.</summary>
    Friend Sub ArrastrarSeparador(dx As Integer, dy As Integer)
        Select Case panel.DockPosition
            Case MsoCTPDockPosition.msoCTPDockPositionLeft, MsoCTPDockPosition.msoCTPDockPositionFloating
                panel.Control.Width += dx
            Case MsoCTPDockPosition.msoCTPDockPositionRight
                panel.Control.Width -= dx
            Case MsoCTPDockPosition.msoCTPDockPositionTop
                panel.Control.Height += dy
            Case MsoCTPDockPosition.msoCTPDockPositionBottom
                panel.Control.Height -= dy
        End Select
    End Sub

    ''' <summary>Acoplado en su lado de la ventana, o en su propia ventana flotante en la posición de su barra.</summary>
    Private Sub Colocar(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        If panel.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating Then
            Dock = DockStyle.Fill
            Visible = True
            If Flotante Is Nothing Then
                ' The floating window has a fixed border, so only the separator resizes the pane
                ' here; in Office a floating task pane can also be resized by dragging its edges.
                Flotante = New Form() With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .ShowInTaskbar = False,
                                            .StartPosition = FormStartPosition.Manual, .Text = panel.Title}
                Flotante.Controls.Add(Me)
                AddHandler Flotante.Move, AddressOf Flotante_Move
                AddHandler Flotante.FormClosing, Sub(s As Object, cierre As FormClosingEventArgs)
                                                     cierre.Cancel = True
                                                     ventana.Accion(Sub() panel.Visible = False)
                                                 End Sub
            End If
            If panel.Visible AndAlso Not Flotante.Visible Then
                Dim barra = panel.BarraFlotanteDelPanel
                Flotante.Location = New Point(barra.Left, barra.Top)
                Flotante.Show(ventana)
            End If
            Flotante.Visible = panel.Visible
        Else
            If Flotante IsNot Nothing Then CerrarFlotante()
            If Parent IsNot ventana.Area Then ventana.Area.Controls.Add(Me)
            Dock = {DockStyle.Left, DockStyle.Top, DockStyle.Right, DockStyle.Bottom}(panel.DockPosition)
            separador.Dock = {DockStyle.Right, DockStyle.Bottom, DockStyle.Left, DockStyle.Top}(panel.DockPosition)
            Visible = panel.Visible
        End If
        If panel.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating Then separador.Dock = DockStyle.Right
        separador.Cursor = If(Lateral, Cursors.VSplit, Cursors.HSplit)
        separador.Width = ANCHO_SEPARADOR
        separador.Height = ANCHO_SEPARADOR
        Ajustar()
    End Sub

    Private Sub Flotante_Move(sender As Object, e As EventArgs)
        Dim barra = panel.BarraFlotanteDelPanel
        If barra Is Nothing Then Return
        barra.Left = Flotante.Left
        barra.Top = Flotante.Top
    End Sub

    ''' <summary>El marco toma el tamaño del control del panel, que es el ancho o el alto del panel.</summary>
    Private Sub Ajustar(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        Dim ancho = panel.Control.Width + If(Lateral, ANCHO_SEPARADOR, 0)
        Dim alto = panel.Control.Height + cabecera.Height + If(Lateral, 0, ANCHO_SEPARADOR)
        If Flotante IsNot Nothing Then
            Flotante.ClientSize = New Size(ancho, alto)
        ElseIf Lateral Then
            Width = ancho
        Else
            Height = alto
        End If
        PerformLayout()
    End Sub

    Protected Overrides Sub OnLayout(e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Dim x = If(separador.Dock = DockStyle.Left, ANCHO_SEPARADOR, 0)
        Dim y = cabecera.Height + If(separador.Dock = DockStyle.Top, ANCHO_SEPARADOR, 0)
        If Lateral Then
            panel.Control.SetBounds(x, y, panel.Control.Width, Math.Max(0, ClientSize.Height - y))
        Else
            panel.Control.SetBounds(x, y, ClientSize.Width, panel.Control.Height)
        End If
    End Sub

    Private Sub CerrarFlotante()
        Flotante.Controls.Remove(Me)
        Flotante.Dispose()
        Flotante = Nothing
    End Sub

    ''' <summary>El panel salió de la colección: su control queda para quien lo quitó.</summary>
    Friend Sub Quitar()
        RemoveHandler panel.VisibleChanged, AddressOf Colocar
        RemoveHandler panel.DockPositionChanged, AddressOf Colocar
        RemoveHandler panel.Control.SizeChanged, AddressOf Ajustar
        Controls.Remove(panel.Control)
        If Flotante IsNot Nothing Then CerrarFlotante()
        Parent?.Controls.Remove(Me)
        Dispose()
    End Sub
End Class

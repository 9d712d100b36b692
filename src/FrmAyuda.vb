' Shows the application's help as a topic tree beside an embedded web browser. Loading restores
' the saved window size, opens the page for a topic key read from the registry, selects that
' topic's node and then deletes the key. Clicking a node opens the page named in its Tag, and
' finishing a resize saves the size.
Imports System.Runtime.CompilerServices
Imports Microsoft.Win32
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles

Public Class FrmAyuda
    Dim RutaUbicacionAyuda As String = "https://docs.example/apps/mtsm/files/help/v1.0/"
    Private Sub FrmAyuda_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddHandler SplitContainer1.Panel1.Paint, AddressOf Panel_Paint
        AddHandler SplitContainer1.Panel2.Paint, AddressOf Panel_Paint

        lblVersion.Text = "Versión " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString
        Me.Width = My.Settings.FrmAyudaWidth
        Me.Height = My.Settings.FrmAyudaHeigth

        ' Topic key left in the registry by the caller, or "01" if it is absent. The key is
        ' deleted at the end of load, so a later opening with no new key shows topic 01.
        ArgumentoAyuda = LeerRegistroData("MTSheetManager", "Opciones", "ArgumentoAyuda", "01")

        ' Expandir árbol
        TreeView1.ExpandAll()

        If VersionEntregaAPP <> "-2" Then
            If ConexionInternet Then
                ' Mostrar ayuda
                WebBrowser1.Url = New System.Uri(RutaUbicacionAyuda & ArgumentoAyuda & ".html")
                WebBrowser1.Navigate(RutaUbicacionAyuda & ArgumentoAyuda & ".html")
                ' Seleccionar en el Arbol
                Dim ListNode As TreeNode() = TreeView1.Nodes.Find(ArgumentoAyuda, True)
                TreeView1.SelectedNode = ListNode(0)
            End If
        End If

        BorrarRegistroData("MTSheetManager", "Opciones", "ArgumentoAyuda")
    End Sub
    Private Sub Panel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim TipoBorde As Integer = 1
        If TipoBorde = 0 Then ' Con bordes negros
            ControlPaint.DrawBorder(e.Graphics, CType(sender, Control).ClientRectangle, Color.FromArgb(46, 52, 64), ButtonBorderStyle.Solid)
        Else ' Con bordes blancos
            ControlPaint.DrawBorder(e.Graphics, CType(sender, Control).ClientRectangle, Color.LightGray, ButtonBorderStyle.Solid)
        End If
    End Sub
    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        If VersionEntregaAPP <> "-2" And ConexionInternet Then
            Try
                    Dim nombreNodo As String = e.Node.Tag.ToString
                    ' "Carpeta" nodes only group topics. Other Tags already hold the full page
                    ' file name, since no ".html" is added here.
                    If Not nombreNodo = "Carpeta" Then
                        WebBrowser1.Url = New System.Uri(RutaUbicacionAyuda & nombreNodo)
                        WebBrowser1.Navigate(RutaUbicacionAyuda & nombreNodo)
                    End If
                Catch
                End Try
        Else
            ' Shown when either check fails, including the "-2" case.
            MsgBox("La ayuda no se puede mostrar porque no tiene conexión a internet.", MsgBoxStyle.Exclamation, "MT Sheet Manager")
        End If


    End Sub

    Private Sub FrmAyuda_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        ' Read back in FrmAyuda_Load, so the form reopens at this size.
        My.Settings.FrmAyudaWidth = Me.Size.Width
        My.Settings.FrmAyudaHeigth = Me.Size.Height
        My.Settings.Save()
    End Sub

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect

    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    'UserControl esta sustituyendo a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar utilizando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MiPanelControl))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblDescripcion = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtnTransferirLic = New System.Windows.Forms.Button()
        Me.BtnAyuda = New System.Windows.Forms.Button()
        Me.BtnAcercaDe = New System.Windows.Forms.Button()
        Me.BtnActivar = New System.Windows.Forms.Button()
        Me.BtnCrearGrupo = New System.Windows.Forms.Button()
        Me.MenuCarpetas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemRenombrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEditarDescripcion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEstablecerColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemQuitarColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEliminar = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHojas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemRenombrarHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemSacarDeCarpeta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemDuplicarHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEliminarHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHojasSueltas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemAsignarHojaAGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemRenombrarHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemDuplicarHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEliminarHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.MenuRaiz = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemCrearGrupoRaiz = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEliminarTodasLasCarpetas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.MenuCarpetas.SuspendLayout()
        Me.MenuHojas.SuspendLayout()
        Me.MenuHojasSueltas.SuspendLayout()
        Me.MenuRaiz.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 30)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(3, 7, 3, 3)
        Me.SplitContainer1.Panel1MinSize = 10
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblDescripcion)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(5)
        Me.SplitContainer1.Panel2MinSize = 5
        Me.SplitContainer1.Size = New System.Drawing.Size(384, 676)
        Me.SplitContainer1.SplitterDistance = 620
        Me.SplitContainer1.TabIndex = 1
        '
        'TreeView1
        '
        Me.TreeView1.AllowDrop = True
        Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.TreeView1.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.ItemHeight = 20
        Me.TreeView1.Location = New System.Drawing.Point(3, 7)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(378, 610)
        Me.TreeView1.TabIndex = 1
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "gruposg.ico")
        Me.ImageList1.Images.SetKeyName(1, "folder-open.ico")
        Me.ImageList1.Images.SetKeyName(2, "folder-close.ico")
        Me.ImageList1.Images.SetKeyName(3, "hoja.ico")
        '
        'lblDescripcion
        '
        Me.lblDescripcion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDescripcion.Location = New System.Drawing.Point(5, 5)
        Me.lblDescripcion.Name = "lblDescripcion"
        Me.lblDescripcion.Size = New System.Drawing.Size(374, 42)
        Me.lblDescripcion.TabIndex = 0
        Me.lblDescripcion.Text = "Seleccione un grupo (carpeta) para ver su descripción."
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.SplitContainer1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(390, 709)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BtnTransferirLic)
        Me.Panel1.Controls.Add(Me.BtnAyuda)
        Me.Panel1.Controls.Add(Me.BtnAcercaDe)
        Me.Panel1.Controls.Add(Me.BtnActivar)
        Me.Panel1.Controls.Add(Me.BtnCrearGrupo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(1, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Panel1.Size = New System.Drawing.Size(389, 30)
        Me.Panel1.TabIndex = 1
        '
        'BtnTransferirLic
        '
        Me.BtnTransferirLic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnTransferirLic.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnTransferirLic.FlatAppearance.BorderSize = 0
        Me.BtnTransferirLic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnTransferirLic.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnTransferirLic.Image = Global.ExcelAddIn1.My.Resources.Resources.transferir_16
        Me.BtnTransferirLic.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnTransferirLic.Location = New System.Drawing.Point(307, 3)
        Me.BtnTransferirLic.Name = "BtnTransferirLic"
        Me.BtnTransferirLic.Size = New System.Drawing.Size(24, 24)
        Me.BtnTransferirLic.TabIndex = 6
        Me.BtnTransferirLic.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnTransferirLic.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.BtnTransferirLic, resources.GetString("BtnTransferirLic.ToolTip"))
        Me.BtnTransferirLic.UseVisualStyleBackColor = True
        '
        'BtnAyuda
        '
        Me.BtnAyuda.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAyuda.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnAyuda.FlatAppearance.BorderSize = 0
        Me.BtnAyuda.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnAyuda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAyuda.Image = Global.ExcelAddIn1.My.Resources.Resources.help
        Me.BtnAyuda.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnAyuda.Location = New System.Drawing.Point(359, 3)
        Me.BtnAyuda.Name = "BtnAyuda"
        Me.BtnAyuda.Size = New System.Drawing.Size(24, 24)
        Me.BtnAyuda.TabIndex = 5
        Me.BtnAyuda.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAyuda.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.BtnAyuda, "Ayuda")
        Me.BtnAyuda.UseVisualStyleBackColor = True
        '
        'BtnAcercaDe
        '
        Me.BtnAcercaDe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAcercaDe.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnAcercaDe.FlatAppearance.BorderSize = 0
        Me.BtnAcercaDe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnAcercaDe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAcercaDe.Image = Global.ExcelAddIn1.My.Resources.Resources.info_16
        Me.BtnAcercaDe.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnAcercaDe.Location = New System.Drawing.Point(332, 3)
        Me.BtnAcercaDe.Name = "BtnAcercaDe"
        Me.BtnAcercaDe.Size = New System.Drawing.Size(24, 24)
        Me.BtnAcercaDe.TabIndex = 4
        Me.BtnAcercaDe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAcercaDe.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.BtnAcercaDe, "Acerca de")
        Me.BtnAcercaDe.UseVisualStyleBackColor = True
        '
        'BtnActivar
        '
        Me.BtnActivar.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnActivar.FlatAppearance.BorderSize = 0
        Me.BtnActivar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnActivar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnActivar.Image = Global.ExcelAddIn1.My.Resources.Resources.key_3_16
        Me.BtnActivar.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnActivar.Location = New System.Drawing.Point(176, 3)
        Me.BtnActivar.Name = "BtnActivar"
        Me.BtnActivar.Size = New System.Drawing.Size(75, 24)
        Me.BtnActivar.TabIndex = 3
        Me.BtnActivar.Text = " Activar"
        Me.BtnActivar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnActivar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.BtnActivar, "Active la copia de este producto")
        Me.BtnActivar.UseVisualStyleBackColor = True
        Me.BtnActivar.Visible = False
        '
        'BtnCrearGrupo
        '
        Me.BtnCrearGrupo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnCrearGrupo.FlatAppearance.BorderSize = 0
        Me.BtnCrearGrupo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCrearGrupo.Image = Global.ExcelAddIn1.My.Resources.Resources.grupo
        Me.BtnCrearGrupo.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnCrearGrupo.Location = New System.Drawing.Point(3, 3)
        Me.BtnCrearGrupo.Name = "BtnCrearGrupo"
        Me.BtnCrearGrupo.Size = New System.Drawing.Size(170, 24)
        Me.BtnCrearGrupo.TabIndex = 2
        Me.BtnCrearGrupo.Text = " Crear nuevo grupo de hojas"
        Me.BtnCrearGrupo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCrearGrupo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.BtnCrearGrupo, "haga clic aquí para  crear nuevo grupo de hojas")
        Me.BtnCrearGrupo.UseVisualStyleBackColor = True
        '
        'MenuCarpetas
        '
        Me.MenuCarpetas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemRenombrar, Me.ItemEditarDescripcion, Me.ItemEstablecerColor, Me.ItemQuitarColor, Me.ItemEliminar})
        Me.MenuCarpetas.Name = "menuCarpetas"
        Me.MenuCarpetas.Size = New System.Drawing.Size(249, 114)
        '
        'ItemRenombrar
        '
        Me.ItemRenombrar.Name = "ItemRenombrar"
        Me.ItemRenombrar.Size = New System.Drawing.Size(248, 22)
        Me.ItemRenombrar.Text = "Renombrar grupo..."
        '
        'ItemEditarDescripcion
        '
        Me.ItemEditarDescripcion.Name = "ItemEditarDescripcion"
        Me.ItemEditarDescripcion.Size = New System.Drawing.Size(248, 22)
        Me.ItemEditarDescripcion.Text = "Editar descripción del grupo..."
        '
        'ItemEstablecerColor
        '
        Me.ItemEstablecerColor.Name = "ItemEstablecerColor"
        Me.ItemEstablecerColor.Size = New System.Drawing.Size(248, 22)
        Me.ItemEstablecerColor.Text = "Establecer color a grupo de hojas"
        '
        'ItemQuitarColor
        '
        Me.ItemQuitarColor.Name = "ItemQuitarColor"
        Me.ItemQuitarColor.Size = New System.Drawing.Size(248, 22)
        Me.ItemQuitarColor.Text = "Quitar color a grupo de hojas"
        '
        'ItemEliminar
        '
        Me.ItemEliminar.Name = "ItemEliminar"
        Me.ItemEliminar.Size = New System.Drawing.Size(248, 22)
        Me.ItemEliminar.Text = "Eliminar grupo"
        '
        'MenuHojas
        '
        Me.MenuHojas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemRenombrarHoja, Me.ItemSacarDeCarpeta, Me.ItemDuplicarHoja, Me.ItemEliminarHoja})
        Me.MenuHojas.Name = "menuHojas"
        Me.MenuHojas.Size = New System.Drawing.Size(220, 92)
        '
        'ItemRenombrarHoja
        '
        Me.ItemRenombrarHoja.Name = "ItemRenombrarHoja"
        Me.ItemRenombrarHoja.Size = New System.Drawing.Size(219, 22)
        Me.ItemRenombrarHoja.Text = "Cambiar nombre de la hoja"
        '
        'ItemSacarDeCarpeta
        '
        Me.ItemSacarDeCarpeta.Name = "ItemSacarDeCarpeta"
        Me.ItemSacarDeCarpeta.Size = New System.Drawing.Size(219, 22)
        Me.ItemSacarDeCarpeta.Text = "Sacar hoja de este grupo"
        '
        'ItemDuplicarHoja
        '
        Me.ItemDuplicarHoja.Name = "ItemDuplicarHoja"
        Me.ItemDuplicarHoja.Size = New System.Drawing.Size(219, 22)
        Me.ItemDuplicarHoja.Text = "Duplicar hoja en este grupo"
        '
        'ItemEliminarHoja
        '
        Me.ItemEliminarHoja.Name = "ItemEliminarHoja"
        Me.ItemEliminarHoja.Size = New System.Drawing.Size(219, 22)
        Me.ItemEliminarHoja.Text = "Eliminar hoja del Libro"
        '
        'MenuHojasSueltas
        '
        Me.MenuHojasSueltas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemAsignarHojaAGrupo, Me.ItemRenombrarHojaSuelta, Me.ItemDuplicarHojaSuelta, Me.ItemEliminarHojaSuelta})
        Me.MenuHojasSueltas.Name = "menuHojasSueltas"
        Me.MenuHojasSueltas.Size = New System.Drawing.Size(219, 92)
        '
        'ItemAsignarHojaAGrupo
        '
        Me.ItemAsignarHojaAGrupo.Name = "ItemAsignarHojaAGrupo"
        Me.ItemAsignarHojaAGrupo.Size = New System.Drawing.Size(218, 22)
        Me.ItemAsignarHojaAGrupo.Text = "Asignar hoja a grupo"
        '
        'ItemRenombrarHojaSuelta
        '
        Me.ItemRenombrarHojaSuelta.Name = "ItemRenombrarHojaSuelta"
        Me.ItemRenombrarHojaSuelta.Size = New System.Drawing.Size(218, 22)
        Me.ItemRenombrarHojaSuelta.Text = "Cambiar nombre de la hoja"
        '
        'ItemDuplicarHojaSuelta
        '
        Me.ItemDuplicarHojaSuelta.Name = "ItemDuplicarHojaSuelta"
        Me.ItemDuplicarHojaSuelta.Size = New System.Drawing.Size(218, 22)
        Me.ItemDuplicarHojaSuelta.Text = "Duplicar hoja"
        '
        'ItemEliminarHojaSuelta
        '
        Me.ItemEliminarHojaSuelta.Name = "ItemEliminarHojaSuelta"
        Me.ItemEliminarHojaSuelta.Size = New System.Drawing.Size(218, 22)
        Me.ItemEliminarHojaSuelta.Text = "Eliminar hoja del Libro"
        '
        'MenuRaiz
        '
        Me.MenuRaiz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemCrearGrupoRaiz, Me.ItemEliminarTodasLasCarpetas})
        Me.MenuRaiz.Name = "menuRaiz"
        Me.MenuRaiz.Size = New System.Drawing.Size(221, 48)
        '
        'ItemCrearGrupoRaiz
        '
        Me.ItemCrearGrupoRaiz.Name = "ItemCrearGrupoRaiz"
        Me.ItemCrearGrupoRaiz.Size = New System.Drawing.Size(220, 22)
        Me.ItemCrearGrupoRaiz.Text = "Crear nuevo grupo de hojas"
        '
        'ItemEliminarTodasLasCarpetas
        '
        Me.ItemEliminarTodasLasCarpetas.Name = "ItemEliminarTodasLasCarpetas"
        Me.ItemEliminarTodasLasCarpetas.Size = New System.Drawing.Size(220, 22)
        Me.ItemEliminarTodasLasCarpetas.Text = "Eliminar todos los grupos"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'MiPanelControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "MiPanelControl"
        Me.Size = New System.Drawing.Size(390, 709)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.MenuCarpetas.ResumeLayout(False)
        Me.MenuHojas.ResumeLayout(False)
        Me.MenuHojasSueltas.ResumeLayout(False)
        Me.MenuRaiz.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
    Friend WithEvents TreeView1 As Windows.Forms.TreeView
    Friend WithEvents BtnCrearGrupo As Windows.Forms.Button
    Friend WithEvents ImageList1 As Windows.Forms.ImageList
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents MenuCarpetas As Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemRenombrar As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemEliminar As Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHojas As Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemSacarDeCarpeta As Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHojasSueltas As Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemAsignarHojaAGrupo As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemRenombrarHoja As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemRenombrarHojaSuelta As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemEliminarHoja As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemEliminarHojaSuelta As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemDuplicarHoja As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemDuplicarHojaSuelta As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemEstablecerColor As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemQuitarColor As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColorDialog1 As Windows.Forms.ColorDialog
    Friend WithEvents ItemEditarDescripcion As Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDescripcion As Windows.Forms.Label
    Friend WithEvents MenuRaiz As Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemCrearGrupoRaiz As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemEliminarTodasLasCarpetas As Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtnActivar As Windows.Forms.Button
    Friend WithEvents BtnAcercaDe As Windows.Forms.Button
    Friend WithEvents BtnAyuda As Windows.Forms.Button
    Friend WithEvents ToolTip1 As Windows.Forms.ToolTip
    Friend WithEvents BtnTransferirLic As Windows.Forms.Button
End Class

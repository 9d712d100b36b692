<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAcerca
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAcerca))
        Me.lblAECI = New System.Windows.Forms.Label()
        Me.lblInfoActivacion = New System.Windows.Forms.Label()
        Me.LinkLabelUrl = New System.Windows.Forms.LinkLabel()
        Me.lblSitioWeb = New System.Windows.Forms.Label()
        Me.TxtIdDelProducto = New System.Windows.Forms.TextBox()
        Me.lblCorreo = New System.Windows.Forms.Label()
        Me.lblDesarrollado = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblTituloApp = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblActualizar1 = New System.Windows.Forms.Label()
        Me.LblActualizar2 = New System.Windows.Forms.Label()
        Me.LblActualizar3 = New System.Windows.Forms.Label()
        Me.LblActualizar4 = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'lblAECI
        '
        Me.lblAECI.AutoSize = True
        Me.lblAECI.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAECI.Location = New System.Drawing.Point(12, 216)
        Me.lblAECI.Name = "lblAECI"
        Me.lblAECI.Size = New System.Drawing.Size(99, 15)
        Me.lblAECI.TabIndex = 31
        Me.lblAECI.Text = "PririRio.com"
        '
        'lblInfoActivacion
        '
        Me.lblInfoActivacion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfoActivacion.Location = New System.Drawing.Point(12, 150)
        Me.lblInfoActivacion.Name = "lblInfoActivacion"
        Me.lblInfoActivacion.Size = New System.Drawing.Size(396, 27)
        Me.lblInfoActivacion.TabIndex = 30
        Me.lblInfoActivacion.Text = "Producto activado con una licencia de uso."
        '
        'LinkLabelUrl
        '
        Me.LinkLabelUrl.AutoSize = True
        Me.LinkLabelUrl.Location = New System.Drawing.Point(13, 262)
        Me.LinkLabelUrl.Name = "LinkLabelUrl"
        Me.LinkLabelUrl.Size = New System.Drawing.Size(144, 13)
        Me.LinkLabelUrl.TabIndex = 29
        Me.LinkLabelUrl.TabStop = True
        Me.LinkLabelUrl.Text = "https://www.priririo.com"
        '
        'lblSitioWeb
        '
        Me.lblSitioWeb.AutoSize = True
        Me.lblSitioWeb.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSitioWeb.Location = New System.Drawing.Point(12, 245)
        Me.lblSitioWeb.Name = "lblSitioWeb"
        Me.lblSitioWeb.Size = New System.Drawing.Size(64, 15)
        Me.lblSitioWeb.TabIndex = 28
        Me.lblSitioWeb.Text = "Sitio Web:"
        '
        'TxtIdDelProducto
        '
        Me.TxtIdDelProducto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtIdDelProducto.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtIdDelProducto.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtIdDelProducto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TxtIdDelProducto.Location = New System.Drawing.Point(15, 131)
        Me.TxtIdDelProducto.Name = "TxtIdDelProducto"
        Me.TxtIdDelProducto.ReadOnly = True
        Me.TxtIdDelProducto.Size = New System.Drawing.Size(396, 16)
        Me.TxtIdDelProducto.TabIndex = 27
        Me.TxtIdDelProducto.TabStop = False
        Me.TxtIdDelProducto.Text = "Id del Producto:"
        '
        'lblCorreo
        '
        Me.lblCorreo.AutoSize = True
        Me.lblCorreo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCorreo.Location = New System.Drawing.Point(12, 200)
        Me.lblCorreo.Name = "lblCorreo"
        Me.lblCorreo.Size = New System.Drawing.Size(141, 13)
        Me.lblCorreo.TabIndex = 26
        Me.lblCorreo.Text = "contacto@priririo.com"
        '
        'lblDesarrollado
        '
        Me.lblDesarrollado.AutoSize = True
        Me.lblDesarrollado.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesarrollado.Location = New System.Drawing.Point(12, 183)
        Me.lblDesarrollado.Name = "lblDesarrollado"
        Me.lblDesarrollado.Size = New System.Drawing.Size(172, 15)
        Me.lblDesarrollado.TabIndex = 24
        Me.lblDesarrollado.Text = "Desarrollado por Welvetia Synovik"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(12, 40)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(45, 13)
        Me.lblVersion.TabIndex = 25
        Me.lblVersion.Text = "Versión"
        '
        'lblTituloApp
        '
        Me.lblTituloApp.AutoSize = True
        Me.lblTituloApp.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTituloApp.Location = New System.Drawing.Point(12, 18)
        Me.lblTituloApp.Name = "lblTituloApp"
        Me.lblTituloApp.Size = New System.Drawing.Size(153, 21)
        Me.lblTituloApp.TabIndex = 23
        Me.lblTituloApp.Text = "PRIRONOR Sheet Manager"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(410, 66)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'LblActualizar1
        '
        Me.LblActualizar1.AutoSize = True
        Me.LblActualizar1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblActualizar1.Location = New System.Drawing.Point(210, 207)
        Me.LblActualizar1.Name = "LblActualizar1"
        Me.LblActualizar1.Size = New System.Drawing.Size(201, 15)
        Me.LblActualizar1.TabIndex = 32
        Me.LblActualizar1.Text = "Se ha encontrado una actualizacón:"
        Me.LblActualizar1.Visible = False
        '
        'LblActualizar2
        '
        Me.LblActualizar2.AutoSize = True
        Me.LblActualizar2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblActualizar2.Location = New System.Drawing.Point(210, 227)
        Me.LblActualizar2.Name = "LblActualizar2"
        Me.LblActualizar2.Size = New System.Drawing.Size(79, 13)
        Me.LblActualizar2.TabIndex = 33
        Me.LblActualizar2.Text = "Versión actual"
        Me.LblActualizar2.Visible = False
        '
        'LblActualizar3
        '
        Me.LblActualizar3.AutoSize = True
        Me.LblActualizar3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblActualizar3.Location = New System.Drawing.Point(210, 243)
        Me.LblActualizar3.Name = "LblActualizar3"
        Me.LblActualizar3.Size = New System.Drawing.Size(103, 13)
        Me.LblActualizar3.TabIndex = 34
        Me.LblActualizar3.Text = "Versión disponible"
        Me.LblActualizar3.Visible = False
        '
        'LblActualizar4
        '
        Me.LblActualizar4.AutoSize = True
        Me.LblActualizar4.Location = New System.Drawing.Point(210, 262)
        Me.LblActualizar4.Name = "LblActualizar4"
        Me.LblActualizar4.Size = New System.Drawing.Size(150, 13)
        Me.LblActualizar4.TabIndex = 35
        Me.LblActualizar4.TabStop = True
        Me.LblActualizar4.Text = "Descargar versión actualizada"
        Me.LblActualizar4.Visible = False
        '
        'FrmAcerca
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 301)
        Me.Controls.Add(Me.LblActualizar4)
        Me.Controls.Add(Me.LblActualizar3)
        Me.Controls.Add(Me.LblActualizar2)
        Me.Controls.Add(Me.LblActualizar1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblAECI)
        Me.Controls.Add(Me.lblInfoActivacion)
        Me.Controls.Add(Me.LinkLabelUrl)
        Me.Controls.Add(Me.lblSitioWeb)
        Me.Controls.Add(Me.TxtIdDelProducto)
        Me.Controls.Add(Me.lblCorreo)
        Me.Controls.Add(Me.lblDesarrollado)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblTituloApp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAcerca"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Acerca de"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblAECI As Label
    Friend WithEvents lblInfoActivacion As Label
    Friend WithEvents LinkLabelUrl As LinkLabel
    Friend WithEvents lblSitioWeb As Label
    Friend WithEvents TxtIdDelProducto As TextBox
    Friend WithEvents lblCorreo As Label
    Friend WithEvents lblDesarrollado As Label
    Friend WithEvents lblVersion As Label
    Friend WithEvents lblTituloApp As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents LblActualizar1 As Label
    Friend WithEvents LblActualizar2 As Label
    Friend WithEvents LblActualizar3 As Label
    Friend WithEvents LblActualizar4 As LinkLabel
End Class

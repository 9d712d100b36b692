<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenciaUso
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenciaUso))
        Me.txtActivarApp = New System.Windows.Forms.TextBox()
        Me.BtnAceptar = New System.Windows.Forms.Button()
        Me.BtnCancelar = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RbIrAComprarLic = New System.Windows.Forms.RadioButton()
        Me.RbIngresarCodigo = New System.Windows.Forms.RadioButton()
        Me.RbIniciarPrueba = New System.Windows.Forms.RadioButton()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtActivarApp
        '
        Me.txtActivarApp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtActivarApp.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtActivarApp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActivarApp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtActivarApp.Location = New System.Drawing.Point(12, 12)
        Me.txtActivarApp.Multiline = True
        Me.txtActivarApp.Name = "txtActivarApp"
        Me.txtActivarApp.ReadOnly = True
        Me.txtActivarApp.ShortcutsEnabled = False
        Me.txtActivarApp.Size = New System.Drawing.Size(360, 38)
        Me.txtActivarApp.TabIndex = 7
        Me.txtActivarApp.TabStop = False
        Me.txtActivarApp.Text = "Gracias por MT Sheet Manager para administrar eficientemente la información del l" &
    "ibro, mediante la creación grupos de hojas."
        '
        'BtnAceptar
        '
        Me.BtnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAceptar.Location = New System.Drawing.Point(222, 188)
        Me.BtnAceptar.Name = "BtnAceptar"
        Me.BtnAceptar.Size = New System.Drawing.Size(75, 25)
        Me.BtnAceptar.TabIndex = 9
        Me.BtnAceptar.Text = "&Aceptar"
        Me.BtnAceptar.UseVisualStyleBackColor = True
        '
        'BtnCancelar
        '
        Me.BtnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancelar.Location = New System.Drawing.Point(302, 188)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancelar.TabIndex = 10
        Me.BtnCancelar.Text = "&Cancelar"
        Me.BtnCancelar.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RbIrAComprarLic)
        Me.GroupBox2.Controls.Add(Me.RbIngresarCodigo)
        Me.GroupBox2.Controls.Add(Me.RbIniciarPrueba)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 56)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(365, 116)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Elija lo que desea hacer a continuación:"
        '
        'RbIrAComprarLic
        '
        Me.RbIrAComprarLic.Location = New System.Drawing.Point(17, 66)
        Me.RbIrAComprarLic.Name = "RbIrAComprarLic"
        Me.RbIrAComprarLic.Size = New System.Drawing.Size(329, 39)
        Me.RbIrAComprarLic.TabIndex = 4
        Me.RbIrAComprarLic.Text = "Usar sin las características avanzadas e ir a nuestro sitio web a comprar una lice" &
    "ncia para su uso sin limitaciones."
        Me.RbIrAComprarLic.UseVisualStyleBackColor = True
        '
        'RbIngresarCodigo
        '
        Me.RbIngresarCodigo.AutoSize = True
        Me.RbIngresarCodigo.Location = New System.Drawing.Point(17, 49)
        Me.RbIngresarCodigo.Name = "RbIngresarCodigo"
        Me.RbIngresarCodigo.Size = New System.Drawing.Size(290, 17)
        Me.RbIngresarCodigo.TabIndex = 3
        Me.RbIngresarCodigo.Text = "Activar la APP ingresando un código de licencia de uso."
        Me.RbIngresarCodigo.UseVisualStyleBackColor = True
        '
        'RbIniciarPrueba
        '
        Me.RbIniciarPrueba.AutoSize = True
        Me.RbIniciarPrueba.Checked = True
        Me.RbIniciarPrueba.Location = New System.Drawing.Point(17, 25)
        Me.RbIniciarPrueba.Name = "RbIniciarPrueba"
        Me.RbIniciarPrueba.Size = New System.Drawing.Size(279, 17)
        Me.RbIniciarPrueba.TabIndex = 2
        Me.RbIniciarPrueba.TabStop = True
        Me.RbIniciarPrueba.Text = "Iniciar un periodo de prueba de esta APP por 15 días."
        Me.RbIniciarPrueba.UseVisualStyleBackColor = True
        '
        'frmLicenciaUso
        '
        Me.AcceptButton = Me.BtnAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancelar
        Me.ClientSize = New System.Drawing.Size(384, 223)
        Me.Controls.Add(Me.txtActivarApp)
        Me.Controls.Add(Me.BtnAceptar)
        Me.Controls.Add(Me.BtnCancelar)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicenciaUso"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MT Sheet Manager: Licencia de uso de aplicación"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtActivarApp As TextBox
    Friend WithEvents BtnAceptar As Button
    Friend WithEvents BtnCancelar As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RbIrAComprarLic As RadioButton
    Friend WithEvents RbIngresarCodigo As RadioButton
    Friend WithEvents RbIniciarPrueba As RadioButton
End Class

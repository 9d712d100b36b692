<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOpcionesTransferencia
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOpcionesTransferencia))
        Me.txtActivarApp = New System.Windows.Forms.TextBox()
        Me.BtnAceptar = New System.Windows.Forms.Button()
        Me.BtnCancelar = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RbEliminarActivacion = New System.Windows.Forms.RadioButton()
        Me.RbMarcarActivacion = New System.Windows.Forms.RadioButton()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtActivarApp
        '
        Me.txtActivarApp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtActivarApp.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtActivarApp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActivarApp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtActivarApp.Location = New System.Drawing.Point(10, 10)
        Me.txtActivarApp.Multiline = True
        Me.txtActivarApp.Name = "txtActivarApp"
        Me.txtActivarApp.ReadOnly = True
        Me.txtActivarApp.ShortcutsEnabled = False
        Me.txtActivarApp.Size = New System.Drawing.Size(360, 38)
        Me.txtActivarApp.TabIndex = 25
        Me.txtActivarApp.TabStop = False
        Me.txtActivarApp.Text = "¿Desea transferir la licencia de uso que tiene de esta aplicación de esta computa" &
    "dora a otra posteriormente?"
        '
        'BtnAceptar
        '
        Me.BtnAceptar.Location = New System.Drawing.Point(220, 202)
        Me.BtnAceptar.Name = "BtnAceptar"
        Me.BtnAceptar.Size = New System.Drawing.Size(75, 25)
        Me.BtnAceptar.TabIndex = 3
        Me.BtnAceptar.Text = "&Aceptar"
        Me.BtnAceptar.UseVisualStyleBackColor = True
        '
        'BtnCancelar
        '
        Me.BtnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancelar.Location = New System.Drawing.Point(300, 202)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancelar.TabIndex = 4
        Me.BtnCancelar.Text = "&Cancelar"
        Me.BtnCancelar.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RbEliminarActivacion)
        Me.GroupBox2.Controls.Add(Me.RbMarcarActivacion)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 54)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(365, 142)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Elija lo que desea hacer a continuación:"
        '
        'RbEliminarActivacion
        '
        Me.RbEliminarActivacion.Location = New System.Drawing.Point(19, 63)
        Me.RbEliminarActivacion.Name = "RbEliminarActivacion"
        Me.RbEliminarActivacion.Size = New System.Drawing.Size(340, 66)
        Me.RbEliminarActivacion.TabIndex = 2
        Me.RbEliminarActivacion.Text = resources.GetString("RbEliminarActivacion.Text")
        Me.RbEliminarActivacion.UseVisualStyleBackColor = True
        '
        'RbMarcarActivacion
        '
        Me.RbMarcarActivacion.Checked = True
        Me.RbMarcarActivacion.Location = New System.Drawing.Point(19, 16)
        Me.RbMarcarActivacion.Name = "RbMarcarActivacion"
        Me.RbMarcarActivacion.Size = New System.Drawing.Size(340, 51)
        Me.RbMarcarActivacion.TabIndex = 1
        Me.RbMarcarActivacion.TabStop = True
        Me.RbMarcarActivacion.Text = "Marcar esta licencia para su futuro uso en otra PC (puede seguir usando la aplica" &
    "ción aquí mientras no active la aplicación en otra PC con el código de activació" &
    "n)."
        Me.RbMarcarActivacion.UseVisualStyleBackColor = True
        '
        'FrmOpcionesTransferencia
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 236)
        Me.Controls.Add(Me.txtActivarApp)
        Me.Controls.Add(Me.BtnAceptar)
        Me.Controls.Add(Me.BtnCancelar)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOpcionesTransferencia"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Opciones de transferencia de licencia"
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtActivarApp As TextBox
    Friend WithEvents BtnAceptar As Button
    Friend WithEvents BtnCancelar As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RbEliminarActivacion As RadioButton
    Friend WithEvents RbMarcarActivacion As RadioButton
End Class

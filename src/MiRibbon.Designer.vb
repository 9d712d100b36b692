Partial Class MiRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.btnMostrarOcultar = Me.Factory.CreateRibbonToggleButton
        Me.Tab1.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.ControlId.OfficeId = "TabHome"
        Me.Tab1.Groups.Add(Me.Group1)
        Me.Tab1.Label = "TabHome"
        Me.Tab1.Name = "Tab1"
        Me.Tab1.Position = Me.Factory.RibbonPosition.BeforeOfficeId("GroupClipboard")
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.btnMostrarOcultar)
        Me.Group1.Label = "PRIRONOR Excel Tools"
        Me.Group1.Name = "Group1"
        '
        'btnMostrarOcultar
        '
        Me.btnMostrarOcultar.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnMostrarOcultar.Image = My.Resources.Resources.grupos32
        Me.btnMostrarOcultar.Label = "PRIRONOR Sheet Manager"
        Me.btnMostrarOcultar.Name = "btnMostrarOcultar"
        Me.btnMostrarOcultar.OfficeImageId = "GroupWorksheets"
        Me.btnMostrarOcultar.ScreenTip = "PRIRONOR Sheet Manager"
        Me.btnMostrarOcultar.ShowImage = True
        Me.btnMostrarOcultar.SuperTip = "PRIRONOR Sheet Manager, es un potente complemento para Microsoft Excel que permite adm" &
    "inistrar hojas de calculo dentro de un libro."
        '
        'MiRibbon
        '
        Me.Name = "MiRibbon"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.Tab1)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnMostrarOcultar As Microsoft.Office.Tools.Ribbon.RibbonToggleButton
End Class

Partial Class ThisRibbonCollection

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property MiRibbon() As MiRibbon
        Get
            Return Me.GetRibbon(Of MiRibbon)()
        End Get
    End Property
End Class

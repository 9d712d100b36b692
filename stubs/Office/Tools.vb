' Stand-in for the VSTO runtime (Microsoft.Office.Tools, Microsoft.Office.Tools.Excel and
' Microsoft.VisualStudio.Tools.Applications.Runtime), not the real one: the add-in's life cycle as Office
' drives it, and the custom task panes that Office shows beside each Excel window.

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    ''' <summary>Marca la clase que Office crea al cargar el complemento.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute

        Public Sub New(ordinal As Integer)
            Me.Ordinal = ordinal
        End Sub

        Public ReadOnly Property Ordinal As Integer
    End Class

    ''' <summary>Lo que Office llama, en este orden, al cargar y al descargar el complemento.</summary>
    Public Interface IEntryPoint
        Sub Initialize()
        Sub InitializeDataBindings()
        Sub FinishInitialization()
        Sub OnShutdown()
    End Interface

End Namespace

Namespace Microsoft.Office.Tools

    ''' <summary>Datos en caché del documento; un complemento de aplicación no tiene ninguno.</summary>
    Public Interface ICachedDataHost
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(hostItem As Object)
        Sub StartCaching(hostItem As Object, memberName As String)
        Sub StopCaching(hostItem As Object, memberName As String)
        Function IsCached(hostItem As Object, memberName As String) As Boolean
        Function NeedsFill(hostItem As Object, memberName As String) As Boolean
    End Interface

    Public MustInherit Class AddInBase
        Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Private ReadOnly proveedor As IServiceProvider

        Protected Sub New(factory As Microsoft.Office.Tools.Excel.ApplicationFactory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            proveedor = serviceProvider
        End Sub

        Protected ReadOnly Property DataHost As ICachedDataHost
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>El objeto del programa anfitrión, p. ej. la Application de Excel.</summary>
        Protected Function GetHostItem(Of T)(type As Type, primaryCookie As String) As T
            Return CType(proveedor.GetService(type), T)
        End Function

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Protected Sub BeginInit()
        End Sub

        Protected Sub EndInit()
        End Sub

        Private Sub IEntryPoint_Initialize() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.Initialize
            Initialize()
        End Sub

        Private Sub IEntryPoint_InitializeDataBindings() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.InitializeDataBindings
            InitializeDataBindings()
        End Sub

        Private Sub IEntryPoint_FinishInitialization() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.FinishInitialization
            FinishInitialization()
        End Sub

        Private Sub IEntryPoint_OnShutdown() Implements Microsoft.VisualStudio.Tools.Applications.Runtime.IEntryPoint.OnShutdown
            OnShutdown()
        End Sub
    End Class

    ''' <summary>Un panel de tareas: el control del complemento junto a una ventana de Excel.</summary>
    Public Class CustomTaskPane
        Public Event VisibleChanged As EventHandler
        Public Event DockPositionChanged As EventHandler

        Private visiblePanel As Boolean
        Private posicion As MsoCTPDockPosition = MsoCTPDockPosition.msoCTPDockPositionRight
        Private barraFlotante As CommandBar

        Friend Sub New(control As UserControl, title As String, window As Object)
            Me.Control = control
            Me.Title = title
            Me.Window = window
        End Sub

        Public ReadOnly Property Control As UserControl
        Public ReadOnly Property Title As String
        Public ReadOnly Property Window As Object

        Public Property Visible As Boolean
            Get
                Return visiblePanel
            End Get
            Set(value As Boolean)
                If value = visiblePanel Then Return
                visiblePanel = value
                RaiseEvent VisibleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The setter sets the control's width whatever the dock position. In Office, setting Width
        ''' on a pane docked at the top or bottom throws.
        ''' </summary>
        Public Property Width As Integer
            Get
                Return Control.Width
            End Get
            Set(value As Integer)
                Control.Width = value
            End Set
        End Property

        ''' <summary>
        ''' The setter always sets the control's height. In Office, setting Height on a pane docked
        ''' at the left or right throws.
        ''' </summary>
        Public Property Height As Integer
            Get
                Return Control.Height
            End Get
            Set(value As Integer)
                Control.Height = value
            End Set
        End Property

        ''' <summary>Un panel flotante tiene una barra de comandos con su título, que guarda su posición.</summary>
        Public Property DockPosition As MsoCTPDockPosition
            Get
                Return posicion
            End Get
            Set(value As MsoCTPDockPosition)
                If value = posicion Then Return
                posicion = value
                QuitarBarraFlotante()
                If value = MsoCTPDockPosition.msoCTPDockPositionFloating Then barraFlotante = Barras.Agregar(Title)
                RaiseEvent DockPositionChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private ReadOnly Property Barras As CommandBars
            Get
                Return CType(Window, Microsoft.Office.Interop.Excel.Window).Parent.Application.CommandBars
            End Get
        End Property

        Friend Sub QuitarBarraFlotante()
            If barraFlotante IsNot Nothing Then Barras.Quitar(barraFlotante)
            barraFlotante = Nothing
        End Sub

        ''' <summary>La barra de comandos del panel flotante, o Nothing si está acoplado.</summary>
        Public ReadOnly Property BarraFlotanteDelPanel As CommandBar
            Get
                Return barraFlotante
            End Get
        End Property
    End Class

    Public Class CustomTaskPaneCollection
        Implements IDisposable

        ''' <summary>Avisa al programa anfitrión de que un panel se agregó o se quitó.</summary>
        Public Event PanelesCambiados As EventHandler

        Private ReadOnly paneles As New List(Of CustomTaskPane)

        Public Function Add(control As UserControl, title As String, window As Object) As CustomTaskPane
            Dim panel As New CustomTaskPane(control, title, window)
            paneles.Add(panel)
            RaiseEvent PanelesCambiados(Me, EventArgs.Empty)
            Return panel
        End Function

        Public Sub Remove(customTaskPane As CustomTaskPane)
            customTaskPane.QuitarBarraFlotante()
            paneles.Remove(customTaskPane)
            RaiseEvent PanelesCambiados(Me, EventArgs.Empty)
            customTaskPane.Control.Dispose()
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As CustomTaskPane
            Get
                Return paneles(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return paneles.Count
            End Get
        End Property

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each panel In paneles.ToList()
                Remove(panel)
            Next
        End Sub
    End Class

    ''' <summary>Etiquetas inteligentes; Excel ya no las usa y el complemento no registra ninguna.</summary>
    Public Class SmartTagCollection
        Implements IDisposable

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Excel

    ''' <summary>Lo que Office entrega al complemento para crear sus objetos.</summary>
    Public Class ApplicationFactory
        Private ReadOnly fabricaCintas As New Microsoft.Office.Tools.Ribbon.RibbonFactory()

        ''' <summary>Los paneles del complemento, que el programa anfitrión muestra junto a cada ventana.</summary>
        Public ReadOnly Property Paneles As Microsoft.Office.Tools.CustomTaskPaneCollection

        Public Function CreateCustomTaskPaneCollection(host As Object, hostItem As Object, primaryCookie As String, identifier As String, container As Object) As Microsoft.Office.Tools.CustomTaskPaneCollection
            _Paneles = New Microsoft.Office.Tools.CustomTaskPaneCollection()
            Return _Paneles
        End Function

        Public Function CreateSmartTagCollection(host As Object, hostItem As Object, primaryCookie As String, identifier As String, container As Object) As Microsoft.Office.Tools.SmartTagCollection
            Return New Microsoft.Office.Tools.SmartTagCollection()
        End Function

        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return fabricaCintas
        End Function
    End Class

End Namespace

' Stand-in for Excel itself (the host program), not the real one: it starts as Excel does, loads the
' add-in as Office does and shows each Excel window with the add-in's ribbon group, the sheet tabs and
' the task panes, with menus for what an Excel user does that the add-in listens to.
'
'   mono Excel.exe <ruta de ExcelAddIn1.dll> [archivos de libro]
'
' Archivo de libro (formato propio de este sustituto, texto UTF-8, una línea por dato):
'   [Nombre]            empieza una hoja, en el orden del libro; "[Nombre] oculta" o "[Nombre] muyoculta"
'   A1=valor            una celda de la hoja anterior, con su texto
'   Las líneas vacías y las que empiezan con # no cuentan. Ejemplo: una hoja ___ConfigTree muyoculta con
'   A1=Ventas, B1=Descripción, C1=Hoja1 es un libro con el grupo Ventas que contiene Hoja1.

Public Module Programa
    <STAThread>
    Public Sub Main(args As String())
        System.Windows.Forms.Application.EnableVisualStyles()
        Dim anfitrion = ExcelSustituto.Iniciar(args(0), args.Skip(1))
        System.Windows.Forms.Application.Run(anfitrion.Contexto)
    End Sub
End Module

Public Class ExcelSustituto
    Implements IServiceProvider, IDisposable

    Public ReadOnly Property Aplicacion As New Excel.Application()
    Public ReadOnly Property Fabrica As New Microsoft.Office.Tools.Excel.ApplicationFactory()
    Public ReadOnly Property Cintas As New List(Of Microsoft.Office.Tools.Ribbon.RibbonBase)
    Public ReadOnly Property Ventanas As New Dictionary(Of Excel.Window, VentanaExcel)
    ''' <summary>Termina el bucle de mensajes cuando se cierra la última ventana.</summary>
    Public ReadOnly Property Contexto As New ApplicationContext()
    Private complemento As IEntryPoint
    Private licencias As ServidorLocal

    Private Sub New()
        AddHandler Aplicacion.VentanaAbierta, AddressOf AbrirVentana
    End Sub

    ''' <summary>
    ''' Excel arranca con un libro nuevo, o con los archivos dados; el servidor de licencias sustituto de su
    ''' configuración empieza a atender y luego se carga el complemento.
    ''' </summary>
    Public Shared Function Iniciar(rutaComplemento As String, archivos As IEnumerable(Of String)) As ExcelSustituto
        Dim anfitrion As New ExcelSustituto()
        If archivos.Any() Then
            For Each archivo In archivos
                anfitrion.Abrir(archivo)
            Next
        Else
            anfitrion.Aplicacion.Workbooks.Add()
        End If
        Dim prefijo = ConfigurationManager.AppSettings("ServidorDeLicencias")
        If prefijo IsNot Nothing Then anfitrion.licencias = ServidorDeLicencias.Iniciar(prefijo)
        anfitrion.CargarComplemento(Assembly.LoadFrom(rutaComplemento))
        Return anfitrion
    End Function

    ''' <summary>Como Office: la clase StartupObject, creada con la fábrica y este proveedor de servicios.</summary>
    Private Sub CargarComplemento(ensamblado As Assembly)
        Dim tipo = ensamblado.GetTypes().First(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False))
        complemento = CType(Activator.CreateInstance(tipo, Fabrica, Me), IEntryPoint)
        complemento.Initialize()
        AddHandler Fabrica.Paneles.PanelesCambiados, AddressOf DistribuirPaneles
        complemento.InitializeDataBindings()
        complemento.FinishInitialization()
        Cintas.AddRange(Fabrica.GetRibbonFactory().Cintas(ensamblado))
        For Each ventana In Ventanas.Values
            ventana.MostrarCinta()
        Next
        For Each cinta In Cintas
            cinta.LanzarLoad()
        Next
    End Sub

    Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
        Return If(serviceType Is GetType(Excel.Application), Aplicacion, Nothing)
    End Function

    Private Sub AbrirVentana(Wn As Excel.Window)
        Dim ventana As New VentanaExcel(Me, Wn)
        Ventanas.Add(Wn, ventana)
        Wn.Hwnd = ventana.Handle.ToInt32()
        ventana.Show()
    End Sub

    Friend Sub CerrarVentana(Wn As Excel.Window)
        Ventanas.Remove(Wn)
        If Ventanas.Count = 0 Then Dispose()
    End Sub

    Friend Sub DistribuirPaneles()
        For Each ventana In Ventanas.Values
            ventana.DistribuirPaneles()
        Next
    End Sub

    ''' <summary>Lee un archivo de libro (formato al principio de este archivo) y lo abre: WorkbookOpen.</summary>
    Public Function Abrir(ruta As String) As Excel.Workbook
        Dim libro As New Excel.Workbook(Aplicacion, IO.Path.GetFileNameWithoutExtension(ruta))
        Dim hoja As Excel.Worksheet = Nothing
        Dim ocultas As New Dictionary(Of Excel.Worksheet, Excel.XlSheetVisibility)
        For Each linea In IO.File.ReadAllLines(ruta)
            Dim cabecera = Regex.Match(linea, "^\[(.+)\]\s*(oculta|muyoculta)?\s*$")
            Dim celda = Regex.Match(linea, "^([A-Za-z]+)([0-9]+)=(.*)$")
            If cabecera.Success Then
                hoja = New Excel.Worksheet(libro, cabecera.Groups(1).Value)
                libro.Sheets.Agregar(hoja, libro.Sheets.Count)
                If cabecera.Groups(2).Success Then
                    ocultas(hoja) = If(cabecera.Groups(2).Value = "oculta", Excel.XlSheetVisibility.xlSheetHidden, Excel.XlSheetVisibility.xlSheetVeryHidden)
                End If
            ElseIf celda.Success AndAlso hoja IsNot Nothing Then
                hoja.Range(celda.Groups(1).Value & celda.Groups(2).Value).Value = celda.Groups(3).Value
            End If
        Next
        For Each par In ocultas
            par.Key.Visible = par.Value
        Next
        Return Aplicacion.Workbooks.Open(libro)
    End Function

    ''' <summary>Office avisa al complemento tras cada acción del usuario.</summary>
    Friend Sub TrasAccionDelUsuario()
        Aplicacion.CommandBars.LanzarOnUpdate()
    End Sub

    ''' <summary>Excel se cierra: OnShutdown del complemento y fin del bucle de mensajes.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If complemento Is Nothing Then Return
        complemento.OnShutdown()
        complemento = Nothing
        For Each ventana In Ventanas.Values.ToList()
            ventana.Dispose()
        Next
        licencias?.Dispose()
        Contexto.ExitThread()
    End Sub
End Class

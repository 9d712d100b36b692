' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel), not the real library: workbooks,
' sheets and cells live in memory and behave as Excel does for the members the add-in calls.

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Only xlUp and xlToLeft exist here, and End moves only in these two directions; Excel's
    ''' XlDirection also has xlDown and xlToRight.
    ''' </summary>
    Public Enum XlDirection
        xlUp = -4162
        xlToLeft = -4159
    End Enum

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
    End Enum

    Public Enum XlDeleteShiftDirection
        xlShiftToLeft = -4159
        xlShiftUp = -4162
    End Enum

    Public Class Application
        Public Event NewWorkbook(Wb As Workbook)
        Public Event WorkbookOpen(Wb As Workbook)
        Public Event WindowActivate(Wb As Workbook, Wn As Window)
        Public Event WorkbookBeforeClose(Wb As Workbook, ByRef Cancel As Boolean)
        Public Event WorkbookNewSheet(Wb As Workbook, Sh As Object)
        Public Event SheetBeforeDelete(Sh As Object)
        Public Event SheetActivate(Sh As Object)
        Public Event SheetDeactivate(Sh As Object)
        ''' <summary>Para el programa anfitrión: una ventana nueva, antes de NewWorkbook o WorkbookOpen.</summary>
        Public Event VentanaAbierta(Wn As Window)

        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars()
        ''' <summary>
        ''' ScreenUpdating and DisplayAlerts are only stored, and nothing here reads them, whereas
        ''' Excel uses them to stop redrawing or to skip its prompts.
        ''' </summary>
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Boolean = True
        Public Property EnableEvents As Boolean = True

        Private ventanaActiva As Window
        Public ReadOnly Property ActiveWindow As Window
            Get
                Return ventanaActiva
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return ventanaActiva?.Parent
            End Get
        End Property

        ''' <summary>Activa una ventana como lo hace el usuario al pasar a ella: WindowActivate.</summary>
        Public Sub ActivarVentana(Wn As Window)
            If Wn Is ventanaActiva Then Return
            ventanaActiva = Wn
            ' Only WindowActivate is raised; Excel also raises WindowDeactivate and
            ' WorkbookActivate/WorkbookDeactivate, which this stub does not declare.
            If Wn IsNot Nothing AndAlso EnableEvents Then RaiseEvent WindowActivate(Wn.Parent, Wn)
        End Sub

        Friend Sub AlCrearLibro(Wb As Workbook, abierto As Boolean)
            ventanaActiva = Wb.Windows(1)
            RaiseEvent VentanaAbierta(ventanaActiva)
            If Not EnableEvents Then Return
            If abierto Then
                RaiseEvent WorkbookOpen(Wb)
            Else
                RaiseEvent NewWorkbook(Wb)
            End If
            RaiseEvent WindowActivate(Wb, ventanaActiva)
        End Sub

        Friend Function AntesDeCerrar(Wb As Workbook) As Boolean
            Dim cancelar As Boolean = False
            If EnableEvents Then RaiseEvent WorkbookBeforeClose(Wb, cancelar)
            Return cancelar
        End Function

        Friend Sub AlCerrarLibro(Wb As Workbook)
            If ventanaActiva IsNot Nothing AndAlso ventanaActiva.Parent Is Wb Then
                ventanaActiva = Nothing
                If Workbooks.Count > 0 Then ActivarVentana(Workbooks(Workbooks.Count).Windows(1))
            End If
        End Sub

        Friend Sub AlCambiarHojaActiva(anterior As Worksheet, nueva As Worksheet)
            If Not EnableEvents Then Return
            If anterior IsNot Nothing Then RaiseEvent SheetDeactivate(anterior)
            If nueva IsNot Nothing Then RaiseEvent SheetActivate(nueva)
        End Sub

        Friend Sub AlAgregarHoja(Wb As Workbook, Sh As Worksheet)
            If EnableEvents Then RaiseEvent WorkbookNewSheet(Wb, Sh)
        End Sub

        Friend Sub AntesDeEliminarHoja(Sh As Worksheet)
            If EnableEvents Then RaiseEvent SheetBeforeDelete(Sh)
        End Sub
    End Class

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly app As Application
        Private ReadOnly libros As New List(Of Workbook)
        Private numeroLibro As Integer = 0

        Friend Sub New(app As Application)
            Me.app = app
        End Sub

        ''' <summary>
        ''' Takes only a position from 1, while Excel's Workbooks(Index) also accepts a workbook
        ''' name.
        ''' </summary>
        Default Public ReadOnly Property Item(Index As Integer) As Workbook
            Get
                Return libros(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return libros.Count
            End Get
        End Property

        ''' <summary>Libro nuevo, LibroN con Hoja1..Hoja3 y su ventana; NewWorkbook.</summary>
        Public Function Add() As Workbook
            numeroLibro += 1
            Dim libro As New Workbook(app, "Libro" & numeroLibro)
            For i As Integer = 1 To 3
                libro.Sheets.Agregar(New Worksheet(libro, "Hoja" & i), libro.Sheets.Count)
            Next
            Return Registrar(libro, False)
        End Function

        ''' <summary>Registra un libro ya leído de un archivo; WorkbookOpen.</summary>
        Public Function Open(libro As Workbook) As Workbook
            ' Takes a workbook already built in memory, where Excel's Open takes a file name and
            ' reads the file itself.
            Return Registrar(libro, True)
        End Function

        Private Function Registrar(libro As Workbook, abierto As Boolean) As Workbook
            libros.Add(libro)
            libro.ActiveSheet = libro.Sheets.PrimeraVisible(0)
            app.AlCrearLibro(libro, abierto)
            Return libro
        End Function

        Friend Sub Quitar(libro As Workbook)
            libros.Remove(libro)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return libros.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Window
        Private Shared siguienteHwnd As Integer = 1000

        Public Sub New(Parent As Workbook)
            Me.Parent = Parent
            siguienteHwnd += 1
            Hwnd = siguienteHwnd
        End Sub

        ''' <summary>
        ''' Settable here so the host can store its form's handle; in Excel, Hwnd is read-only.
        ''' </summary>
        Public Property Hwnd As Integer
        Public ReadOnly Property Parent As Workbook
    End Class

    Public Class Windows
        Implements IEnumerable

        Private ReadOnly lista As New List(Of Window)

        Friend Sub New(ventana As Window)
            ' Holds only the window given at construction, and nothing adds another, while Excel
            ' can open several windows on one workbook.
            lista.Add(ventana)
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As Window
            Get
                Return lista(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return lista.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lista.GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Friend numeroHoja As Integer = 0
        Private hojaActiva As Worksheet

        ''' <summary>Libro vacío, sin hojas; quien lo crea agrega las suyas con Sheets.Agregar.</summary>
        Public Sub New(Application As Application, Name As String)
            Me.Application = Application
            Me.Name = Name
            Sheets = New Sheets(Me)
            Windows = New Windows(New Window(Me))
        End Sub

        Public ReadOnly Property Application As Application
        Public ReadOnly Property Name As String
        Public ReadOnly Property Sheets As Sheets
        Public ReadOnly Property Windows As Windows

        ''' <summary>Las hojas de cálculo del libro: aquí todas sus hojas lo son.</summary>
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Sheets
            End Get
        End Property

        Public Property ActiveSheet As Object
            Get
                Return hojaActiva
            End Get
            Friend Set(value As Object)
                hojaActiva = CType(value, Worksheet)
            End Set
        End Property

        Friend Sub Activar(hoja As Worksheet)
            If hoja Is hojaActiva Then Return
            Dim anterior As Worksheet = hojaActiva
            hojaActiva = hoja
            Application.AlCambiarHojaActiva(anterior, hoja)
        End Sub

        ''' <summary>Cierra el libro como Excel: WorkbookBeforeClose, que puede cancelarlo.</summary>
        Public Sub Close()
            ' There is no prompt to save changes and no SaveChanges or Filename argument, unlike
            ' Excel's Close.
            If Application.AntesDeCerrar(Me) Then Return
            Application.Workbooks.Quitar(Me)
            Application.AlCerrarLibro(Me)
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable

        Private ReadOnly libro As Workbook
        Private ReadOnly lista As New List(Of Worksheet)

        Friend Sub New(libro As Workbook)
            Me.libro = libro
        End Sub

        ''' <summary>Por nombre (sin distinguir mayúsculas) o por posición desde 1; si no existe, error.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    Dim hoja = Buscar(CStr(Index))
                    If hoja Is Nothing Then Throw New COMException("Subíndice fuera del intervalo")
                    Return hoja
                End If
                Dim posicion As Integer = CInt(Index)
                If posicion < 1 OrElse posicion > lista.Count Then Throw New COMException("Subíndice fuera del intervalo")
                Return lista(posicion - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return lista.Count
            End Get
        End Property

        ''' <summary>Hoja nueva delante de la activa, HojaN, que queda activa.</summary>
        Public Function Add() As Object
            ' Takes no Before, After, Count or Type, unlike Excel's Sheets.Add, and always inserts
            ' one worksheet before the active sheet.
            Dim nombre As String
            Do
                libro.numeroHoja += 1
                nombre = "Hoja" & libro.numeroHoja
            Loop While Buscar(nombre) IsNot Nothing
            Dim nueva As New Worksheet(libro, nombre)
            Dim activa As Worksheet = CType(libro.ActiveSheet, Worksheet)
            lista.Insert(If(activa Is Nothing, lista.Count, lista.IndexOf(activa)), nueva)
            libro.Activar(nueva)
            libro.Application.AlAgregarHoja(libro, nueva)
            Return nueva
        End Function

        ''' <summary>Coloca una hoja en la posición dada (base 0), sin eventos.</summary>
        Public Sub Agregar(hoja As Worksheet, posicion As Integer)
            lista.Insert(posicion, hoja)
            Dim numero As Integer
            If hoja.Name.StartsWith("Hoja") AndAlso Integer.TryParse(hoja.Name.Substring(4), numero) Then
                libro.numeroHoja = Math.Max(libro.numeroHoja, numero)
            End If
        End Sub

        Friend Function Buscar(nombre As String) As Worksheet
            Return lista.FirstOrDefault(Function(h) String.Equals(h.Name, nombre, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Function Posicion(hoja As Worksheet) As Integer
            Return lista.IndexOf(hoja)
        End Function

        Friend Sub Quitar(hoja As Worksheet)
            lista.Remove(hoja)
        End Sub

        ''' <summary>La primera hoja visible desde la posición dada, o la última visible antes de ella.</summary>
        Friend Function PrimeraVisible(desde As Integer) As Worksheet
            Dim visible = lista.Skip(desde).FirstOrDefault(Function(h) h.Visible = XlSheetVisibility.xlSheetVisible)
            Return If(visible, lista.Take(desde).LastOrDefault(Function(h) h.Visible = XlSheetVisibility.xlSheetVisible))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lista.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Tab
        Private colorOle As Object = False

        ''' <summary>Color OLE de la pestaña, o False cuando no tiene.</summary>
        Public Property Color As Object
            Get
                Return colorOle
            End Get
            Set(value As Object)
                colorOle = If(TypeOf value Is Boolean, CObj(False), CObj(CInt(value)))
            End Set
        End Property
    End Class

    Public Class Worksheet
        Public Const FILAS As Integer = 1048576
        Public Const COLUMNAS As Integer = 16384

        Private nombre As String
        Private visibilidad As XlSheetVisibility = XlSheetVisibility.xlSheetVisible
        Private clave As String
        Private soloInterfaz As Boolean
        ''' <summary>Celdas con valor, por fila y columna.</summary>
        Friend celdas As New Dictionary(Of Long, Object)

        Public Sub New(Parent As Workbook, Name As String)
            Me.Parent = Parent
            nombre = Name
        End Sub

        Public ReadOnly Property Parent As Workbook
        Public ReadOnly Property Tab As New Tab()

        ''' <summary>Las reglas de Excel: único sin distinguir mayúsculas, de 1 a 31 caracteres, sin \ / ? * [ ] :.</summary>
        Public Property Name As String
            Get
                Return nombre
            End Get
            Set(value As String)
                Dim otra = Parent.Sheets.Buscar(value)
                ' Excel also refuses a name that begins or ends with an apostrophe, which this
                ' check lets through.
                If String.IsNullOrEmpty(value) OrElse value.Length > 31 OrElse value.IndexOfAny("\/?*[]:".ToCharArray()) >= 0 OrElse
                   (otra IsNot Nothing AndAlso otra IsNot Me) Then
                    Throw New COMException("No se puede cambiar el nombre de la hoja a '" & value & "'.")
                End If
                nombre = value
            End Set
        End Property

        ''' <summary>Al ocultar la hoja activa, Excel activa la siguiente visible; la última visible no se oculta.</summary>
        Public Property Visible As XlSheetVisibility
            Get
                Return visibilidad
            End Get
            Set(value As XlSheetVisibility)
                If value <> XlSheetVisibility.xlSheetVisible AndAlso visibilidad = XlSheetVisibility.xlSheetVisible Then
                    Dim posicion = Parent.Sheets.Posicion(Me)
                    Dim otra = Parent.Sheets.PrimeraVisible(posicion + 1)
                    If otra Is Nothing OrElse otra Is Me Then otra = Parent.Sheets.PrimeraVisible(0)
                    If otra Is Me Then Throw New COMException("No se puede ocultar la única hoja visible del libro.")
                    visibilidad = value
                    If Parent.ActiveSheet Is Me Then Parent.Activar(otra)
                Else
                    visibilidad = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only numeric indexes work here, while Excel's Cells also takes a column letter such as
        ''' "B".
        ''' </summary>
        Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Get
                Return New Range(Me, RowIndex, ColumnIndex, RowIndex, ColumnIndex)
            End Get
        End Property

        ''' <summary>Rows.Count es el de Excel; Rows(n) es la fila n entera.</summary>
        Public ReadOnly Property Rows(Optional RowIndex As Object = Nothing) As Range
            Get
                If RowIndex Is Nothing Then Return New Range(Me, 1, 1, FILAS, COLUMNAS, FILAS)
                Return New Range(Me, CInt(RowIndex), 1, CInt(RowIndex), COLUMNAS)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, FILAS, COLUMNAS, COLUMNAS)
            End Get
        End Property

        ''' <summary>Range("A1", celda) o Range(celda, celda).</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim a As Range = ARango(Cell1)
                Dim b As Range = If(Cell2 Is Nothing, a, ARango(Cell2))
                Return New Range(Me, Math.Min(a.Row, b.Row), Math.Min(a.Column, b.Column),
                                 Math.Max(a.Row + a.FilasUsadas - 1, b.Row + b.FilasUsadas - 1),
                                 Math.Max(a.Column + a.ColumnasUsadas - 1, b.Column + b.ColumnasUsadas - 1))
            End Get
        End Property

        Private Function ARango(celda As Object) As Range
            If TypeOf celda Is Range Then Return CType(celda, Range)
            ' Only plain single-cell addresses such as "B7" parse; "$B$7", "A1:C3" and a defined
            ' name, which Excel's Range accepts, all fail at Integer.Parse below.
            Dim texto As String = CStr(celda).ToUpperInvariant()
            Dim i As Integer = 0
            Dim columna As Integer = 0
            While i < texto.Length AndAlso Char.IsLetter(texto(i))
                columna = columna * 26 + (AscW(texto(i)) - AscW("A"c) + 1)
                i += 1
            End While
            Dim fila As Integer = Integer.Parse(texto.Substring(i))
            Return New Range(Me, fila, columna, fila, columna)
        End Function

        ''' <summary>Como en Excel, una hoja oculta no se activa.</summary>
        Public Sub Activate()
            If visibilidad <> XlSheetVisibility.xlSheetVisible Then Throw New COMException("No se puede activar una hoja oculta.")
            Parent.Activar(Me)
        End Sub

        Public Sub [Select](Optional Replace As Object = Nothing)
            ' Replace is ignored, and a hidden sheet is not refused; in Excel, Select with Replace
            ' False groups sheets, and selecting a hidden sheet fails.
            Parent.Activar(Me)
        End Sub

        ''' <summary>
        ''' AllowFormattingCells and AllowSorting are accepted but ignored, and Excel's other
        ''' Protect options, such as Contents and DrawingObjects, are absent.
        ''' </summary>
        Public Sub Protect(Optional Password As Object = Nothing, Optional UserInterfaceOnly As Object = Nothing,
                           Optional AllowFormattingCells As Object = Nothing, Optional AllowSorting As Object = Nothing)
            Dim nueva As String = If(Password Is Nothing, "", CStr(Password))
            If clave IsNot Nothing AndAlso clave <> nueva Then Throw New COMException("La contraseña no es correcta.")
            clave = nueva
            soloInterfaz = UserInterfaceOnly IsNot Nothing AndAlso CBool(UserInterfaceOnly)
        End Sub

        Public Sub Unprotect(Optional Password As Object = Nothing)
            If clave IsNot Nothing AndAlso clave <> If(Password Is Nothing, "", CStr(Password)) Then
                Throw New COMException("La contraseña no es correcta.")
            End If
            clave = Nothing
        End Sub

        ''' <summary>El código escribe en una hoja protegida solo con UserInterfaceOnly.</summary>
        Friend Sub ComprobarEscritura()
            ' Every cell counts as locked here, while Excel lets code change the unlocked cells of
            ' a protected sheet.
            If clave IsNot Nothing AndAlso Not soloInterfaz Then
                Throw New COMException("La celda o el gráfico que intenta cambiar está en una hoja protegida.")
            End If
        End Sub

        Public Sub Move(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            Dim hojas = Parent.Sheets
            hojas.Quitar(Me)
            ' With neither Before nor After, Posicion(Nothing) gives -1, so the sheet goes to
            ' position 0; Excel instead moves it into a new workbook. Copy below does the same.
            If Before IsNot Nothing Then
                hojas.Agregar(Me, hojas.Posicion(CType(Before, Worksheet)))
            Else
                hojas.Agregar(Me, hojas.Posicion(CType(After, Worksheet)) + 1)
            End If
        End Sub

        ''' <summary>La copia se llama "Nombre (2)", "Nombre (3)"..., queda junto a la indicada y activa.</summary>
        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            Dim hojas = Parent.Sheets
            Dim n As Integer = 1
            Dim nombreCopia As String
            Do
                n += 1
                Dim sufijo As String = " (" & n & ")"
                nombreCopia = Left(Me.Name, 31 - sufijo.Length) & sufijo
            Loop While hojas.Buscar(nombreCopia) IsNot Nothing
            Dim copia As New Worksheet(Parent, nombreCopia)
            ' Only cell values and the tab colour are copied, so the copy is unprotected, whereas
            ' Excel's copy keeps the sheet's protection.
            copia.celdas = New Dictionary(Of Long, Object)(celdas)
            copia.Tab.Color = Tab.Color
            If Before IsNot Nothing Then
                hojas.Agregar(copia, hojas.Posicion(CType(Before, Worksheet)))
            Else
                hojas.Agregar(copia, hojas.Posicion(CType(After, Worksheet)) + 1)
            End If
            Parent.Activar(copia)
        End Sub

        ''' <summary>SheetBeforeDelete y la hoja sale del libro; la última hoja visible no se elimina.</summary>
        Public Sub Delete()
            Dim hojas = Parent.Sheets
            Dim posicion = hojas.Posicion(Me)
            If visibilidad = XlSheetVisibility.xlSheetVisible AndAlso hojas.PrimeraVisible(0) Is Me AndAlso
               hojas.PrimeraVisible(posicion + 1) Is Me Then
                Throw New COMException("Un libro debe contener al menos una hoja visible.")
            End If
            ' No confirmation is asked; Excel, with DisplayAlerts on, asks before deleting a sheet
            ' that holds data and returns False if declined.
            Parent.Application.AntesDeEliminarHoja(Me)
            hojas.Quitar(Me)
            If Parent.ActiveSheet Is Me Then
                Parent.ActiveSheet = Nothing
                Parent.Activar(hojas.PrimeraVisible(posicion))
            End If
        End Sub

        Friend Shared Function ClaveCelda(fila As Integer, columna As Integer) As Long
            Return CLng(fila) * (COLUMNAS + 1) + columna
        End Function
    End Class

    ''' <summary>Un rectángulo de celdas de una hoja.</summary>
    Public Class Range
        Private ReadOnly hoja As Worksheet
        Private ReadOnly fila1, columna1, fila2, columna2 As Integer
        Private ReadOnly cuenta As Integer

        Friend Sub New(hoja As Worksheet, fila1 As Integer, columna1 As Integer, fila2 As Integer, columna2 As Integer, Optional cuenta As Integer = 0)
            Me.hoja = hoja
            Me.fila1 = fila1
            Me.columna1 = columna1
            Me.fila2 = fila2
            Me.columna2 = columna2
            Me.cuenta = cuenta
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return fila1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return columna1
            End Get
        End Property

        Friend ReadOnly Property FilasUsadas As Integer
            Get
                Return fila2 - fila1 + 1
            End Get
        End Property

        Friend ReadOnly Property ColumnasUsadas As Integer
            Get
                Return columna2 - columna1 + 1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return If(cuenta > 0, cuenta, FilasUsadas * ColumnasUsadas)
            End Get
        End Property

        ''' <summary>Valor de la primera celda; un texto que empieza con apóstrofo se guarda sin él.</summary>
        Public Property Value As Object
            Get
                ' Always the first cell's value; Excel returns a two-dimensional array for a
                ' multi-cell range, and when setting, it spreads an array over the cells, while
                ' here the same object goes into every cell.
                Dim valor As Object = Nothing
                hoja.celdas.TryGetValue(Worksheet.ClaveCelda(fila1, columna1), valor)
                Return valor
            End Get
            Set(value As Object)
                hoja.ComprobarEscritura()
                If TypeOf value Is String AndAlso CStr(value).StartsWith("'") Then value = CStr(value).Substring(1)
                For f As Integer = fila1 To fila2
                    For c As Integer = columna1 To columna2
                        If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
                            hoja.celdas.Remove(Worksheet.ClaveCelda(f, c))
                        Else
                            hoja.celdas(Worksheet.ClaveCelda(f, c)) = value
                        End If
                    Next
                Next
            End Set
        End Property

        Private Function Vacia(f As Integer, c As Integer) As Boolean
            Return Not hoja.celdas.ContainsKey(Worksheet.ClaveCelda(f, c))
        End Function

        ''' <summary>Ctrl+flecha: al final del bloque con datos, o a la siguiente celda con datos, o al borde.</summary>
        Public ReadOnly Property [End](Direction As XlDirection) As Range
            Get
                Dim f As Integer = fila1, c As Integer = columna1
                Dim df As Integer = If(Direction = XlDirection.xlUp, -1, 0)
                Dim dc As Integer = If(Direction = XlDirection.xlToLeft, -1, 0)
                If f + df < 1 OrElse c + dc < 1 Then Return hoja.Cells(f, c)
                If Not Vacia(f, c) AndAlso Not Vacia(f + df, c + dc) Then
                    While f + df >= 1 AndAlso c + dc >= 1 AndAlso Not Vacia(f + df, c + dc)
                        f += df : c += dc
                    End While
                Else
                    f += df : c += dc
                    While Vacia(f, c) AndAlso f + df >= 1 AndAlso c + dc >= 1
                        f += df : c += dc
                    End While
                End If
                Return hoja.Cells(f, c)
            End Get
        End Property

        Public Sub ClearContents()
            hoja.ComprobarEscritura()
            For Each k In hoja.celdas.Keys.ToList()
                If Dentro(k) Then hoja.celdas.Remove(k)
            Next
        End Sub

        Private Function Dentro(k As Long) As Boolean
            Dim f As Long = k \ (Worksheet.COLUMNAS + 1), c As Long = k Mod (Worksheet.COLUMNAS + 1)
            Return f >= fila1 AndAlso f <= fila2 AndAlso c >= columna1 AndAlso c <= columna2
        End Function

        ''' <summary>Borra las celdas y desplaza las de la derecha a la izquierda, o las de abajo hacia arriba.</summary>
        Public Sub Delete(Optional Shift As Object = Nothing)
            hoja.ComprobarEscritura()
            Dim nuevas As New Dictionary(Of Long, Object)
            For Each par In hoja.celdas
                Dim f As Integer = CInt(par.Key \ (Worksheet.COLUMNAS + 1)), c As Integer = CInt(par.Key Mod (Worksheet.COLUMNAS + 1))
                If Dentro(par.Key) Then Continue For
                ' With Shift omitted, CInt(Nothing) is 0, so nothing shifts and a gap is left;
                ' Excel chooses the direction from the range's shape and shifts cells after
                ' deleting whole rows or columns.
                If CInt(Shift) = XlDeleteShiftDirection.xlShiftToLeft AndAlso f >= fila1 AndAlso f <= fila2 AndAlso c > columna2 Then
                    c -= ColumnasUsadas
                ElseIf CInt(Shift) = XlDeleteShiftDirection.xlShiftUp AndAlso c >= columna1 AndAlso c <= columna2 AndAlso f > fila2 Then
                    f -= FilasUsadas
                End If
                nuevas(Worksheet.ClaveCelda(f, c)) = par.Value
            Next
            hoja.celdas = nuevas
        End Sub
    End Class

End Namespace

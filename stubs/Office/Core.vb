' Stand-in for Office's shared library (Microsoft.Office.Core), not the real one: the command bars that
' Excel raises OnUpdate on and that hold a floating task pane's position, and the enums the add-in names.
Namespace Microsoft.Office.Core

    Public Enum MsoCTPDockPosition
        msoCTPDockPositionLeft = 0
        msoCTPDockPositionTop = 1
        msoCTPDockPositionRight = 2
        msoCTPDockPositionBottom = 3
        msoCTPDockPositionFloating = 4
    End Enum

    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum

    Public Class CommandBar
        Public Sub New(Name As String)
            Me.Name = Name
        End Sub

        Public ReadOnly Property Name As String
        Public Property Left As Integer
        Public Property Top As Integer
    End Class

    Public Class CommandBars
        Public Event OnUpdate()

        Private ReadOnly barras As New List(Of CommandBar)

        ''' <summary>La última barra creada con ese nombre; si no hay ninguna, error como en Office.</summary>
        Default Public ReadOnly Property Item(Index As Object) As CommandBar
            Get
                Dim barra = barras.LastOrDefault(Function(b) b.Name = CStr(Index))
                If barra Is Nothing Then Throw New ArgumentException("No existe la barra de comandos '" & CStr(Index) & "'.")
                Return barra
            End Get
        End Property

        ''' <summary>Office crea la barra de un panel flotante con el título del panel.</summary>
        Public Function Agregar(Name As String) As CommandBar
            Dim barra As New CommandBar(Name)
            barras.Add(barra)
            Return barra
        End Function

        Public Sub Quitar(barra As CommandBar)
            barras.Remove(barra)
        End Sub

        ''' <summary>Office lo lanza tras cada acción del usuario.</summary>
        Public Sub LanzarOnUpdate()
            RaiseEvent OnUpdate()
        End Sub
    End Class

End Namespace

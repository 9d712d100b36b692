' Stand-in for the VSTO ribbon classes (Microsoft.Office.Tools.Ribbon), not the real ones: the ribbon
' designer's objects, each RibbonBase class of the add-in created once, and the toggle button's state.

Namespace Microsoft.Office.Tools.Ribbon

    Public Enum RibbonControlIdType
        Custom = 0
        Office = 1
    End Enum

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType
        Public Property OfficeId As String
    End Class

    ''' <summary>Dónde va una ficha o un grupo respecto de los de Office.</summary>
    Public Class RibbonPosition
        Public Sub New(officeId As String)
            Me.OfficeId = officeId
        End Sub

        Public ReadOnly Property OfficeId As String

        ''' <summary>
        ''' Returns a position that holds only the id, so nothing records that the place is before
        ''' it. VSTO's RibbonPosition also carries a PositionType that tells before from after.
        ''' </summary>
        Public Function BeforeOfficeId(officeId As String) As RibbonPosition
            Return New RibbonPosition(officeId)
        End Function
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public MustInherit Class RibbonComponent
        Public Property Name As String
        Public Property Label As String

        ''' <summary>
        ''' The layout methods here do nothing in this stub. In VSTO, SuspendLayout holds back the
        ''' control's layout logic until ResumeLayout or PerformLayout.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(Optional performLayout As Boolean = True)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent

        Public ReadOnly Property ControlId As New RibbonControlId()
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
        Public Property Position As RibbonPosition
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent

        Public ReadOnly Property Items As New List(Of RibbonComponent)
    End Class

    Public Class RibbonToggleButton
        Inherits RibbonComponent

        Public Event Click(sender As Object, e As RibbonControlEventArgs)

        Public Property Checked As Boolean
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property Image As Image
        Public Property OfficeImageId As String
        Public Property ScreenTip As String
        Public Property ShowImage As Boolean
        Public Property SuperTip As String

        ''' <summary>El clic del usuario: Office invierte Checked y luego lanza Click.</summary>
        Public Sub PerformClick()
            Checked = Not Checked
            RaiseEvent Click(Me, New RibbonControlEventArgs())
        End Sub
    End Class

    Public Class RibbonFactory
        Private ReadOnly cintasCreadas As New List(Of RibbonBase)

        Public ReadOnly Property RibbonPosition As New RibbonPosition("")

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab()
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup()
        End Function

        Public Function CreateRibbonToggleButton() As RibbonToggleButton
            Return New RibbonToggleButton()
        End Function

        Friend Sub Registrar(cinta As RibbonBase)
            cintasCreadas.Add(cinta)
        End Sub

        ''' <summary>Las cintas del ensamblado: cada clase RibbonBase creada una sola vez.</summary>
        Public Function Cintas(ensamblado As Assembly) As List(Of RibbonBase)
            For Each tipo In ensamblado.GetTypes()
                If GetType(RibbonBase).IsAssignableFrom(tipo) AndAlso Not tipo.IsAbstract AndAlso
                   Not cintasCreadas.Any(Function(c) c.GetType() Is tipo) Then
                    Activator.CreateInstance(tipo, True)
                End If
            Next
            Return cintasCreadas.Where(Function(c) c.GetType().Assembly Is ensamblado).ToList()
        End Function
    End Class

    Public MustInherit Class RibbonBase
        Inherits Component

        Public Event Load(sender As Object, e As RibbonUIEventArgs)

        Protected Sub New(factory As RibbonFactory)
            Me.Factory = factory
            factory.Registrar(Me)
        End Sub

        Public ReadOnly Property Factory As RibbonFactory
        Public Property Name As String
        Public Property RibbonType As String
        Public ReadOnly Property Tabs As New List(Of RibbonTab)

        ''' <summary>
        ''' Like RibbonComponent's layout methods, these have empty bodies here. VSTO's ribbon
        ''' suspends and resumes its layout logic.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(Optional performLayout As Boolean = True)
        End Sub

        ''' <summary>Office la lanza cuando muestra la cinta.</summary>
        Public Sub LanzarLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs())
        End Sub
    End Class

    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly fabrica As RibbonFactory

        Protected Sub New(factory As RibbonFactory)
            fabrica = factory
        End Sub

        Protected Function GetRibbon(Of T As RibbonBase)() As T
            Return fabrica.Cintas(Me.GetType().Assembly).OfType(Of T)().First()
        End Function
    End Class

End Namespace

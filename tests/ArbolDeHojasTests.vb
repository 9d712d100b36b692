' El árbol de hojas y el orden de las pestañas, por MiPanelControl como lo usa el complemento.
Public Class ArbolDeHojasTests

    ''' <summary>
    ''' Hoja1..Hoja6; Hoja5 oculta. ___ConfigTree: "Grupo A" (descrito) con Hoja2, Hoja1, Hoja2 repetida y
    ''' Hoja3 tras ella; "Grupo B" con una hoja que no existe y Hoja4. Hoja1 y Hoja2 naranjas.
    ''' </summary>
    Private Shared Function LibroConGrupos() As Excel.Workbook
        ' Each sheet added by Sheets.Add is moved after the current last sheet, so the tabs stay
        ' in creation order and the summary can speak of Hoja1..Hoja6.
        Dim libro = New Excel.Application().Workbooks.Add()
        For i As Integer = 1 To 3
            CType(libro.Sheets.Add(), Excel.Worksheet).Move(After:=libro.Sheets(libro.Sheets.Count))
        Next
        CType(libro.Sheets("Hoja5"), Excel.Worksheet).Visible = Excel.XlSheetVisibility.xlSheetHidden
        For Each nombre In {"Hoja1", "Hoja2"}
            CType(libro.Sheets(nombre), Excel.Worksheet).Tab.Color = 33023
        Next
        Dim config = CType(libro.Sheets.Add(), Excel.Worksheet)
        config.Name = "___ConfigTree"
        config.Visible = Excel.XlSheetVisibility.xlSheetVeryHidden
        ' Column A is the group name, B its description (Nothing means none), and the sheet names
        ' follow. The lowercase "hoja2" is a repeat of Hoja2, and "NoExiste" is a sheet that isn't
        ' there.
        Dim filas = {New String() {"Grupo A", "Para ventas", "Hoja2", "Hoja1", "hoja2", "Hoja3"},
                     New String() {"Grupo B", Nothing, "NoExiste", "Hoja4"}}
        For f As Integer = 0 To filas.Length - 1
            For c As Integer = 0 To filas(f).Length - 1
                config.Cells(f + 1, c + 1).Value = filas(f)(c)
            Next
        Next
        ' With Hoja4 active, the tree test expects Hoja4 to be the selected node, Grupo B to be
        ' expanded, and the label to describe that group.
        CType(libro.Sheets("Hoja4"), Excel.Worksheet).Activate()
        Return libro
    End Function

    <Fact>
    Public Sub ElArbolMuestraGruposYHojasSueltasConColorYSeleccion()
        Dim panel As New MiPanelControl()
        panel.ActualizarDatos(LibroConGrupos())

        Dim raiz = panel.TreeView1.Nodes(0)
        Assert.Equal("Hojas y grupos de hojas", raiz.Text)
        ' Hoja5 is absent because it is hidden, and ___ConfigTree is absent as well. Hoja3 was
        ' written after the repeated hoja2, yet it lands among the loose sheets and not in Grupo
        ' A.
        Assert.Equal({"Grupo A", "Grupo B", "Hoja3", "Hoja6"}, Textos(raiz.Nodes))
        Assert.Equal({"Hoja2", "Hoja1"}, Textos(raiz.Nodes(0).Nodes))
        Assert.Equal({"Hoja4"}, Textos(raiz.Nodes(1).Nodes))
        ' The group node takes the OLE tab color its sheets carry. Grupo B's only sheet, Hoja4,
        ' has no tab color, so its node keeps Color.Empty.
        Assert.Equal(ColorTranslator.FromOle(33023), raiz.Nodes(0).ForeColor)
        Assert.Equal(Color.Empty, raiz.Nodes(1).ForeColor)

        Assert.Equal("Hoja4", panel.TreeView1.SelectedNode.Text)
        Assert.True(raiz.Nodes(1).IsExpanded)
        Assert.Equal("Hoja dentro del Grupo ""Grupo B"".", panel.lblDescripcion.Text)

        raiz.Nodes(0).Expand()
        ' Reloading the tree keeps a group that the user expanded still expanded.
        panel.CargarHojasEnArbol()
        Assert.True(panel.TreeView1.Nodes(0).Nodes(0).IsExpanded)
    End Sub

    <Fact>
    Public Sub LasPestañasSiguenElOrdenDeLosGruposYLuegoLasSueltas()
        Dim libro = LibroConGrupos()
        Dim panel As New MiPanelControl()
        panel.ActualizarDatos(libro)

        panel.SincronizarOrdenDePestañasEnExcel()

        Dim orden = libro.Sheets.Cast(Of Excel.Worksheet)().Select(Function(h) h.Name).ToArray()
        ' The configuration sheet comes first, then Grupo A (Hoja2, Hoja1) and Grupo B (Hoja4),
        ' then the loose sheets Hoja3, Hoja5 and Hoja6. The hidden Hoja5 still takes its place
        ' among them.
        Assert.Equal({"___ConfigTree", "Hoja2", "Hoja1", "Hoja3", "Hoja4", "Hoja5", "Hoja6"}, orden)
    End Sub
End Class

Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms

Public Class MiRibbon
    ' Se activa cuando la cinta se carga
    Private Sub MiRibbon_Load(ByVal sender As Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load
        ' Obtenemos el panel de la ventana activa, si existe
        Dim activePane As Microsoft.Office.Tools.CustomTaskPane = Globals.ThisAddIn.ObtenerPanelDeVentanaActiva()

        ' Without a pane the button starts checked.
        If activePane IsNot Nothing Then
            ' Si hay un panel, sincronizamos el botón con su estado actual
            btnMostrarOcultar.Checked = activePane.Visible
        Else
            ' Si no hay ningún panel, el botón queda marcado por defecto
            btnMostrarOcultar.Checked = True
        End If
    End Sub

    ' Se activa cuando hacen click en el botón de la cinta
    Private Sub btnMostrarOcultar_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnMostrarOcultar.Click
        ' Obtenemos el panel de la ventana activa
        Dim activePane As Microsoft.Office.Tools.CustomTaskPane = Globals.ThisAddIn.ObtenerPanelDeVentanaActiva()

        ' Click fires after the toggle has flipped, so Checked already holds the new state and the
        ' pane follows it.
        If activePane IsNot Nothing Then
            ' Aplicamos al panel el estado del botón
            activePane.Visible = btnMostrarOcultar.Checked
        Else
            ' The toggle keeps its flipped state here, since no pane exists to match it.
            MessageBox.Show("No se encontró un panel para esta ventana.", "Error")
        End If
    End Sub
End Class

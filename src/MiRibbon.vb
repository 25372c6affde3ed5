Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' Cinta del complemento: el botón de alternancia que muestra u oculta el panel de la ventana activa.
''' </summary>
Public Class MiRibbon
    Inherits RibbonBase

    Friend WithEvents btnMostrarOcultar As New RibbonToggleButton With {.Label = "Mostrar/Ocultar panel", .Checked = My.Settings.VisibleOnLoad}

    Private Sub btnMostrarOcultar_Click(sender As Object, e As RibbonControlEventArgs) Handles btnMostrarOcultar.Click
        Dim panel = Globals.ThisAddIn.ObtenerPanelDeVentanaActiva()
        If panel IsNot Nothing Then panel.Visible = btnMostrarOcultar.Checked
    End Sub
End Class

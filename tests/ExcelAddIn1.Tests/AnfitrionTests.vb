Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>H1 y H2: arranque con un panel por ventana y el botón de la cinta.</summary>
Public Class AnfitrionTests
    Implements IDisposable

    Private host As ExcelHost.Anfitrion

    Public Sub Dispose() Implements IDisposable.Dispose
        host?.Cerrar()
    End Sub

    <Fact>
    Public Sub H1_ArrancaConUnPanelPorVentanaQueMuestraLosGruposDelLibro()
        Dim libro = CrearLibro("Trimestres", {"Enero", "Febrero", "Marzo"}, {"Trimestre", "", "Enero", "Febrero"})
        host = Arrancar(False, libro)
        Dim p = Panel(host)
        Assert.Equal("Hojas y grupos de hojas", p.TreeView1.Nodes(0).Text)
        Assert.Equal({"Trimestre", "Marzo"}, Hijos(p))
        Assert.Equal({"Enero", "Febrero"}, Hijos(p, "Trimestre"))

        ' Pasar de "Enero" al otro libro, que activa "Uno", no es un renombrado: su grupo conserva "Enero"
        host.Excel.Workbooks.Open(CrearLibro("Otro", {"Uno", "Enero"}, {"G", "", "Enero"}))
        Esperar(Function() host.Excel.Windows.Count = 2)
        Dim segundo = Panel(host, 1)
        Assert.NotSame(p, segundo)
        Assert.Equal({"G", "Uno"}, Hijos(segundo))
        Assert.Equal({"Enero"}, Hijos(segundo, "G"))

        ' Al cerrar la ventana del segundo libro, su panel deja la colección de paneles
        host.Ventanas(host.Excel.Windows(2)).Close()
        Assert.True(Esperar(Function() host.Excel.Windows.Count = 1))
        Assert.Same(p, host.Complemento.CustomTaskPanes.Single().Control)
    End Sub

    <Fact>
    Public Sub H2_ElBotonDeLaCintaOcultaYMuestraElPanelDeLaVentanaActiva()
        host = Arrancar(False, CrearLibro("Cinta", {"Hoja1"}))
        Dim panel = host.PanelesDe(host.Excel.ActiveWindow).Single()
        Assert.True(panel.Visible)
        host.Cinta.btnMostrarOcultar.PerformClick()
        Assert.False(panel.Visible)
        Assert.False(ExcelAddIn1.My.Settings.VisibleOnLoad)
        host.Cinta.btnMostrarOcultar.PerformClick()
        Assert.True(panel.Visible)
        Assert.True(ExcelAddIn1.My.Settings.VisibleOnLoad)
    End Sub
End Class

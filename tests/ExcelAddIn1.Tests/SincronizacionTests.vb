Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

''' <summary>H3, H4 y O1 a O6: geometría del panel, cambios hechos en Excel y opciones.</summary>
Public Class SincronizacionTests
    Implements IDisposable

    Private host As ExcelHost.Anfitrion
    ''' <summary>
    ''' The test in O4 writes "UI Theme" under this current-user key. Dispose deletes it with
    ''' throwOnMissingValue False, so tests that never wrote it don't throw.
    ''' </summary>
    Private Const RutaTema = "Software\Microsoft\Office\16.0\Common"
    ''' <summary>
    ''' The order matters: guardados holds one value per name at the same index, and Dispose
    ''' restores them by that index.
    ''' </summary>
    Private ReadOnly ajustes As String() = {"TaskPaneDockPosition", "TaskPaneWidth", "TaskPaneHeight", "MostrarBarraPestaEx",
                                            "MostrarHojasOcultas", "DlgOpcionesResaltadoDef", "Panel2SizeSaved"}
    Private ReadOnly guardados As Object()

    Public Sub New()
        Preparar()
        ' Read through the settings indexer after Preparar, so the snapshot comes from the
        ' prepared settings, not the user's.
        guardados = ajustes.Select(Function(a) ExcelAddIn1.My.Settings(a)).ToArray()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host?.Cerrar()
        For i = 0 To ajustes.Length - 1
            ExcelAddIn1.My.Settings(ajustes(i)) = guardados(i)
        Next
        ' Saved after restoring, so values the tests changed are not left persisted for the next
        ' test.
        ExcelAddIn1.My.Settings.Save()
        ' Cleared because O6 fills this shared clipboard through a copy.
        ExcelAddIn1.MiPanelControl.PortapapelesMTSM = Nothing
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RutaTema).DeleteValue("UI Theme", False)
    End Sub

    ''' <summary>Las hojas de la primera fila de ___ConfigTree.</summary>
    Private Shared Function Grupo(wb As Excel.Workbook) As String()
        ' The first two cells are the group name and an empty cell. For example, {"Trimestre", "",
        ' "Enero", "Febrero"} gives {"Enero", "Febrero"}.
        Return FilasConfig(wb)(0).Skip(2).ToArray()
    End Function

    <Fact>
    Public Sub H3_LaGeometriaDelPanelSeGuardaAlCambiarYLaUsaElPanelSiguiente()
        host = Arrancar(False, CrearLibro("Geo1", {"Hoja1"}))
        Dim panel = host.PanelesDe(host.Excel.ActiveWindow).Single()
        panel.Width = 321
        ' The new width is saved as soon as it is set, with no wait.
        Assert.Equal(321, ExcelAddIn1.My.Settings.TaskPaneWidth)
        panel.DockPosition = MsoCTPDockPosition.msoCTPDockPositionLeft
        ' The control's Dock follows the dock position later, so the test waits for it. The saved
        ' dock position for left is then 0.
        Esperar(Function() panel.Control.Dock = DockStyle.Left)
        Assert.Equal(DockStyle.Left, panel.Control.Dock)
        Assert.Equal(0, ExcelAddIn1.My.Settings.TaskPaneDockPosition)
        Assert.Equal(panel.Height, ExcelAddIn1.My.Settings.TaskPaneHeight)

        ' Un panel oculto no guarda su geometría
        panel.Visible = False
        ' While the panel is hidden, setting 250 must leave the saved 321. The width is set back
        ' afterwards so the next panel inherits 321.
        panel.Width = 250
        Assert.Equal(321, ExcelAddIn1.My.Settings.TaskPaneWidth)
        panel.Visible = True
        panel.Width = 321

        ' The new workbook gets its own window and panel, which must start from the saved left
        ' dock and width 321.
        host.Excel.Workbooks.Open(CrearLibro("Geo2", {"Hoja1"}))
        Esperar(Function() host.Excel.Windows.Count = 2)
        Dim segundo = host.PanelesDe(host.Excel.Windows(2)).Single()
        Esperar(Function() segundo.Control.Dock = DockStyle.Left)
        Assert.Equal(MsoCTPDockPosition.msoCTPDockPositionLeft, segundo.DockPosition)
        Assert.Equal(321, segundo.Width)
        Assert.Equal(DockStyle.Left, segundo.Control.Dock)
    End Sub

    <Fact>
    Public Sub H4_LosCambiosDeHojasHechosEnExcelLleganAConfigTreeYAlArbol()
        ' Trimestre groups Enero, Febrero and Marzo, while Abril stays loose.
        host = Arrancar(False, CrearLibro("Sinc", {"Enero", "Febrero", "Marzo", "Abril"}, {"Trimestre", "", "Enero", "Febrero", "Marzo"}))
        Dim p = Panel(host)
        Dim wb As Excel.Workbook = host.Excel.Workbooks(1)
        Dim hoja = Function(n As String) DirectCast(wb.Sheets(n), Excel.Worksheet)

        ' Nueva: al final y sin color; duplicada: donde la puso Excel y con su color; ambas sueltas en el árbol
        hoja("Febrero").Tab.Color = RGB(255, 0, 0)
        wb.Sheets.Add(Before:=hoja("Enero"))
        hoja("Febrero").Copy(After:=hoja("Enero"))
        Esperar(Function() Hijos(p).Contains("Febrero (2)"))
        ' ___ConfigTree is filtered out because it is also a tab of the workbook.
        Assert.Equal({"Enero", "Febrero (2)", "Febrero", "Marzo", "Abril", "Hoja1"}, Pestanas(wb).Where(Function(n) n <> "___ConfigTree"))
        Assert.Equal(RGB(255, 0, 0), hoja("Febrero (2)").Tab.Color)
        Assert.Equal({"Trimestre", "Febrero (2)", "Abril", "Hoja1"}, Hijos(p))

        ' Renombrada: activa y no activa
        hoja("Marzo").Name = "Mar"
        hoja("Enero").Activate()
        hoja("Enero").Name = "Ene"
        ' Both renames must show up in the tree under Trimestre before the checks run.
        Esperar(Function() Nodo(p, "Trimestre\Mar") IsNot Nothing AndAlso Nodo(p, "Trimestre\Ene") IsNot Nothing)
        Assert.Equal({"Ene", "Febrero", "Mar"}, Grupo(wb))
        Assert.Equal({"Ene", "Febrero", "Mar"}, Hijos(p, "Trimestre"))

        ' Movida: la fila del grupo sigue el orden de las pestañas
        hoja("Ene").Move(After:=hoja("Mar"))
        Esperar(Function() Grupo(wb)(0) = "Febrero")
        Assert.Equal({"Febrero", "Mar", "Ene"}, Grupo(wb))

        ' Color: el grupo toma el color común de sus hojas al recargarse el árbol
        For Each n In {"Febrero", "Mar", "Ene"}
            hoja(n).Tab.Color = RGB(0, 0, 255)
        Next
        ' Colors are compared by ToArgb, because Color equality also compares known-color state
        ' and would tell Color.Blue apart from an equal ARGB value.
        Esperar(Function() Nodo(p, "Trimestre").ForeColor.ToArgb() = Color.Blue.ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), Nodo(p, "Trimestre").ForeColor.ToArgb())

        ' Borrada: se purga de ___ConfigTree y del árbol tras la espera
        hoja("Mar").Delete()
        ' Removal happens only after a delay, so the test waits until both the row and the node
        ' are gone.
        Esperar(Function() Not Grupo(wb).Contains("Mar") AndAlso Nodo(p, "Trimestre\Mar") Is Nothing)
        Assert.Equal({"Febrero", "Ene"}, Grupo(wb))
        Assert.Equal({"Febrero", "Ene"}, Hijos(p, "Trimestre"))
    End Sub

    <Fact>
    Public Sub O1_LaBarraDePestanasSeOcultaYMuestraEnTodasLasVentanas()
        host = Arrancar(False, CrearLibro("Tabs1", {"Hoja1"}), CrearLibro("Tabs2", {"Hoja1"}))
        Dim ventanas = host.Excel.Windows.Cast(Of Excel.Window).ToList()
        Panel(host).ItemOcultarBarraPestanas.PerformClick()
        Assert.False(ExcelAddIn1.My.Settings.MostrarBarraPestaEx)
        ' Every Excel window is updated before the click returns. The host's own tab bars need a
        ' wait.
        Assert.All(ventanas, Sub(w) Assert.False(w.DisplayWorkbookTabs))
        Esperar(Function() host.Ventanas.Values.All(Function(v) Not v.Pestanas.Visible))
        Assert.All(host.Ventanas.Values, Sub(v) Assert.False(v.Pestanas.Visible))

        ' El panel de un libro abierto después aplica el ajuste guardado al cargarse
        host.Excel.Workbooks.Open(CrearLibro("Tabs3", {"Hoja1"}))
        ' Panel index 2 belongs to the third window, and the setting is applied only once that
        ' panel is created.
        Esperar(Function() host.Excel.Windows.Count = 3 AndAlso Panel(host, 2).Created)
        Assert.False(host.Excel.Windows(3).DisplayWorkbookTabs)

        ' Clicked on the second panel, yet all three windows must show tabs again, including the
        ' one opened later.
        Panel(host, 1).ItemMostrarBarraPestanas.PerformClick()
        Assert.True(ExcelAddIn1.My.Settings.MostrarBarraPestaEx)
        Assert.All(host.Excel.Windows.Cast(Of Excel.Window), Sub(w) Assert.True(w.DisplayWorkbookTabs))
    End Sub

    <Fact>
    Public Sub O2_ElResalteSeGuardaYLlegaATodosLosPaneles()
        host = Arrancar(False, CrearLibro("Res1", {"Hoja1"}), CrearLibro("Res2", {"Hoja1"}))
        Dim paneles = {Panel(host), Panel(host, 1)}
        ' Set from the second panel. The first one must catch up through the wait, and then the
        ' reverse is checked with value "3".
        paneles(1).ItemColorYLineaInferiorNombres.PerformClick()
        Assert.Equal("4", ExcelAddIn1.My.Settings.DlgOpcionesResaltadoDef)
        Esperar(Function() paneles.All(Function(x) x.OpcionResalteParaNombresHojas = "4"))
        Assert.All(paneles, Sub(x) Assert.Equal("4", x.OpcionResalteParaNombresHojas))
        paneles(0).ItemLíneaInferiorNombres.PerformClick()
        Esperar(Function() paneles(1).OpcionResalteParaNombresHojas = "3")
        Assert.Equal("3", ExcelAddIn1.My.Settings.DlgOpcionesResaltadoDef)
        Assert.Equal("3", paneles(1).OpcionResalteParaNombresHojas)
    End Sub

    <Fact>
    Public Sub O3_LasHojasOcultasAparecenEnTodosLosPanelesYElAjusteSeGuarda()
        host = Arrancar(False, CrearLibro("Ocu1", {"Uno", "Dos"}), CrearLibro("Ocu2", {"Tres", "Cuatro"}))
        ' One sheet per workbook is hidden, so each panel has something to reveal.
        host.Excel.Workbooks(1).Sheets("Dos").Visible = Excel.XlSheetVisibility.xlSheetHidden
        host.Excel.Workbooks(2).Sheets("Cuatro").Visible = Excel.XlSheetVisibility.xlSheetHidden
        Dim p1 = Panel(host), p2 = Panel(host, 1)
        p1.ItemMostrarHojasEnArbol.PerformClick()
        Assert.True(ExcelAddIn1.My.Settings.MostrarHojasOcultas)
        Esperar(Function() Hijos(p1).Contains("Dos") AndAlso Hijos(p2).Contains("Cuatro"))
        Assert.Equal({"Uno", "Dos"}, Hijos(p1))
        Assert.Equal({"Tres", "Cuatro"}, Hijos(p2))

        ' Turned off from the other panel to show the setting spreads both ways.
        p2.ItemNoMostrarHojasEnArbol.PerformClick()
        Assert.False(ExcelAddIn1.My.Settings.MostrarHojasOcultas)
        Esperar(Function() Not Hijos(p1).Contains("Dos") AndAlso Not Hijos(p2).Contains("Cuatro"))
        Assert.Equal({"Uno"}, Hijos(p1))
        Assert.Equal({"Tres"}, Hijos(p2))
    End Sub

    <Fact>
    Public Sub O4_ElPanelSigueElTemaDeOfficeDelRegistro()
        ' The value is written before startup, so the panel reads it when it loads. With 4, the
        ' expected colors are 38,38,38 on white, and the image index is 7.
        Dim clave = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RutaTema)
        clave.SetValue("UI Theme", 4)
        host = Arrancar(False, CrearLibro("Tema", {"Hoja1"}))
        Dim p = Panel(host)
        Esperar(Function() p.TreeView1.ForeColor = Color.White)
        Assert.Equal(Color.FromArgb(38, 38, 38), p.TreeView1.BackColor)
        Assert.Equal(Color.White, p.TreeView1.ForeColor)
        Assert.Equal(7, Nodo(p, "Hoja1").ImageIndex)

        ' Cambiado con Excel abierto: el siguiente repintado lo aplica
        clave.SetValue("UI Theme", 5)
        ' Invalidate(True) repaints the container and its children. The change is expected to be
        ' picked up on that repaint, and with 5 the image index becomes 3.
        p.SplitContainer1.Invalidate(True)
        Esperar(Function() p.TreeView1.BackColor = Color.FromArgb(255, 255, 255))
        Assert.Equal(Color.FromArgb(255, 255, 255), p.TreeView1.BackColor)
        Assert.Equal(Color.FromArgb(50, 49, 48), p.TreeView1.ForeColor)
        Assert.Equal(3, Nodo(p, "Hoja1").ImageIndex)
    End Sub

    <Fact>
    Public Sub O5_ElDivisorRecuperaElTamanoGuardadoYGuardaElNuevo()
        ' Set before startup, so the splitter is restored from 140 on load.
        ExcelAddIn1.My.Settings.Panel2SizeSaved = 140
        host = Arrancar(False, CrearLibro("Divisor", {"Hoja1"}))
        Dim split = Panel(host).SplitContainer1
        ' Al restaurar se guarda la altura obtenida: sin merma. Luego el autoescalado de Mono la mueve unos píxeles
        Assert.Equal(140, ExcelAddIn1.My.Settings.Panel2SizeSaved)
        Assert.InRange(split.Panel2.Height, 140, 160)
        split.SplitterDistance -= 30
        ' The saved value must match the new Panel2 height exactly after the splitter moves.
        Assert.Equal(split.Panel2.Height, ExcelAddIn1.My.Settings.Panel2SizeSaved)
    End Sub

    <Fact>
    Public Sub O6_ElMenuRaizHabilitaSusElementosSegunLicenciaYPortapapeles()
        Dim libro = CrearLibro("Menu", {"Enero", "Febrero"}, {"Grupo", "", "Enero"})
        ' Emptied before startup, so paste begins disabled.
        ExcelAddIn1.MiPanelControl.PortapapelesMTSM = Nothing
        host = Arrancar(False, libro)
        Dim p = Panel(host)
        ' An empty path with the right button opens the root menu, as the next assert checks.
        Clic(p, "", MouseButtons.Right)
        Assert.True(p.MenuRaiz.Visible)
        Assert.False(p.ItemCrearGrupoRaiz.Enabled)
        Assert.False(p.ItemImportarEnRaiz.Enabled)
        Assert.False(p.ItemExpandirTodo.Enabled OrElse p.ItemContraerTodo.Enabled)
        Assert.False(p.ItemPegarEnRaiz.Enabled)
        p.MenuRaiz.Close()
        host.Cerrar()

        host = Arrancar(True, libro)
        p = Panel(host)
        Clic(p, "", MouseButtons.Right)
        Assert.True(p.ItemCrearGrupoRaiz.Enabled)
        Assert.True(p.ItemImportarEnRaiz.Enabled)
        ' Enabled because the workbook already has the group Grupo.
        Assert.True(p.ItemEliminarTodasLasCarpetas.Enabled)
        Assert.False(p.ItemPegarEnRaiz.Enabled)
        p.MenuRaiz.Close()
        p.TreeView1.SelectedNode = Nodo(p, "Febrero")
        ' Copying a loose sheet fills the clipboard, which is what turns paste on in the root
        ' menu.
        p.ItemCopiarHojaSuelta.PerformClick()
        Clic(p, "", MouseButtons.Right)
        Assert.True(p.ItemPegarEnRaiz.Enabled)
        p.MenuRaiz.Close()
    End Sub
End Class

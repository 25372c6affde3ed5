Imports System.Reflection
Imports ClosedXML.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports ExcelAddIn1

''' <summary>S1 a S7: crear, renombrar, eliminar, duplicar, ocultar y mostrar, colorear e imprimir hojas desde el panel.</summary>
Public Class HojasTests
    Implements IDisposable

    ''' <summary>
    ''' Excel instance started by Arrancar for the current test; it stays Nothing if the test fails
    ''' before starting it, which is why Dispose checks it.
    ''' </summary>
    Private host As ExcelHost.Anfitrion
    ''' <summary>
    ''' Value of the MostrarHojasOcultas setting captured just before Excel starts, so Dispose can
    ''' put it back after tests that toggle hidden sheets in the tree.
    ''' </summary>
    Private mostrarOcultas As Boolean

    Public Sub Dispose() Implements IDisposable.Dispose
        host?.Cerrar()
        ' The setting is restored only when host was assigned; Arrancar captures mostrarOcultas
        ' before assigning host, so a non-Nothing host guarantees the field holds the captured
        ' value rather than the default False.
        If host IsNot Nothing Then ExcelAddIn1.My.Settings.MostrarHojasOcultas = mostrarOcultas
    End Sub

    ''' <summary>Trimestre (Enero, Febrero) y Marzo suelta; Enero y Febrero con la pestaña roja.</summary>
    Private Function Arrancar() As MiPanelControl
        ' The config row lists the group name, an empty second cell and the member sheets;
        ' FilasConfig later reads that empty cell back as Nothing. Marzo appears in no row, so the
        ' panel shows it at the root as a loose sheet.
        Dim ruta = CrearLibro("Hojas", {"Enero", "Febrero", "Marzo"}, {"Trimestre", "", "Enero", "Febrero"})
        ' Tab colours are written with ClosedXML and saved before Excel opens the file, so the
        ' opened workbook already has red tabs; S1 relies on this to check that a sheet created in
        ' the group copies Enero's colour.
        Using wb As New XLWorkbook(ruta)
            wb.Worksheet("Enero").TabColor = XLColor.Red
            wb.Worksheet("Febrero").TabColor = XLColor.Red
            wb.Save()
        End Using
        mostrarOcultas = ExcelAddIn1.My.Settings.MostrarHojasOcultas
        host = Entorno.Arrancar(True, ruta)
        Return Panel(host)
    End Function

    ''' <summary>
    ''' Reads ActiveWorkbook on every access instead of caching it, so it always refers to the
    ''' workbook Excel currently shows.
    ''' </summary>
    Private ReadOnly Property Libro As Excel.Workbook
        Get
            Return host.Excel.ActiveWorkbook
        End Get
    End Property

    ''' <summary>
    ''' Looks the sheet up by its current name on each call, so after a rename the tests must use
    ''' the new name.
    ''' </summary>
    Private Function Hoja(nombre As String) As Excel.Worksheet
        Return Libro.Sheets(nombre)
    End Function

    ''' <summary>Lanza un evento del árbol (OnNodeMouseClick, OnKeyDown...) como lo haría el ratón o el teclado.</summary>
    Private Shared Sub Lanzar(p As MiPanelControl, metodo As String, args As EventArgs)
        Entorno.Lanzar(p.TreeView1, metodo, args)
        ' The condition never becomes true, so Esperar simply runs out its 0.3 timeout, giving the
        ' panel time to process the event.
        Esperar(Function() False, 0.3)
    End Sub

    ''' <summary>Clic derecho sobre el nodo, como el usuario: selecciona el nodo y abre su menú.</summary>
    Private Shared Function ClicDerecho(p As MiPanelControl, ruta As String) As ContextMenuStrip
        Clic(p, ruta, MouseButtons.Right)
        Esperar(Function() False, 0.3)
        ' Returns the tree's context menu after the right click has selected the node; Elegir uses
        ' ?. on it in case no menu is attached.
        Return p.TreeView1.ContextMenuStrip
    End Function

    ''' <summary>Abre el menú del nodo y pulsa el elemento.</summary>
    Private Shared Sub Elegir(p As MiPanelControl, ruta As String, item As ToolStripMenuItem)
        ' Como el usuario, se actúa cuando Excel y el panel han terminado de refrescarse
        Esperar(Function() False, 0.3)
        Dim menu = ClicDerecho(p, ruta)
        ' The item is clicked directly while the menu is open; the menu is closed afterwards so
        ' the next right click starts from a closed menu.
        item.PerformClick()
        menu?.Close()
        Esperar(Function() False, 0.3)
    End Sub

    ''' <summary>Responde un InputBox escribiendo el texto y pulsando OK.</summary>
    Private Shared Function Escribir(texto As String) As Action(Of Form)
        Return Sub(f)
                   ' Single() fails the test unless the input form has exactly one TextBox.
                   f.Controls.OfType(Of TextBox)().Single().Text = texto
                   Dialogos.Pulsar("OK")(f)
               End Sub
    End Function

    ''' <summary>Elige un color en el ColorDialog y pulsa OK.</summary>
    Private Shared Function ElegirColor(c As Color) As Action(Of Form)
        Return Sub(f)
                   ' The form shown for a ColorDialog keeps its dialog in the non-public instance
                   ' field owner; setting Color there before pressing OK makes that colour the one
                   ' the dialog returns.
                   Dim cd = DirectCast(f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ColorDialog)
                   cd.Color = c
                   Dialogos.Pulsar("OK")(f)
               End Sub
    End Function

    <Fact>
    Public Sub S1_NuevaHojaAlFinalSueltaYEnUnGrupoConSuColor()
        Dim p = Arrancar()
        p.BtnCrearHoja.PerformClick()
        Esperar(Function() False, 0.3)
        ' ___ConfigTree is the sheet holding the group rows that FilasConfig reads, so it is
        ' filtered out when comparing visible tab order.
        Assert.Equal({"Enero", "Febrero", "Marzo", "Hoja1"}, Pestanas(Libro).Where(Function(n) n <> "___ConfigTree"))
        Assert.Equal({"Trimestre", "Marzo", "Hoja1"}, Hijos(p))
        ' Excel's Tab.Color returns False when a tab has no colour, so the sheet created from the
        ' button is loose, placed last and uncoloured.
        Assert.Equal(False, Hoja("Hoja1").Tab.Color)

        ' Creating a sheet on the group inserts it after the group's last member: Hoja2 lands
        ' between Febrero and Marzo, is appended to the config row, takes Enero's red tab and
        ' becomes the active sheet.
        Elegir(p, "Trimestre", p.ItemCrearNuevaHojaAqui)
        Assert.Equal({"Enero", "Febrero", "Hoja2", "Marzo", "Hoja1"}, Pestanas(Libro).Where(Function(n) n <> "___ConfigTree"))
        Assert.Equal({"Trimestre", Nothing, "Enero", "Febrero", "Hoja2"}, FilasConfig(Libro)(0))
        Assert.Equal({"Enero", "Febrero", "Hoja2"}, Hijos(p, "Trimestre"))
        Assert.Equal(Hoja("Enero").Tab.Color, Hoja("Hoja2").Tab.Color)
        Assert.Equal(Libro.ActiveSheet, Hoja("Hoja2"))
    End Sub

    <Fact>
    Public Sub S2_RenombraEnExcelYEnLaConfiguracionYRechazaNombresLargosOTomados()
        Dim p = Arrancar()
        ' Dialogos answers each dialog in order with the given responders and records each shown
        ' dialog's text in Vistos, in that same order.
        Using d As New Dialogos(Escribir("Ene"))
            Elegir(p, "Trimestre\Enero", p.ItemRenombrarHoja)
        End Using
        Assert.Equal({"Ene", "Febrero", "Marzo"}, Pestanas(Libro).Where(Function(n) n <> "___ConfigTree"))
        Assert.Equal({"Trimestre", Nothing, "Ene", "Febrero"}, FilasConfig(Libro)(0))
        Assert.Equal({"Ene", "Febrero"}, Hijos(p, "Trimestre"))
        ' Un nombre que Excel leería como número se guarda como texto
        Using d As New Dialogos(Escribir("001"))
            Elegir(p, "Trimestre\Ene", p.ItemRenombrarHoja)
        End Using
        Assert.Equal({"Trimestre", Nothing, "001", "Febrero"}, FilasConfig(Libro)(0))
        Assert.Equal({"001", "Febrero"}, Hijos(p, "Trimestre"))

        ' Four dialogs in sequence: a 32-character name (Excel allows 31) is refused with a
        ' message (Vistos(1)); then the double click reopens the rename and "febrero" clashes with
        ' Febrero, since Excel compares sheet names without case (Vistos(3)). Marzo keeps its
        ' name.
        Using d As New Dialogos(Escribir(New String("x"c, 32)), Dialogos.Pulsar("OK"), Escribir("febrero"), Dialogos.Pulsar("OK"))
            Elegir(p, "Marzo", p.ItemRenombrarHojaSuelta)
            p.TreeView1.SelectedNode = Nodo(p, "Marzo")
            Lanzar(p, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(p.TreeView1.SelectedNode, MouseButtons.Left, 2, 5, 5))
            Assert.Contains("31 caracteres", d.Vistos(1))
            Assert.Contains("ya existe", d.Vistos(3))
        End Using
        Assert.Equal({"001", "Febrero", "Marzo"}, Pestanas(Libro).Where(Function(n) n <> "___ConfigTree"))
        Assert.Equal({"Trimestre", "Marzo"}, Hijos(p))
    End Sub

    <Fact>
    Public Sub S3_EliminaTrasConfirmarYRechazaLaUltimaVisible()
        Dim p = Arrancar()
        ' The Delete key asks for confirmation and "No" keeps Enero; the menu delete asks again
        ' and "Yes" removes it.
        Using d As New Dialogos(Dialogos.Pulsar("No"), Dialogos.Pulsar("Yes"))
            p.TreeView1.SelectedNode = Nodo(p, "Trimestre\Enero")
            Lanzar(p, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Equal({"Enero", "Febrero", "Marzo"}, Pestanas(Libro).Where(Function(n) n <> "___ConfigTree"))
            Elegir(p, "Trimestre\Enero", p.ItemEliminarHoja)
        End Using
        ' Deletion is applied asynchronously, so the test waits until the row is just group, blank
        ' cell and Febrero.
        Assert.True(Esperar(Function() FilasConfig(Libro)(0).Length = 3))
        Assert.Equal({"Trimestre", Nothing, "Febrero"}, FilasConfig(Libro)(0))
        Assert.Equal({"Febrero", "Marzo"}, Pestanas(Libro).Where(Function(n) n <> "___ConfigTree"))
        Assert.Equal({"Febrero"}, Hijos(p, "Trimestre"))

        ' With Febrero hidden, Marzo is the only visible sheet, so deleting it must be refused
        ' with a single message.
        Hoja("Febrero").Visible = Excel.XlSheetVisibility.xlSheetHidden
        Using d As New Dialogos()
            Elegir(p, "Marzo", p.ItemEliminarHojaSuelta)
            Assert.Contains("al menos una hoja", d.Vistos.Single())
        End Using
        Assert.Equal({"Febrero", "Marzo"}, Pestanas(Libro).Where(Function(n) n <> "___ConfigTree"))
    End Sub

    <Fact>
    Public Sub S4_DuplicaJustoDetrasDeLaOriginalYEnSuGrupo()
        Dim p = Arrancar()
        Libro.Sheets.Add()
        ' Waits until the panel picks up the sheet added directly in Excel, so the tree reflects
        ' changes made outside it.
        Esperar(Function() Hijos(p).Contains("Hoja1"))
        Elegir(p, "Trimestre\Enero", p.ItemDuplicarHoja)
        ' The copy goes right after the original and inside the same group, with Excel's "(2)"
        ' copy name.
        Assert.True(Esperar(Function() Hijos(p, "Trimestre").SequenceEqual({"Enero", "Enero (2)", "Febrero"})))
        Assert.Equal({"Trimestre", Nothing, "Enero", "Enero (2)", "Febrero"}, FilasConfig(Libro)(0))
        Elegir(p, "Marzo", p.ItemDuplicarHojaSuelta)
        Assert.True(Esperar(Function() Hijos(p).SequenceEqual({"Trimestre", "Marzo", "Marzo (2)", "Hoja1"})))
        Assert.Equal({"Enero", "Enero (2)", "Febrero", "Marzo", "Marzo (2)", "Hoja1"}, Pestanas(Libro).Where(Function(n) n <> "___ConfigTree"))
        ' La copia de una hoja oculta queda oculta y en su grupo
        Hoja("Febrero").Visible = Excel.XlSheetVisibility.xlSheetHidden
        ' Hidden sheets are not in the tree until this option is used; without it
        ' Trimestre\Febrero could not be right-clicked.
        Elegir(p, "", p.ItemMostrarHojasEnArbol)
        Elegir(p, "Trimestre\Febrero", p.ItemDuplicarHoja)
        Assert.Equal({"Trimestre", Nothing, "Enero", "Enero (2)", "Febrero", "Febrero (2)"}, FilasConfig(Libro)(0))
        Assert.Equal(Excel.XlSheetVisibility.xlSheetHidden, Hoja("Febrero (2)").Visible)
    End Sub

    <Fact>
    Public Sub S5_OcultaMuestraYHaceVisiblesLasElegidas()
        Dim p = Arrancar()
        Elegir(p, "Marzo", p.ItemOcultarHojaSuelta)
        Assert.Equal(Excel.XlSheetVisibility.xlSheetHidden, Hoja("Marzo").Visible)
        ' Once Marzo is hidden it disappears from the tree, leaving only the group at the root.
        Assert.True(Esperar(Function() Hijos(p).SequenceEqual({"Trimestre"})))

        Elegir(p, "", p.ItemMostrarHojasEnArbol)
        Elegir(p, "Marzo", p.ItemHacerVisibleHojaSuelta)
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVisible, Hoja("Marzo").Visible)

        ' With Enero and Febrero hidden, Marzo is the last visible sheet, so hiding it is refused
        ' and it stays visible.
        Hoja("Enero").Visible = Excel.XlSheetVisibility.xlSheetHidden
        Hoja("Febrero").Visible = Excel.XlSheetVisibility.xlSheetHidden
        Using d As New Dialogos()
            Elegir(p, "Marzo", p.ItemOcultarHojaSuelta)
            Assert.Contains("al menos una hoja", d.Vistos.Single())
        End Using
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVisible, Hoja("Marzo").Visible)

        ' Los clics van con BeginInvoke: el aviso de selección vacía es modal y lo contesta el siguiente turno
        Dim frm As FrmMostrarHojasOcultas = Nothing
        ' The first responder records the hidden list and presses Aceptar with nothing selected;
        ' the second answers the warning and then selects index 1. The list is {Enero, Febrero},
        ' so index 1 is Febrero and only Febrero is made visible.
        Dim lista As String() = Nothing
        Using d As New Dialogos(Sub(f)
                                    frm = DirectCast(f, FrmMostrarHojasOcultas)
                                    lista = frm.LstHojasOcultas.Items.Cast(Of String).ToArray()
                                    frm.BeginInvoke(New Action(AddressOf frm.BtnAceptar.PerformClick))
                                End Sub,
                                Sub(f)
                                    Dialogos.Pulsar("OK")(f)
                                    frm.BeginInvoke(Sub()
                                                        frm.LstHojasOcultas.SetSelected(1, True)
                                                        frm.BtnAceptar.PerformClick()
                                                    End Sub)
                                End Sub)
            Elegir(p, "", p.ItemHacerVisiblesHojasOcultas)
            Assert.Contains("seleccione al menos una HOJA", d.Vistos(1))
        End Using
        Assert.Equal({"Enero", "Febrero"}, lista)
        Assert.Equal(Excel.XlSheetVisibility.xlSheetHidden, Hoja("Enero").Visible)
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVisible, Hoja("Febrero").Visible)
    End Sub

    <Fact>
    Public Sub S6_EstableceYQuitaElColorDeLaPestana()
        Dim p = Arrancar()
        ' Tab.Color holds an OLE colour, red + green·256 + blue·65536: for (0,128,255) that is 0 +
        ' 32768 + 16711680 = 16744448, which ColorTranslator.ToOle also returns.
        Using d As New Dialogos(ElegirColor(Color.FromArgb(0, 128, 255)))
            Elegir(p, "Marzo", p.ItemEstablecerColorPestanaHojaSuelta)
        End Using
        Assert.Equal(ColorTranslator.ToOle(Color.FromArgb(0, 128, 255)), Hoja("Marzo").Tab.Color)
        ClicDerecho(p, "Marzo").Close()
        ' Checked after the menu has been opened on Marzo, once the sheet has a colour to remove.
        Assert.True(p.ItemQuitarColorPestanaHojaSuelta.Enabled)
        Elegir(p, "Marzo", p.ItemQuitarColorPestanaHojaSuelta)
        ' After removal Tab.Color reads False again, the same as a tab that never had a colour.
        Assert.Equal(False, Hoja("Marzo").Tab.Color)
    End Sub

    <Fact>
    Public Sub S7_SeleccionaLaHojaYAbreElDialogoDeImpresion()
        Dim p = Arrancar()
        ' Febrero gets a value so it is not empty; Marzo stays empty, which is why its print item
        ' text ends in "(hoja vacía)".
        Hoja("Febrero").Cells(1, 1).Value = "Ventas"
        Dim textoDialogo = ""
        Using d As New Dialogos(Sub(f)
                                    ' Captures the label texts of the print dialog and cancels it,
                                    ' so nothing is printed; the only dialog recorded is
                                    ' "Imprimir".
                                    textoDialogo = String.Join(" ", f.Controls.OfType(Of Label).Select(Function(l) l.Text))
                                    Dialogos.Pulsar("Cancelar")(f)
                                End Sub)
            Dim menu = ClicDerecho(p, "Trimestre\Febrero")
            Assert.Equal("Imprimir hoja...", p.ItemImprimirHoja.Text)
            p.ItemImprimirHoja.PerformClick()
            menu.Close()
            Assert.Equal("Imprimir", d.Vistos.Single())
        End Using
        Assert.Contains("Febrero", textoDialogo)
        ' The chosen sheet becomes active before the print dialog opens.
        Assert.Same(Hoja("Febrero"), Libro.ActiveSheet)
        ClicDerecho(p, "Marzo").Close()
        Assert.Equal("Imprimir hoja (hoja vacía)...", p.ItemImprimirHojaSuelta.Text)
    End Sub
End Class

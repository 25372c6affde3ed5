Imports System.Reflection
Imports ClosedXML.Excel
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>W1 a W5: copiar, arrastrar, importar, exportar y compartir hojas entre libros y archivos.</summary>
Public Class LibrosTests
    Implements IDisposable

    ''' <summary>
    ''' Excel instance holding both workbooks; Dispose closes it when it was started.
    ''' </summary>
    Private host As ExcelHost.Anfitrion
    ''' <summary>
    ''' Export dialog defaults are captured when the instance is created and restored in Dispose,
    ''' because W4 sets options in that dialog.
    ''' </summary>
    Private ReadOnly ajustes As String() = {ExcelAddIn1.My.Settings.DlgExportarOpcionesDef, ExcelAddIn1.My.Settings.DlgExportarOpcionesSepHojasDef}
    ''' <summary>
    ''' Files written outside the test folder (W5's shared copies); File.Delete does not throw for a
    ''' missing file, so Dispose works even if a test stopped early.
    ''' </summary>
    Private ReadOnly temporales As New List(Of String)

    ''' <summary>
    ''' Runs once, before the first instance of the class is created.
    ''' </summary>
    Shared Sub New()
        Preparar()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host?.Cerrar()
        ExcelAddIn1.My.Settings.DlgExportarOpcionesDef = ajustes(0)
        ExcelAddIn1.My.Settings.DlgExportarOpcionesSepHojasDef = ajustes(1)
        For Each t In temporales
            IO.File.Delete(t)
        Next
    End Sub

    ' Dos libros: "Origen" sin grupos y "Destino" con el grupo Zona (Norte, Sur) y la hoja suelta Datos
    Private Function ArrancarDosLibros(ParamArray filasExtra As String()()) As ExcelAddIn1.MiPanelControl()
        Dim origen = CrearLibro("Origen", {"Datos", "Resumen"})
        ' Each extra row is {group, "", sheets...}; Skip(2) takes the sheet names so Destino also
        ' gets those sheets. For {"Largos", "", largo} the sheets become Datos, Norte, Sur and the
        ' long-named one.
        Dim hojas = {"Datos", "Norte", "Sur"}.Concat(filasExtra.SelectMany(Function(f) f.Skip(2))).ToArray()
        Dim destino = CrearLibro("Destino", hojas, {New String() {"Zona", "", "Norte", "Sur"}}.Concat(filasExtra).ToArray())
        host = Arrancar(True, origen, destino)
        ' Both workbooks must have their windows before panel 0 (Origen) and panel 1 (Destino) are
        ' fetched.
        Esperar(Function() host.Excel.Windows.Count = 2)
        Return {Panel(host, 0), Panel(host, 1)}
    End Function

    Private Function Libro(nombre As String) As Excel.Workbook
        Return host.Excel.Workbooks(nombre & ".xlsx")
    End Function

    ' Selecciona el nodo (ruta vacía: la raíz) como hace el clic del usuario y pulsa la opción del menú
    Private Shared Sub Accion(p As ExcelAddIn1.MiPanelControl, ruta As String, item As ToolStripMenuItem)
        ' Unlike a right click, this just sets SelectedNode and runs the item, which is enough for
        ' handlers that act on the selected node.
        p.TreeView1.SelectedNode = If(ruta = "", p.TreeView1.Nodes(0), Nodo(p, ruta))
        item.PerformClick()
        Esperar(Function() False, 0.2)
    End Sub

    ' Suelta en el nodo el texto "LIBRO|HOJA" que ofrece el arrastre de otro panel, en su mitad de arriba o de abajo
    Private Shared Sub Soltar(p As ExcelAddIn1.MiPanelControl, n As TreeNode, texto As String, arriba As Boolean)
        Dim b = n.Bounds
        ' DragEventArgs takes screen coordinates; the point is 2 pixels in from the left edge and
        ' 1 pixel inside the top or bottom edge, so it falls in the requested half of the node.
        Dim punto = p.TreeView1.PointToScreen(New Point(b.X + 2, If(arriba, b.Y + 1, b.Bottom - 1)))
        Dim datos As New DataObject(DataFormats.Text, texto)
        Dim args As New DragEventArgs(datos, 0, punto.X, punto.Y, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.Copy)
        ' OnDragDrop is protected, so it is reached through reflection with Copy as the chosen
        ' effect.
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p.TreeView1, {args})
        Esperar(Function() False, 0.3)
    End Sub

    ' Contesta el cuadro de archivo o de carpeta de Mono (un Form cuyo campo owner es el CommonDialog)
    Private Shared Function Elegir(ruta As String) As Action(Of Form)
        Return Sub(f)
                   ' The file and folder dialogs are shown as a nested DialogForm whose owner
                   ' field is the CommonDialog; a folder dialog takes the path directly, a file
                   ' dialog gets the path typed into its name box and its open/save button
                   ' pressed.
                   Dim dlg = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic).GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                   If TypeOf dlg Is FolderBrowserDialog Then
                       DirectCast(dlg, FolderBrowserDialog).SelectedPath = ruta
                       Dialogos.Pulsar("OK")(f)
                   Else
                       Dim campo = Function(nombre As String) GetType(FileDialog).GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                       DirectCast(campo("fileNameComboBox"), ComboBox).Text = ruta
                       DirectCast(campo("openSaveButton"), Button).PerformClick()
                   End If
               End Sub
    End Function

    ' Hojas de un .xlsx leído de nuevo del disco, con "(muy oculta)" tras las muy ocultas
    Private Shared Function HojasDelArchivo(ruta As String) As String()
        Using wb As New XLWorkbook(ruta)
            ' Reads the file again with ClosedXML, so the check covers what was actually written
            ' to disk.
            Return wb.Worksheets.Select(Function(s) s.Name & If(s.Visibility = XLWorksheetVisibility.VeryHidden, " (muy oculta)", "")).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub W1_CopiaEnUnLibroYPegaEnElGrupoYEnLaRaizDelOtroConNombreLibre()
        Dim p = ArrancarDosLibros()
        Accion(p(0), "Datos", p(0).ItemCopiarHojaSuelta)
        Accion(p(1), "Zona", p(1).ItemPegarEnCarpeta)
        p(1).TreeView1.SelectedNode = p(1).TreeView1.Nodes(0)
        Dim tecla As New KeyEventArgs(Keys.Control Or Keys.V)
        ' The second paste goes through Ctrl+V on the root node; OnKeyDown is protected, hence
        ' reflection. Datos already exists in Destino, so the pastes get the first free names:
        ' "Datos (1)" in Zona, then "Datos (2)" at the root.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p(1).TreeView1, {tecla})

        Assert.Equal({"Norte", "Sur", "Datos (1)"}, Hijos(p(1), "Zona"))
        Assert.Equal({"Zona", "Datos", "Datos (2)"}, Hijos(p(1)))
        Assert.Equal({"Zona", Nothing, "Norte", "Sur", "Datos (1)"}, FilasConfig(Libro("Destino"))(0))
        ' Copying leaves the source workbook unchanged.
        Assert.Equal({"Datos", "Resumen"}, Pestanas(Libro("Origen")))
    End Sub

    <Fact>
    Public Sub W2_UnaHojaSoltadaDesdeOtroLibroSeCopiaEnElGrupoYLaPosicion()
        Dim p = ArrancarDosLibros()
        ' Mitad de arriba de una hoja suelta: delante de ella y suelta
        Soltar(p(1), Nodo(p(1), "Datos"), "Origen.xlsx|Resumen", True)
        Assert.True(Esperar(Function() Hijos(p(1)).Contains("Resumen")))
        Assert.Equal({"Zona", "Resumen", "Datos"}, Hijos(p(1)))
        ' Mitad de abajo de una hoja del grupo: detrás de ella en el grupo; sobre el grupo: al final del grupo
        Nodo(p(1), "Zona").Expand()
        ' Lower half of Norte places the copy after Norte in Zona, renamed "Datos (1)"; dropping
        ' on the group node appends to the group, and Resumen becomes "Resumen (1)" because the
        ' first drop already created Resumen.
        Soltar(p(1), Nodo(p(1), "Zona\Norte"), "Origen.xlsx|Datos", False)
        Assert.True(Esperar(Function() Hijos(p(1), "Zona").Length = 3))
        Soltar(p(1), Nodo(p(1), "Zona"), "Origen.xlsx|Resumen", False)
        Assert.True(Esperar(Function() Hijos(p(1), "Zona").Length = 4))
        Assert.Equal({"Zona", Nothing, "Norte", "Datos (1)", "Sur", "Resumen (1)"}, FilasConfig(Libro("Destino"))(0))
        Assert.Equal({"Norte", "Datos (1)", "Sur", "Resumen (1)", "Resumen", "Datos"}, Pestanas(Libro("Destino")).Where(Function(n) n <> "___ConfigTree"))

        ' Una hoja del mismo libro no se copia por esta vía
        Dim antes = Pestanas(Libro("Destino"))
        ' The text names Destino itself, so the drop must leave the tab list exactly as before.
        Soltar(p(1), Nodo(p(1), "Zona"), "Destino.xlsx|Datos", False)
        Assert.Equal(antes, Pestanas(Libro("Destino")))
    End Sub

    <Fact>
    Public Sub W3_ImportaLasHojasElegidasDeUnArchivoEnElGrupoSinTocarElArchivo()
        ' "Tres" está oculta en el archivo; la hoja de nombre largo ya existe en Destino y su copia no se puede renombrar
        Dim largo = "Resumen anual de ventas por mes"
        Dim p = ArrancarDosLibros({"Largos", "", largo})
        Dim fuente = CrearLibro("Fuente", {"Uno", "Dos", "Tres", largo})
        Using wb As New XLWorkbook(fuente)
            wb.Worksheet("Tres").Visibility = XLWorksheetVisibility.Hidden
            wb.Save()
        End Using
        ' The file's bytes are kept to prove at the end that importing never modifies the source
        ' file.
        Dim huella = IO.File.ReadAllBytes(fuente)

        ' Sin hojas elegidas se niega y sigue abierto; Cancelar cierra el archivo sin importar
        Using d As New Dialogos(Elegir(fuente), Sub(f) f.BeginInvoke(Sub()
                                                                         Dialogos.Pulsar("Aceptar")(f)
                                                                         Dialogos.Pulsar("Cancelar")(f)
                                                                     End Sub))
            Accion(p(1), "Zona", p(1).ItemImportarEnCarpeta)
            Assert.Contains(d.Vistos, Function(v) v.Contains("seleccione al menos una hoja"))
        End Using
        Assert.Equal({"Norte", "Sur"}, Hijos(p(1), "Zona"))

        Using d As New Dialogos(Elegir(fuente), Sub(f)
                                                    Dim lista = DirectCast(f, ExcelAddIn1.FrmImportarOpciones).LstHojasImportar
                                                    lista.SetSelected(lista.Items.IndexOf("Uno"), True)
                                                    lista.SetSelected(lista.Items.IndexOf("Tres"), True)
                                                    lista.SetSelected(lista.Items.IndexOf(largo), True)
                                                    Dialogos.Pulsar("Aceptar")(f)
                                                End Sub)
            Accion(p(1), "Zona", p(1).ItemImportarEnCarpeta)
            Assert.Contains(d.Vistos, Function(v) v.Contains("importado con éxito 2 hojas"))
        End Using
        Assert.Equal({"Norte", "Sur", "Uno", "Tres"}, Hijos(p(1), "Zona"))
        ' The source file opened for the import is closed afterwards, leaving only the two
        ' starting workbooks.
        Assert.Equal({"Destino.xlsx", "Origen.xlsx"}, host.Excel.Workbooks.Cast(Of Excel.Workbook).Select(Function(w) w.Name).OrderBy(Function(n) n).ToArray())
        Assert.Equal(huella, IO.File.ReadAllBytes(fuente))
    End Sub

    <Fact>
    Public Sub W4_ExportaUnaHojaSueltaAUnLibroYUnGrupoAUnArchivoPorHoja()
        Dim p = ArrancarDosLibros()
        Dim archivo = IO.Path.Combine(Carpeta, "Exportada.xlsx")
        ' Any file left from an earlier run is removed, so the sheets read back come from this
        ' export.
        IO.File.Delete(archivo)
        Using d As New Dialogos(Elegir(archivo))
            Accion(p(1), "Datos", p(1).ItemExportarHojaSuelta)
            Assert.Contains(d.Vistos, Function(v) v.Contains("han sido exportadas con éxito."))
        End Using
        Assert.Equal({"Datos"}, HojasDelArchivo(archivo))

        For Each conConfig In {True, False}
            ' One folder per option ("export-True", "export-False"), so the two runs don't read
            ' each other's files.
            Dim carpetaDestino = IO.Directory.CreateDirectory(IO.Path.Combine(Carpeta, "export-" & conConfig)).FullName
            Using d As New Dialogos(Sub(f)
                                        Dim frm = DirectCast(f, ExcelAddIn1.FrmExportarOpciones)
                                        If conConfig Then frm.RbchkLlevarConfig.Checked = True Else frm.RbNochkLlevarConfig.Checked = True
                                        frm.RbArchivosIndependientes.Checked = True
                                        Dialogos.Pulsar("Aceptar")(f)
                                    End Sub, Elegir(carpetaDestino))
                Accion(p(1), "Zona", p(1).ItemExportarGrupo)
                Assert.Contains(d.Vistos, Function(v) v.Contains("exportado con éxito los 2 archivos"))
            End Using
            For Each hoja In {"Norte", "Sur"}
                Dim ruta = IO.Path.Combine(carpetaDestino, hoja & ".xlsx")
                If conConfig Then
                    ' Ordinal order puts uppercase sheet names before the underscore of
                    ' ___ConfigTree; the copied config row keeps group Zona but lists only that
                    ' file's own sheet, leaving the fourth cell empty.
                    Assert.Equal({hoja, "___ConfigTree (muy oculta)"}, HojasDelArchivo(ruta).OrderBy(Function(n) n, StringComparer.Ordinal))
                    Using wb As New XLWorkbook(ruta)
                        Dim fila = wb.Worksheet("___ConfigTree").Row(1)
                        Assert.Equal({"Zona", hoja, ""}, {fila.Cell(1).GetString(), fila.Cell(3).GetString(), fila.Cell(4).GetString()})
                    End Using
                Else
                    Assert.Equal({hoja}, HojasDelArchivo(ruta))
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub W5_ComparteHojaYGrupoComoXlsxTemporalSinConfiguracion()
        ' Group Escondido contains only Oculta, which is hidden next, so sharing that group has no
        ' visible sheet to send.
        Dim p = ArrancarDosLibros(New String() {"Escondido", "", "Oculta"})
        CType(Libro("Destino").Sheets("Oculta"), Excel.Worksheet).Visible = Excel.XlSheetVisibility.xlSheetHidden
        Esperar(Function() False, 0.3)
        Dim hoja = IO.Path.Combine(IO.Path.GetTempPath(), "Norte.xlsx")
        Dim grupo = IO.Path.Combine(IO.Path.GetTempPath(), "Zona.xlsx")
        temporales.AddRange({hoja, grupo})

        Using d As New Dialogos()
            Accion(p(1), "Zona\Norte", p(1).ItemCompartirPorCorreo)
            Accion(p(1), "Zona", p(1).ItemCompartirGrupoDeHojasPorCorreo)
            Accion(p(1), "Escondido", p(1).ItemCompartirGrupoDeHojasPorCorreo)
            ' Two messages end with the paths of the temporary files, named after the sheet and
            ' the group; the third reports the group with no visible sheet.
            Assert.Equal(3, d.Vistos.Count)
            Assert.EndsWith(hoja, d.Vistos(0))
            Assert.EndsWith(grupo, d.Vistos(1))
            Assert.Contains("no contiene ninguna hoja visible", d.Vistos(2))
        End Using
        Assert.Equal({"Norte"}, HojasDelArchivo(hoja))
        Assert.Equal({"Norte", "Sur"}, HojasDelArchivo(grupo))
        ' The temporary workbooks used for sharing are closed, so only the two starting workbooks
        ' remain open.
        Assert.Equal(2, host.Excel.Workbooks.Count)
    End Sub
End Class

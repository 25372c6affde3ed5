Imports System.Reflection
Imports ClosedXML.Excel
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>P1-P3 y G1-G10: el árbol y los grupos, manejados desde el panel como lo haría un usuario.</summary>
Public Class GruposTests
    Implements IDisposable

    ''' <summary>
    ''' Abrir assigns this through Arrancar, so Dispose closes the host only when the test got that
    ''' far.
    ''' </summary>
    Private host As ExcelHost.Anfitrion
    ''' <summary>
    ''' Reading Carpeta runs the Entorno module's initializer, which creates the folder, points
    ''' XDG_DATA_HOME inside it and resets the settings. Fields initialize in declaration order, so
    ''' this one must stay above the two that read My.Settings.
    ''' </summary>
    Private ReadOnly carpetaDeAjustes As String = Carpeta ' los ajustes se leen ya en la carpeta temporal de las pruebas
    ''' <summary>
    ''' Some tests change this setting and the remembered group through the panel. Capturing both
    ''' values here lets Dispose put them back, so each test starts from the same values.
    ''' </summary>
    Private ReadOnly ocultasAntes As Boolean = ExcelAddIn1.My.Settings.MostrarHojasOcultas
    Private ReadOnly grupoAntes As String = ExcelAddIn1.My.Settings.DlgSeleccionarGrupoOptDef

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards. Excel is closed before
    ''' the saved settings are written back.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        host?.Cerrar()
        ExcelAddIn1.My.Settings.MostrarHojasOcultas = ocultasAntes
        ExcelAddIn1.My.Settings.DlgSeleccionarGrupoOptDef = grupoAntes
    End Sub

    ''' <summary>Una fila de ___ConfigTree: nombre, descripción, hojas; oculta pone "1" en la columna 100.</summary>
    Private Shared Function Fila(oculta As Boolean, ParamArray celdas As String()) As String()
        ' The row is 100 cells wide, so the hidden flag can sit in column 100. Empty entries are
        ' not written by CrearLibro, so FilasConfig still stops at the first blank after the
        ' sheets. For example, Fila(True, "Secreto", "", "Marzo") gives "Secreto", "", "Marzo",
        ' then blanks, then "1" at index 99.
        Dim f = Enumerable.Repeat("", 100).ToArray()
        celdas.CopyTo(f, 0)
        ' Index 99 becomes column 100 because CrearLibro writes entry c to column c + 1.
        If oculta Then f(99) = "1"
        Return f
    End Function

    ''' <summary>Libro con hojas, grupos, hojas ocultas y colores de pestaña (hoja, color OLE), y el complemento arrancado.</summary>
    Private Function Abrir(hojas As String(), filas As String()(), Optional ocultas As String() = Nothing, Optional colores As Object() = Nothing) As ExcelAddIn1.MiPanelControl
        ' The file is written first and then reopened with ClosedXML to add hidden sheets and tab
        ' colours. It is saved before Arrancar, so Excel opens the finished workbook.
        Dim ruta = CrearLibro("Grupos", hojas, filas)
        Using wb As New XLWorkbook(ruta)
            ' Nothing for ocultas or colores is treated as an empty array.
            For Each h In If(ocultas, {})
                wb.Worksheet(h).Visibility = XLWorksheetVisibility.Hidden
            Next
            ' colores is a flat list of pairs: sheet name, then OLE colour. {"Enero", 255,
            ' "Febrero", 255} runs with i = 0 and i = 2.
            For i = 0 To If(colores, {}).Length - 1 Step 2
                wb.Worksheet(CStr(colores(i))).SetTabColor(XLColor.FromColor(ColorTranslator.FromOle(CInt(colores(i + 1)))))
            Next
            wb.Save()
        End Using
        ' Starts as licensed, with CtrlActivados True and VersionEntregaAPP "3", as
        ' Entorno.Arrancar sets them.
        host = Arrancar(True, ruta)
        Return Panel(host)
    End Function

    Private ReadOnly Property Libro As Excel.Workbook
        Get
            ' Abrir opens a single workbook, and the COM collection counts from 1.
            Return host.Excel.Workbooks(1)
        End Get
    End Property

    Private Function Hoja(nombre As String) As Excel.Worksheet
        Return Libro.Sheets(nombre)
    End Function

    ''' <summary>Las pestañas del libro sin la hoja de configuración.</summary>
    Private Function Tabs() As String()
        ' ___ConfigTree is still listed among the sheets even when very hidden, so it is filtered
        ' out here.
        Return Pestanas(Libro).Where(Function(h) h <> "___ConfigTree").ToArray()
    End Function

    Private Function Colores(ParamArray hojas As String()) As Object()
        ' The colour is returned as Excel gives it. The assertions compare a tab with no colour
        ' against False.
        Return hojas.Select(Function(h) Hoja(h).Tab.Color).ToArray()
    End Function

    Private Function Grupo(n As Integer) As String()
        ' FilasConfig counts rows from 0 here. Skipping the name and description leaves only the
        ' sheet names, so a row "Dos", "", "Febrero" yields {"Febrero"}.
        Return FilasConfig(Libro)(n).Skip(2).ToArray()
    End Function

    ''' <summary>Hace la acción con sus diálogos contestados en orden y devuelve los textos vistos. Cada acción lleva
    ''' su Dialogos porque un diálogo que se reutiliza (ColorDialog) es cada vez el mismo formulario.</summary>
    Private Shared Function Responder(accion As Action, ParamArray respuestas As Action(Of Form)()) As List(Of String)
        ' The Dialogos timer starts in its constructor, before the action runs. Modal dialogs that
        ' block inside accion() are then answered by its ticks. The list it returns is still
        ' readable after Dispose, which only stops the timer.
        Using d As New Dialogos(respuestas)
            accion()
            Return d.Vistos
        End Using
    End Function

    ''' <summary>Clic derecho sobre el nodo y clic en el elemento del menú que se abre.</summary>
    Private Shared Function Menu(p As ExcelAddIn1.MiPanelControl, ruta As String, elemento As ToolStripMenuItem, ParamArray respuestas As Action(Of Form)()) As List(Of String)
        ' The right click selects the node, so the menu item acts on it. All four context menus
        ' are then closed so none stays open into the next step.
        Return Responder(Sub()
                             Clic(p, ruta, MouseButtons.Right)
                             elemento.PerformClick()
                             For Each m In {p.MenuCarpetas, p.MenuRaiz, p.MenuHojas, p.MenuHojasSueltas}
                                 m.Close()
                             Next
                         End Sub, respuestas)
    End Function

    ''' <summary>Actúa en el diálogo fuera del tic de Dialogos que lo atiende, para que Dialogos conteste también
    ''' los mensajes que abra.</summary>
    Private Shared Function Despues(accion As Action(Of Form)) As Action(Of Form)
        ' BeginInvoke runs the action after the current tick handler returns. The dialog is
        ' already in Dialogos' answered set, so it is not answered twice, and a later tick can
        ' answer a message box the action opens.
        Return Sub(f) f.BeginInvoke(Sub() accion(f))
    End Function

    Private Shared Sub Pulsar(f As Form, boton As String)
        ' When the named button is missing, OK is pressed instead, as on a plain message box.
        Call If(Dialogos.Boton(f, boton), Dialogos.Boton(f, "OK")).PerformClick()
    End Sub

    ''' <summary>Escribe en el cuadro de texto del diálogo y pulsa Aceptar (u otros botones).</summary>
    Private Shared Function Escribir(texto As String, ParamArray botones As String()) As Action(Of Form)
        ' The text goes into the first TextBox found depth first, then each button is pressed in
        ' turn. Extra buttons let a test leave a dialog after its entry is rejected, as G1 does
        ' with Aceptar then Cancelar.
        Return Despues(Sub(f)
                           Campo(f).Text = texto
                           For Each b In If(botones.Length = 0, {"Aceptar"}, botones)
                               Pulsar(f, b)
                           Next
                       End Sub)
    End Function

    Private Shared Function Campo(c As Control) As TextBox
        ' Depth-first over child controls, returning the first TextBox in control order, or
        ' Nothing if there is none.
        For Each h As Control In c.Controls
            Dim t = If(TryCast(h, TextBox), Campo(h))
            If t IsNot Nothing Then Return t
        Next
        Return Nothing
    End Function

    ''' <summary>Suelta el nodo arrastrado en la mitad de arriba o de abajo del destino ("" el hueco bajo el último
    ''' nodo), con los datos que pone TreeView1_ItemDrag: el nodo y, si es hoja, "LIBRO|HOJA".</summary>
    Private Sub Soltar(p As ExcelAddIn1.MiPanelControl, arrastrado As String, destino As String, Optional arriba As Boolean = True)
        Dim n = Nodo(p, arrastrado)
        Dim datos As New DataObject()
        datos.SetData(GetType(TreeNode), n)
        ' Sheet nodes carry Name "HOJA". Only they get the "LIBRO|HOJA" text, matching what the
        ' panel's ItemDrag puts in the data.
        If n.Name = "HOJA" Then datos.SetData(DataFormats.Text, Libro.Name & "|" & n.Text)
        Dim ultimo = p.TreeView1.Nodes(0).LastNode
        ' Descends through expanded last children to reach the lowest node drawn. The blank target
        ' 20 pixels below it then hits no node.
        While ultimo.IsExpanded AndAlso ultimo.Nodes.Count > 0
            ultimo = ultimo.LastNode
        End While
        Dim b = If(destino = "", New Rectangle(5, ultimo.Bounds.Bottom + 20, 1, 1), Nodo(p, destino).Bounds)
        ' DragEventArgs takes screen coordinates. arriba picks Top + 1 or Bottom - 2 to land in
        ' the upper or lower half of the target.
        Dim punto = p.TreeView1.PointToScreen(New Point(b.X + 2, If(arriba, b.Top + 1, b.Bottom - 2)))
        ' Copy and Move are allowed and the effect starts as None. OnDragEnter must turn it into
        ' Move, which the assertion checks, before the drop is sent.
        Dim args As New DragEventArgs(datos, 0, punto.X, punto.Y, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
        Lanzar(p.TreeView1, "OnDragEnter", args)
        Assert.Equal(DragDropEffects.Move, args.Effect)
        Lanzar(p.TreeView1, "OnDragDrop", args)
        ' Processes messages for 0.3 seconds so updates the panel posts after the drop can run.
        Esperar(Function() False, 0.3)
    End Sub

    <Fact>
    Public Sub P1_ArbolConGruposHojasSueltasGrupoOcultoHojasOcultasYColorDeGrupo()
        ' "Secreto" is a hidden group, so its sheet Marzo stays out of the tree. Escondida is a
        ' hidden sheet, so it appears only after the show-hidden-sheets item. Both Trimestre
        ' sheets are tinted 255, which the group node takes as its text colour.
        Dim p = Abrir({"Enero", "Febrero", "Marzo", "Abril", "Escondida"},
                      {Fila(False, "Trimestre", "Primero", "Enero", "Febrero"), Fila(True, "Secreto", "", "Marzo")},
                      {"Escondida"}, {"Enero", 255, "Febrero", 255})
        Assert.Equal("Hojas y grupos de hojas", p.TreeView1.Nodes(0).Text)
        Assert.Equal({"Trimestre", "Abril"}, Hijos(p))
        Assert.Equal({"Enero", "Febrero"}, Hijos(p, "Trimestre"))
        Assert.Equal(ColorTranslator.FromOle(255), Nodo(p, "Trimestre").ForeColor)
        Nodo(p, "Trimestre").Expand()
        Menu(p, "", p.ItemMostrarHojasEnArbol)
        ' The tree is rebuilt after the menu click returns, hence the wait. The expanded state of
        ' Trimestre must survive the rebuild.
        Assert.True(Esperar(Function() Hijos(p).Contains("Escondida")))
        Assert.True(Nodo(p, "Trimestre").IsExpanded)
        Hoja("Febrero").Activate()
        ' Activating a sheet in Excel moves the tree selection to its node while keeping its group
        ' open.
        Assert.True(Esperar(Function() p.TreeView1.SelectedNode?.Text = "Febrero" AndAlso Nodo(p, "Trimestre").IsExpanded))
    End Sub

    <Fact>
    Public Sub P2_ClicActivaLaHojaYLaEtiquetaMuestraLaDescripcion()
        Dim p = Abrir({"Enero", "Febrero"}, {Fila(False, "Trimestre", "Primero", "Enero", "Febrero")})
        Nodo(p, "Trimestre").Expand()
        ' A left click on a sheet node activates that sheet. Selecting a group node shows its
        ' description in the label.
        Clic(p, "Trimestre\Febrero", MouseButtons.Left)
        Assert.Equal("Febrero", CType(host.Excel.ActiveSheet, Excel.Worksheet).Name)
        p.TreeView1.SelectedNode = Nodo(p, "Trimestre")
        Assert.Equal("Grupo ""Trimestre"": Primero", p.lblDescripcion.Text)
    End Sub

    <Fact>
    Public Sub P3_ExpandirYContraerTodo()
        Dim p = Abrir({"Enero", "Febrero"}, {Fila(False, "Uno", "", "Enero"), Fila(False, "Dos", "", "Febrero")})
        Menu(p, "", p.ItemExpandirTodo)
        Assert.True(Nodo(p, "Uno").IsExpanded AndAlso Nodo(p, "Dos").IsExpanded)
        Menu(p, "", p.ItemContraerTodo)
        Assert.False(Nodo(p, "Uno").IsExpanded OrElse Nodo(p, "Dos").IsExpanded)
        ' Collapsing everything still leaves the root node expanded.
        Assert.True(p.TreeView1.Nodes(0).IsExpanded)
    End Sub

    <Fact>
    Public Sub G1_CrearGrupoCreaLaHojaDeConfiguracionYRechazaNombresVaciosORepetidos()
        ' With no rows, no ___ConfigTree exists at first, so the first group creates it very
        ' hidden and protected. The name "  Ventas " is stored trimmed.
        Dim p = Abrir({"Enero"}, {})
        Responder(Sub() p.BtnCrearGrupo.PerformClick(), Escribir("  Ventas "))
        Dim cfg = Hoja("___ConfigTree")
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVeryHidden, cfg.Visible)
        Assert.True(cfg.ProtectContents)
        ' The description cell was never written, so it reads back as Nothing.
        Assert.Equal({"Ventas", Nothing}, FilasConfig(Libro).Single())
        Assert.Equal({"Ventas", "Enero"}, Hijos(p))
        Assert.Contains(Menu(p, "", p.ItemCrearGrupoRaiz, Escribir(" ", "Aceptar", "Cancelar")), Function(v) v.Contains("Debe ingresar un nombre"))
        Assert.Contains(Menu(p, "", p.ItemCrearGrupoRaiz, Escribir("Ventas")), Function(v) v.Contains("Existe un grupo"))
        ' Both rejected attempts must leave the single row in place.
        Assert.Single(FilasConfig(Libro))
    End Sub

    <Fact>
    Public Sub G2_RenombrarGrupoEnLaColumnaAYRechazarUnNombreTomado()
        Dim p = Abrir({"Enero", "Febrero"}, {Fila(False, "Uno", "", "Enero"), Fila(False, "Dos", "", "Febrero")})
        Menu(p, "Uno", p.ItemRenombrar, Escribir("Primero"))
        Assert.Equal({"Primero", "Dos"}, FilasConfig(Libro).Select(Function(f) f(0)))
        Assert.Equal({"Enero"}, Grupo(0))
        Assert.Equal({"Primero", "Dos"}, Hijos(p))
        p.TreeView1.SelectedNode = Nodo(p, "Primero")
        ' F2 on the selected node reaches the same rename path as the menu, and a name already
        ' taken is refused.
        Dim vistos = Responder(Sub() Lanzar(p.TreeView1, "OnKeyDown", New KeyEventArgs(Keys.F2)), Escribir("Dos"))
        Assert.Contains(vistos, Function(v) v.Contains("Existe un grupo"))
        Assert.Equal({"Primero", "Dos"}, FilasConfig(Libro).Select(Function(f) f(0)))
    End Sub

    <Fact>
    Public Sub G3_EliminarGrupoTrasConfirmarDevuelveSusHojasALaRaiz()
        Dim p = Abrir({"Enero", "Febrero", "Marzo"}, {Fila(False, "Uno", "", "Enero", "Febrero"), Fila(False, "Dos", "", "Marzo")})
        ' Answering No keeps both rows. Yes removes the group, and its sheets return to the root
        ' after the remaining group.
        Menu(p, "Uno", p.ItemEliminarGrupo, Dialogos.Pulsar("No"))
        Assert.Equal(2, FilasConfig(Libro).Count)
        Menu(p, "Uno", p.ItemEliminarGrupo, Dialogos.Pulsar("Yes"))
        Assert.Equal({"Dos"}, FilasConfig(Libro).Select(Function(f) f(0)))
        Assert.Equal({"Dos", "Enero", "Febrero"}, Hijos(p))
    End Sub

    <Fact>
    Public Sub G4_EliminarTodosLosGruposBorraLaHojaDeConfiguracion()
        Dim p = Abrir({"Enero", "Febrero", "Marzo"}, {Fila(False, "Uno", "", "Enero"), Fila(False, "Dos", "", "Marzo")})
        Menu(p, "", p.ItemEliminarTodasLasCarpetas, Dialogos.Pulsar("Yes"))
        ' With no groups left, ___ConfigTree is gone from the tabs. The tab order follows the
        ' tree: Uno's sheet, Dos's sheet, then the loose one.
        Assert.Equal({"Enero", "Marzo", "Febrero"}, Pestanas(Libro))
        Assert.Equal({"Enero", "Marzo", "Febrero"}, Hijos(p))
    End Sub

    <Fact>
    Public Sub G5_DescripcionesSeEditanSeQuitanYSeQuitanTodas()
        Dim p = Abrir({"Enero", "Febrero"}, {Fila(False, "Uno", "Antigua", "Enero"), Fila(False, "Dos", "Otra", "Febrero")})
        Menu(p, "Uno", p.ItemEditarDescripcion, Escribir("Ventas del norte"))
        Assert.Equal("Ventas del norte", FilasConfig(Libro)(0)(1))
        Assert.Equal("Grupo ""Uno"": Ventas del norte", p.lblDescripcion.Text)
        Menu(p, "Uno", p.ItemQuitarDescripcion)
        Assert.Equal({Nothing, "Otra"}, FilasConfig(Libro).Select(Function(f) f(1)))
        Menu(p, "", p.ItemEliminarTodasLasDescripociones, Dialogos.Pulsar("Yes"))
        Assert.Equal({Nothing, Nothing}, FilasConfig(Libro).Select(Function(f) f(1)))
        ' The node Tag holds the description and is "" once all descriptions are removed.
        Assert.Equal("", CStr(Nodo(p, "Dos").Tag))
    End Sub

    Private Shared Function Elegir(grupo As String) As Action(Of Form)
        Return Sub(f)
                   ' An empty grupo keeps the list's preselected item. G6 uses this to check that
                   ' the group chosen last, "Dos", is offered again.
                   If grupo <> "" Then DirectCast(f, ExcelAddIn1.FrmSeleccionarGrupo).LstGrupos.SelectedItem = grupo
                   Dialogos.Boton(f, "Aceptar").PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub G6_AsignarHojaAGrupoRecordandoElUltimoYSacarlaConLasPestanasEnOrden()
        Dim p = Abrir({"Enero", "Suelta", "Otra", "Febrero"}, {Fila(False, "Uno", "", "Enero"), Fila(False, "Dos", "", "Febrero")})
        ' Assigned sheets are appended to the group, and their tabs move beside the group's other
        ' sheets. A sheet taken out of the group returns to the root, and its tab goes after the
        ' grouped ones.
        Menu(p, "Otra", p.ItemAsignarHojaAGrupo, Elegir("Dos"))
        Menu(p, "Suelta", p.ItemAsignarHojaAGrupo, Elegir(""))
        Assert.Equal({"Febrero", "Otra", "Suelta"}, Hijos(p, "Dos"))
        Assert.Equal({"Febrero", "Otra", "Suelta"}, Grupo(1))
        Assert.Equal({"Enero", "Febrero", "Otra", "Suelta"}, Tabs())
        Nodo(p, "Dos").Expand()
        Menu(p, "Dos\Otra", p.ItemSacarDeCarpeta)
        Assert.Equal({"Uno", "Dos", "Otra"}, Hijos(p))
        Assert.Equal({"Febrero", "Suelta"}, Grupo(1))
        Assert.Equal({"Enero", "Febrero", "Suelta", "Otra"}, Tabs())
    End Sub

    <Fact>
    Public Sub G7_OcultarGrupoConYSinSusHojasYMostrarloDeNuevo()
        Dim p = Abrir({"Enero", "Febrero", "Marzo"}, {Fila(False, "Uno", "", "Enero"), Fila(False, "Dos", "", "Febrero")})
        ' No hides only the group. Yes also hides its sheets, so Enero stays visible while Febrero
        ' is hidden. Both rows get "1" in column 100.
        Menu(p, "Uno", p.ItemOcultarGrupo, Dialogos.Pulsar("No"))
        Menu(p, "Dos", p.ItemOcultarGrupo, Dialogos.Pulsar("Yes"))
        Assert.Equal({"1", "1"}, {CStr(Hoja("___ConfigTree").Cells(1, 100).Value), CStr(Hoja("___ConfigTree").Cells(2, 100).Value)})
        Assert.Equal({"Marzo"}, Hijos(p))
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVisible, Hoja("Enero").Visible)
        Assert.Equal(Excel.XlSheetVisibility.xlSheetHidden, Hoja("Febrero").Visible)
        ' The first Aceptar with nothing selected opens a message that the queued Pulsar("OK")
        ' answers while the click blocks. After that, "Dos" is selected and accepted, and the
        ' final Yes answers the next question. Despues keeps all this outside the tick, so those
        ' answers can arrive.
        Dim elegir = Despues(Sub(f)
                                 Pulsar(f, "Aceptar")
                                 DirectCast(f, ExcelAddIn1.FrmMostrarGruposOcultos).LstGruposOcultos.SelectedItem = "Dos"
                                 Pulsar(f, "Aceptar")
                             End Sub)
        Dim vistos = Menu(p, "", p.ItemMostrarGruposOcultos, elegir, Dialogos.Pulsar("OK"), Dialogos.Pulsar("Yes"))
        Assert.Contains(vistos, Function(v) v.Contains("seleccione al menos un grupo"))
        Assert.Equal({"Dos", "Marzo"}, Hijos(p))
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVisible, Hoja("Febrero").Visible)

        ' Con todas las hojas visibles en el grupo, ocultarlas se niega y nada cambia
        Hoja("Enero").Visible = Excel.XlSheetVisibility.xlSheetHidden
        ' Hiding Enero and Marzo directly in Excel leaves Febrero, in group Dos, as the workbook's
        ' only visible sheet.
        Hoja("Marzo").Visible = Excel.XlSheetVisibility.xlSheetHidden
        vistos = Menu(p, "Dos", p.ItemOcultarGrupo, Dialogos.Pulsar("Yes"))
        Assert.Contains(vistos, Function(v) v.Contains("al menos una hoja de cálculo visible"))
        Assert.Equal("0", CStr(Hoja("___ConfigTree").Cells(2, 100).Value))
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVeryHidden, Hoja("___ConfigTree").Visible)
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVisible, Hoja("Febrero").Visible)
        Assert.Equal({"Dos"}, Hijos(p))
    End Sub

    <Fact>
    Public Sub G8_OrdenarLasHojasDeUnGrupoEnAmbosSentidos()
        ' The sort ignores case, placing "abril" before "Enero". The loose sheet Suelta keeps its
        ' tab after the group.
        Dim p = Abrir({"Marzo", "abril", "Enero", "Suelta"}, {Fila(False, "Meses", "", "Marzo", "abril", "Enero")})
        Menu(p, "Meses", p.ItemOrdenAscendente)
        Assert.Equal({"abril", "Enero", "Marzo", "Suelta"}, Tabs())
        Assert.Equal({"abril", "Enero", "Marzo"}, Grupo(0))
        Assert.Equal({"abril", "Enero", "Marzo"}, Hijos(p, "Meses"))
        Menu(p, "Meses", p.ItemOrdenDescendente)
        Assert.Equal({"Marzo", "Enero", "abril", "Suelta"}, Tabs())
        Assert.Equal({"Marzo", "Enero", "abril"}, Grupo(0))
        Assert.Equal({"Marzo", "Enero", "abril"}, Hijos(p, "Meses"))
    End Sub

    <Fact>
    Public Sub G9_ColoresDePestanaPorGrupoYQuitarlosTodos()
        Dim p = Abrir({"Enero", "Febrero", "Marzo", "Suelta"}, {Fila(False, "Uno", "", "Enero", "Febrero"), Fila(False, "Dos", "", "Marzo")},
                      colores:={"Suelta", 255})
        Dim azul = ColorTranslator.ToOle(Color.Blue)
        ' Presetting the reused ColorDialog means that when Dialogos presses its OK button, the
        ' chosen colour is blue.
        p.ColorDialog1.Color = Color.Blue
        Menu(p, "Uno", p.ItemEstablecerColor)
        Assert.Equal({azul, azul, False}, Colores("Enero", "Febrero", "Marzo"))
        Assert.True(Esperar(Function() Nodo(p, "Uno").ForeColor.ToArgb() = Color.Blue.ToArgb()))
        Menu(p, "Dos", p.ItemEstablecerColor)
        ' Dos was tinted too, so removing Uno's colour leaves only Marzo blue.
        Menu(p, "Uno", p.ItemQuitarColor)
        Assert.Equal({False, False, azul}, Colores("Enero", "Febrero", "Marzo"))
        Menu(p, "Uno", p.ItemEstablecerColor)
        ' Removing colour from all groups spares the loose sheet Suelta. A separate item clears
        ' loose sheets.
        Menu(p, "", p.ItemQuitarColorATodosLosGrupos, Dialogos.Pulsar("Yes"))
        Assert.Equal({False, False, False, 255}, Colores("Enero", "Febrero", "Marzo", "Suelta"))
        Menu(p, "", p.ItemQuitarColorPestanaHojas, Dialogos.Pulsar("Yes"))
        Assert.Equal({False}, Colores("Suelta"))
    End Sub

    <Fact>
    Public Sub G10_ArrastrarHojasYGruposDentroDelPanel()
        Dim p = Abrir({"Enero", "Febrero", "Marzo", "Suelta", "Otra", "007"}, {Fila(False, "Uno", "", "Enero", "Febrero"), Fila(False, "Dos", "", "Marzo"), Fila(True, "Tres", "", "007")})
        Menu(p, "", p.ItemExpandirTodo)
        ' Dropping on a group node appends the sheet to that group.
        Soltar(p, "Suelta", "Dos")
        Assert.Equal({"Marzo", "Suelta"}, Grupo(1))
        Assert.True(Esperar(Function() Hijos(p, "Dos").SequenceEqual({"Marzo", "Suelta"})))
        ' El grupo oculto sigue oculto tras reescribirse ___ConfigTree, y su hoja "007" sigue escrita como texto
        Assert.Equal("1", CStr(Hoja("___ConfigTree").Cells(3, 100).Value))
        Assert.Equal({"007"}, Grupo(2))
        Assert.DoesNotContain("Tres", Hijos(p))
        ' Dropping in the blank area below the tree puts the sheet back at the root.
        Soltar(p, "Dos\Suelta", "")
        Assert.Equal({"Marzo"}, Grupo(1))
        Assert.True(Esperar(Function() Hijos(p).SequenceEqual({"Uno", "Dos", "Suelta", "Otra"})))
        ' The upper half of Febrero inserts the sheet before it, in both the row and the tabs.
        Soltar(p, "Suelta", "Uno\Febrero")
        Assert.Equal({"Enero", "Suelta", "Febrero"}, Grupo(0))
        Assert.Equal({"Enero", "Suelta", "Febrero", "Marzo", "007", "Otra"}, Tabs())
        Assert.True(Esperar(Function() Hijos(p, "Uno").SequenceEqual({"Enero", "Suelta", "Febrero"})))
        ' The lower half of a root sheet places the dragged sheet after it, outside any group.
        Soltar(p, "Uno\Suelta", "Otra", arriba:=False)
        Assert.Equal({"Enero", "Febrero"}, Grupo(0))
        Assert.Equal({"Enero", "Febrero", "Marzo", "007", "Otra", "Suelta"}, Tabs())
        Assert.True(Esperar(Function() Hijos(p).SequenceEqual({"Uno", "Dos", "Otra", "Suelta"})))
        ' Dropping one group on another reorders the rows and moves whole blocks of tabs. The
        ' hidden group Tres keeps its flag and stays out of the tree.
        Soltar(p, "Dos", "Uno")
        Assert.Equal({"Dos", "Uno", "Tres"}, FilasConfig(Libro).Select(Function(f) f(0)))
        Assert.Equal("1", CStr(Hoja("___ConfigTree").Cells(3, 100).Value))
        Assert.Equal({"Marzo", "Enero", "Febrero", "007", "Otra", "Suelta"}, Tabs())
        Assert.True(Esperar(Function() Hijos(p).Take(2).SequenceEqual({"Dos", "Uno"})))
        Assert.DoesNotContain("Tres", Hijos(p))
    End Sub
End Class

' Adds the option and visibility actions behind the tree panel's menus. It gives dropdown menus
' rounded corners and a border colour, hides, shows and creates sheets and groups, clears tab
' colours, stores display options in My.Settings and restores the splitter size. Sheet nodes are
' named "HOJA" and carry the sheet name in Tag, while group nodes have names starting with
' "GRUPO_". Each group row on the NOMBRE_HOJA_CONFIG sheet holds the group name in column 1 and
' its child sheet names from column 3 onward. Workbook edits run with ScreenUpdating,
' DisplayAlerts and RecargarHojasOnClic turned off, and these are restored in Finally before
' CargarHojasEnArbol rebuilds the tree.
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class MiPanelControl
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Asks DWM for small rounded corners and a border colour on the dropdown's native window. If
    ''' the corner request fails, it falls back to a clipping region.
    ''' </summary>
    Private Sub AplicarEsteticaAVentanaMenu(controlMenu As ToolStripDropDown)
        If controlMenu Is Nothing Then
            Return
        End If

        Try
            ' Reading Handle makes sure the native window exists, so the attributes are applied to
            ' a real HWND.
            Dim hwndMenu As IntPtr = controlMenu.Handle
            If hwndMenu <> IntPtr.Zero Then
                Dim esquinasRedondeadas As Integer = DWMWCP_ROUNDSMALL
                ' DwmSetWindowAttribute returns an HRESULT. Zero means the corner preference was
                ' accepted, and the value is kept to choose the fallback below.
                Dim resultadoRedondeadas = DwmSetWindowAttribute(
            hwndMenu,
            DWMWA_WINDOW_CORNER_PREFERENCE,
            esquinasRedondeadas,
            Marshal.SizeOf(esquinasRedondeadas)
        )

                ' The border colour result is ignored. A failure only leaves the default border.
                DwmSetWindowAttribute(
            hwndMenu,
            DWMWA_BORDER_COLOR,
            ColorMenuBorderInt,
            Marshal.SizeOf(ColorMenuBorderInt)
        )

                ' The GDI region fallback runs only when DWM rejected the corner request, and
                ' never while esPrimeraAperturaMenu is set.
                If resultadoRedondeadas <> 0 AndAlso Not esPrimeraAperturaMenu Then
                    AplicarRegionRedondeada(controlMenu)
                End If
            End If

        Catch ex As Exception
            ' Errors are written to debug output only, so a styling failure never stops the menu
            ' from opening.
            Debug.WriteLine("Error controlado al blindar ventana de menú: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Clips the dropdown to a rounded rectangle the size of its current bounds. Because it uses
    ''' the current size, it must run after the menu has been laid out.
    ''' </summary>
    Private Sub AplicarRegionRedondeada(menu As ToolStripDropDown)
        If menu Is Nothing Then Exit Sub
        Try
            Dim menuWidth As Integer = menu.Width
            Dim menuHeight As Integer = menu.Height
            ' A zero or negative size would give an empty region and hide the menu, so sizing is
            ' checked first.
            If menuWidth > 0 AndAlso menuHeight > 0 Then
                ' The last two arguments are the corner ellipse width and height. With a 200x120
                ' menu the region spans (0,0)-(200,120) with 4-pixel rounded corners.
                Dim hRegion As IntPtr = CreateRoundRectRgn(0, 0, menuWidth, menuHeight, 4, 4)
                If hRegion <> IntPtr.Zero Then
                    menu.Region = Region.FromHrgn(hRegion)
                    ' Region.FromHrgn copia la región: el objeto GDI se libera
                    DeleteObject(hRegion)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine("Error controlado en región redondeada nativa: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The four highlight options are stored as the strings "1" to "4". Each handler sets the field
    ''' and then saves it and pushes it to every panel.
    ''' </summary>
    Private Sub ItemSinResalte_Click(sender As Object, e As EventArgs) Handles ItemSinResalte.Click
        OpcionResalteParaNombresHojas = "1"
        GuardarYSincronizarResalte(OpcionResalteParaNombresHojas)
    End Sub


    Private Sub ItemColorNombresHojas_Click(sender As Object, e As EventArgs) Handles ItemColorNombresHojas.Click
        OpcionResalteParaNombresHojas = "2"
        GuardarYSincronizarResalte(OpcionResalteParaNombresHojas)
    End Sub


    Private Sub ItemLíneaInferiorNombres_Click(sender As Object, e As EventArgs) Handles ItemLíneaInferiorNombres.Click
        OpcionResalteParaNombresHojas = "3"
        GuardarYSincronizarResalte(OpcionResalteParaNombresHojas)
    End Sub


    Private Sub ItemColorYLineaInferiorNombres_Click(sender As Object, e As EventArgs) Handles ItemColorYLineaInferiorNombres.Click
        OpcionResalteParaNombresHojas = "4"
        GuardarYSincronizarResalte(OpcionResalteParaNombresHojas)
    End Sub


    ''' <summary>
    ''' Toggles the selected sheet between visible and hidden, based on its current state. It
    ''' refuses to hide the last visible worksheet and rebuilds the tree afterwards.
    ''' </summary>
    Public Sub AlternarVisibilidadHojaSeleccionada()
        ' Only sheet nodes can be toggled. Group nodes and the root are ignored.
        If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Name <> "HOJA" Then Exit Sub
        If libroActual Is Nothing Then Exit Sub

        Try
            Dim nombreHoja As String = TreeView1.SelectedNode.Tag.ToString()
            ' The Tag may name a sheet that was renamed or deleted, so the sheet's existence is
            ' checked before indexing Sheets.
            If Not ExisteHojaFisica(nombreHoja) Then Exit Sub

            Dim hoja As Excel.Worksheet = CType(libroActual.Sheets(nombreHoja), Excel.Worksheet)

            If hoja.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                ' Counts visible worksheets before hiding one. For example, with Hoja1 visible and
                ' Hoja2 hidden the count is 1, so hiding Hoja1 is refused with a warning.
                Dim cantidadHojasVisibles As Integer = 0
                For Each wsCount As Excel.Worksheet In libroActual.Worksheets
                    If wsCount.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                        cantidadHojasVisibles += 1
                    End If
                Next
                If cantidadHojasVisibles <= 1 Then
                    MessageBox.Show("Excel requiere que al menos una hoja permanezca visible en el libro. No se puede ocultar esta pestaña.",
                    "MT Sheet Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If

            libroActual.Application.ScreenUpdating = False
            libroActual.Application.DisplayAlerts = False
            ' RecargarHojasOnClic stays False while the sheet changes and is activated. The
            ' Finally block sets it back to True on every exit path.
            RecargarHojasOnClic = False

            If hoja.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                hoja.Visible = Excel.XlSheetVisibility.xlSheetHidden
            Else
                hoja.Visible = Excel.XlSheetVisibility.xlSheetVisible
                RecargarHojasOnClic = False
                ' A sheet that has just been unhidden is activated so the user lands on it.
                hoja.Activate()
                RecargarHojasOnClic = True
            End If

            RecargarHojasOnClic = True

            ' The tree is rebuilt with the toggled sheet's name passed in, so the rebuild can
            ' refer back to that sheet.
            CargarHojasEnArbol(nombreHoja)

        Catch ex As Exception
            Debug.WriteLine("Error al alternar visibilidad de la hoja desde el menú: " & ex.Message)
        Finally
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
            RecargarHojasOnClic = True
        End Try
    End Sub


    ''' <summary>
    ''' All four hide and show menu items share this handler. The direction comes from the sheet's
    ''' current visibility, not from which item was clicked.
    ''' </summary>
    Private Sub ItemOcultarHoja_Click(sender As Object, e As EventArgs) Handles ItemOcultarHoja.Click, ItemOcultarHojaSuelta.Click, ItemHacerVisibleHojaSuelta.Click, ItemHacerVisibleHoja.Click
        AlternarVisibilidadHojaSeleccionada()
    End Sub


    Private Sub ItemHacerVisiblesHojasOcultas_Click(sender As Object, e As EventArgs) Handles ItemHacerVisiblesHojasOcultas.Click
        If libroActual Is Nothing Then Exit Sub
        Using frmMostrar As New FrmMostrarHojasOcultas()
            ' The tree is rebuilt only when the dialog closes with OK. Cancelling leaves the tree
            ' unchanged.
            If frmMostrar.ShowDialog() = DialogResult.OK Then
                RecargarHojasOnClic = True
                CargarHojasEnArbol("")
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Removes the tab colour from every sheet listed in the tree, after the user confirms. The
    ''' tree is walked two levels deep under the root node.
    ''' </summary>
    Private Sub ItemQuitarColorPestanaHojas_Click(sender As Object, e As EventArgs) Handles ItemQuitarColorPestanaHojas.Click
        Dim ParentNode As TreeNode = TreeView1.Nodes(0)

        Dim resultado As DialogResult = MessageBox.Show("¿Está seguro de que desea quitar el color a todas las pestañas de las hojas del libro actual?" & vbCrLf &
    "Esta acción no se puede deshacer.",
    "Confirmar eliminación de color de fondo de pestañas",
    MessageBoxButtons.YesNo,
    MessageBoxIcon.Warning)


        If resultado = DialogResult.Yes Then
            Try
                libroActual.Application.ScreenUpdating = False

                ' Top-level nodes are either groups, whose children are the sheets, or loose
                ' sheets. Each sheet is checked to exist before its colour is cleared.
                For Each nodo As TreeNode In ParentNode.Nodes
                    If nodo.Name.StartsWith("GRUPO_") Then
                        For Each nodoHijo As TreeNode In nodo.Nodes
                            If nodoHijo.Name = "HOJA" AndAlso ExisteHojaFisica(nodoHijo.Tag.ToString) Then QuitarColorAPestana(nodoHijo.Tag.ToString())
                        Next
                        ' The group node's text colour is reset as well, so the tree no longer
                        ' shows the group colour.
                        nodo.ForeColor = Color.Empty
                    Else
                        If nodo.Name = "HOJA" AndAlso ExisteHojaFisica(nodo.Tag.ToString) Then QuitarColorAPestana(nodo.Tag.ToString())
                    End If
                Next

                libroActual.Application.ScreenUpdating = True
                ' Passing True reactivates the last selected sheet and rebuilds the tree, so the
                ' cleared colours show.
                RecuperarUltimoNodoSeleccionadoYActualizar(True)
                MessageBox.Show("Se eliminaron los colores de fondo de todas las pestañas de las hojas del libro actual.", "MT Sheet Manager", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("Error al quitar el color en Excel: " & ex.Message, "Error")
            Finally
                libroActual.Application.ScreenUpdating = True
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Resets one sheet's tab colour. The sheet is looked up by name, so the caller must first make
    ''' sure the sheet exists.
    ''' </summary>
    Private Sub QuitarColorAPestana(NombreHoja As String)
        Dim hoja As Excel.Worksheet = CType(libroActual.Sheets(NombreHoja), Excel.Worksheet)
        Dim indiceColorPestana As Integer = CType(hoja.Tab.ColorIndex, Integer)
        ' Only tabs that have a colour are reset.
        If indiceColorPestana <> Excel.XlColorIndex.xlColorIndexNone Then
            hoja.Tab.Color = False
        End If
    End Sub


    ''' <summary>
    ''' Adds a new worksheet either at the root level or inside a group. For a group, the sheet is
    ''' placed after the group's last listed sheet, and its name is appended to the group's row on
    ''' the config sheet.
    ''' </summary>
    Public Sub CrearNuevaHojaFisica(nombreGrupoPadre As String)
        If libroActual Is Nothing Then Exit Sub
        Try
            libroActual.Application.ScreenUpdating = False
            libroActual.Application.DisplayAlerts = False
            RecargarHojasOnClic = False
            Dim nuevoNombreHoja As String
            Dim nuevaHoja As Excel.Worksheet = Nothing

            ' The count leaves out the config sheet, and that count is used as the Sheets index
            ' for the fallback anchor.
            Dim conteoGlobal As Integer = ContarHojasValidasEnLibro(libroActual)

            If String.IsNullOrEmpty(nombreGrupoPadre) Then
                ' CASO RAÍZ: Crear hoja al final absoluto
                Dim ultimaHoja As Excel.Worksheet = CType(libroActual.Sheets(conteoGlobal), Excel.Worksheet)
                nuevaHoja = CType(libroActual.Sheets.Add(After:=ultimaHoja), Excel.Worksheet)
                nuevoNombreHoja = nuevaHoja.Name
                ' A root-level sheet starts with no tab colour.
                nuevaHoja.Tab.ColorIndex = Excel.XlColorIndex.xlColorIndexNone
            Else
                ' CASO CARPETA: Calcular la última posición real de forma segura
                Dim wsDatos As Excel.Worksheet = CType(libroActual.Sheets(NOMBRE_HOJA_CONFIG), Excel.Worksheet)
                ' Finds the last used row in column 1 of the config sheet, which sets how many
                ' group rows are scanned.
                Dim filaMaxima As Integer = CInt(wsDatos.Cells(wsDatos.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row)

                Dim filaGrupo As Integer = 0
                ' The value 2 means no child sheet was found, because child names start in column
                ' 3.
                Dim indiceUltimaPestañaReal As Integer = 2

                For i As Integer = 1 To filaMaxima
                    If CStr(wsDatos.Cells(i, 1).Value) = nombreGrupoPadre Then
                        filaGrupo = i
                        Dim colProbe As Integer = 3
                        ' Scans the group's row to the right until a cell is Nothing, and
                        ' remembers the last non-blank column. For example, C="Hoja1", D="Hoja2"
                        ' and E empty gives 4, so the new name goes into column 5.
                        While wsDatos.Cells(i, colProbe).Value IsNot Nothing
                            Dim valTab As String = CStr(wsDatos.Cells(i, colProbe).Value).Trim()
                            If Not String.IsNullOrEmpty(valTab) Then
                                indiceUltimaPestañaReal = colProbe
                            End If
                            colProbe += 1
                        End While
                        ' Only the first row whose column 1 matches the group name is used.
                        Exit For
                    End If
                Next

                Dim hojaReferenciaVisual As Excel.Worksheet = Nothing
                If indiceUltimaPestañaReal > 2 Then
                    Dim nombreUltimoDatoFisico As String = CStr(wsDatos.Cells(filaGrupo, indiceUltimaPestañaReal).Value)
                    If ExisteHojaFisica(nombreUltimoDatoFisico) Then
                        hojaReferenciaVisual = CType(libroActual.Sheets(nombreUltimoDatoFisico), Excel.Worksheet)
                    End If
                End If

                ' If the group has no children, or its last listed sheet no longer exists, the new
                ' sheet is placed after the fallback anchor.
                If hojaReferenciaVisual Is Nothing Then
                    hojaReferenciaVisual = CType(libroActual.Sheets(conteoGlobal), Excel.Worksheet)
                End If

                Dim colorGrupo As Color = Color.Empty
                ' The tab colour comes from the selected tree node, and only when that node is a
                ' group. The button path passes the selected group's own text, so the two match.
                If TreeView1.SelectedNode IsNot Nothing AndAlso TreeView1.SelectedNode.Name.StartsWith("GRUPO_") Then
                    colorGrupo = TreeView1.SelectedNode.ForeColor
                End If

                nuevaHoja = CType(libroActual.Sheets.Add(After:=hojaReferenciaVisual), Excel.Worksheet)
                nuevoNombreHoja = nuevaHoja.Name

                If colorGrupo <> Color.Empty Then
                    ' Converts the node's ForeColor to an OLE colour, the form Excel's Tab.Color
                    ' expects.
                    nuevaHoja.Tab.Color = System.Drawing.ColorTranslator.ToOle(colorGrupo)
                Else
                    nuevaHoja.Tab.ColorIndex = Excel.XlColorIndex.xlColorIndexNone
                End If

                Dim columnaEscritura As Integer = indiceUltimaPestañaReal + 1
                ' The leading apostrophe makes Excel store the name as text, so a name such as
                ' "2024" is not turned into a number. With no existing children the name goes into
                ' column 3.
                wsDatos.Cells(filaGrupo, columnaEscritura).Value = "'" & nuevoNombreHoja
            End If

            ' Tab order is synchronised only after the config row has been updated, so the new
            ' sheet is included.
            SincronizarOrdenDePestañasEnExcel("")
            RecargarHojasOnClic = True
            ' Unlike the other paths, activation here happens after RecargarHojasOnClic has been
            ' set back to True.
            nuevaHoja.Activate()

        Catch ex As Exception
            Debug.WriteLine("Error crítico en el motor de creación de hojas: " & ex.Message)
        Finally
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
            RecargarHojasOnClic = True
        End Try
    End Sub


    Private Sub ItemCrearNuevaHoja_Click(sender As Object, e As EventArgs) Handles ItemCrearNuevaHoja.Click
        CrearNuevaHojaFisica("")
    End Sub


    Private Sub ItemCrearNuevaHojaAqui_Click(sender As Object, e As EventArgs) Handles ItemCrearNuevaHojaAqui.Click
        ' Creating a sheet "here" needs a selected group node. Otherwise it does nothing.
        If TreeView1.SelectedNode Is Nothing OrElse Not TreeView1.SelectedNode.Name.StartsWith("GRUPO_") Then
            Exit Sub
        End If
        CrearNuevaHojaFisica(TreeView1.SelectedNode.Text)
    End Sub

    ''' <summary>
    ''' Counts the worksheets in the workbook, skipping the config sheet. It returns 0 for Nothing.
    ''' </summary>
    Private Function ContarHojasValidasEnLibro(Wb As Excel.Workbook) As Integer
        Dim conteoHojas As Integer = 0
        If Wb Is Nothing Then Return 0

        For Each wst As Excel.Worksheet In Wb.Worksheets
            ' Filtro de exclusión estricto: omitimos los configs de control interno
            If wst.Name <> NOMBRE_HOJA_CONFIG Then
                conteoHojas += 1
            End If
        Next

        Return conteoHojas
    End Function


    Private Sub ItemExpandirTodo_Click(sender As Object, e As EventArgs) Handles ItemExpandirTodo.Click
        Try
            ' BeginUpdate stops repainting during the expand. EndUpdate in Finally always turns
            ' repainting back on, even after an error.
            TreeView1.BeginUpdate()
            TreeView1.ExpandAll()
            ' Expanding can scroll the view, so the last selected sheet node is selected again and
            ' scrolled into view.
            RecuperarUltimoNodoSeleccionadoYActualizar()
        Catch ex As Exception
            Debug.WriteLine("Error al ejecutar Expandir Todo con foco RAM: " & ex.Message)
        Finally
            TreeView1.EndUpdate()
        End Try
    End Sub


    Private Sub ItemContraerTodo_Click(sender As Object, e As EventArgs) Handles ItemContraerTodo.Click
        Try
            TreeView1.BeginUpdate()
            TreeView1.CollapseAll()
            If TreeView1.Nodes.Count > 0 Then
                ' After collapsing, the root is expanded again so the top-level groups and loose
                ' sheets stay visible.
                TreeView1.Nodes(0).Expand()
            End If
        Catch ex As Exception
            Debug.WriteLine("Error al ejecutar Contraer Todo: " & ex.Message)
        Finally
            TreeView1.EndUpdate()
        End Try
    End Sub


    ''' <summary>
    ''' Saves the hidden-sheet display choice and applies it to every open panel through the add-in,
    ''' not only to this one.
    ''' </summary>
    Private Sub ItemNoMostrarHojasEnArbol_Click(sender As Object, e As EventArgs) Handles ItemNoMostrarHojasEnArbol.Click
        MostrarHojasOcultasEnArbol = False

        My.Settings.MostrarHojasOcultas = MostrarHojasOcultasEnArbol
        My.Settings.Save()

        Globals.ThisAddIn.SincronizarEstadoHojasOcultasEnTodosLosPaneles(MostrarHojasOcultasEnArbol)
    End Sub


    Private Sub ItemMostrarHojasEnArbol_Click(sender As Object, e As EventArgs) Handles ItemMostrarHojasEnArbol.Click
        MostrarHojasOcultasEnArbol = True

        My.Settings.MostrarHojasOcultas = MostrarHojasOcultasEnArbol
        My.Settings.Save()

        Globals.ThisAddIn.SincronizarEstadoHojasOcultasEnTodosLosPaneles(MostrarHojasOcultasEnArbol)
    End Sub


    ''' <summary>
    ''' Saves the tab bar choice, applies it to all windows, and then selects the last sheet node
    ''' again.
    ''' </summary>
    Private Sub ItemOcultarBarraPestanas_Click(sender As Object, e As EventArgs) Handles ItemOcultarBarraPestanas.Click
        My.Settings.MostrarBarraPestaEx = False
        My.Settings.Save()

        ControlarVisibilidadPestañasEnTodasLasVentanas(False)
        RecuperarUltimoNodoSeleccionadoYActualizar()
    End Sub


    Private Sub ItemMostrarBarraPestanas_Click(sender As Object, e As EventArgs) Handles ItemMostrarBarraPestanas.Click
        My.Settings.MostrarBarraPestaEx = True
        My.Settings.Save()

        ControlarVisibilidadPestañasEnTodasLasVentanas(True)
        RecuperarUltimoNodoSeleccionadoYActualizar()
    End Sub


    ''' <summary>
    ''' Saves the second panel's size each time the splitter moves. This happens only after the
    ''' start-up restore has run, so early layout passes do not overwrite the saved value.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        If Not _splitterRestauradoAlArranque Then Return
        Try
            ' With horizontal orientation the panels are stacked, so Panel2's height is saved.
            ' Otherwise its width is saved.
            Dim anchoActualP2 As Integer = If(SplitContainer1.Orientation = Orientation.Horizontal, SplitContainer1.Panel2.Height, SplitContainer1.Panel2.Width)
            ' Sizes below Panel2MinSize are not saved.
            If anchoActualP2 >= SplitContainer1.Panel2MinSize Then
                My.Settings.Panel2SizeSaved = anchoActualP2
                My.Settings.Save()
            End If
        Catch ex As Exception
            Debug.WriteLine("Error al guardar el tamaño del Panel 2: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Restores the saved Panel2 size once, on the first resize where the splitter has enough room.
    ''' After that, _splitterRestauradoAlArranque stops any further restores.
    ''' </summary>
    Private Sub MiPanelControl_ClientSizeChanged(sender As Object, e As EventArgs) Handles Me.ClientSizeChanged
        If _splitterRestauradoAlArranque Then Exit Sub
        Try
            Dim anchoActualControl As Integer = Me.Width
            ' Repeated events with the same control width are skipped.
            If _ultimoAnchoContenedorProcesado = anchoActualControl Then Exit Sub
            _ultimoAnchoContenedorProcesado = anchoActualControl
            Dim limiteTotalMinimo As Integer = SplitContainer1.Panel1MinSize + SplitContainer1.Panel2MinSize
            ' Space left for both panels, after the splitter bar. For example, a width of 400 with
            ' a SplitterWidth of 4 gives 396.
            Dim dimensionTotalDisponible As Integer = If(SplitContainer1.Orientation = Orientation.Horizontal, SplitContainer1.Height, SplitContainer1.Width) - SplitContainer1.SplitterWidth
            ' While the container is too small for both minimum sizes, the restore waits for a
            ' later resize.
            If dimensionTotalDisponible <= limiteTotalMinimo Then Exit Sub
            Dim tamañoGuardado As Integer = My.Settings.Panel2SizeSaved
            Dim limiteInferiorP1 As Integer = SplitContainer1.Panel1MinSize
            Dim limiteMinimoP2 As Integer = SplitContainer1.Panel2MinSize
            Dim limiteMaximoP2 As Integer = dimensionTotalDisponible - limiteInferiorP1
            ' Clamps the saved size to the range [Panel2MinSize, available minus Panel1MinSize].
            ' With 396 available and both minimums at 25, a saved 500 becomes 371.
            If tamañoGuardado < limiteMinimoP2 Then tamañoGuardado = limiteMinimoP2
            If tamañoGuardado > limiteMaximoP2 Then tamañoGuardado = limiteMaximoP2
            ' Panel2 takes the saved size from the far end. A saved 150 out of 396 gives a
            ' SplitterDistance of 246.
            Dim nuevoSplitterDistance As Integer = dimensionTotalDisponible - tamañoGuardado
            If nuevoSplitterDistance >= limiteInferiorP1 AndAlso nuevoSplitterDistance <= (dimensionTotalDisponible - limiteMinimoP2) Then
                ' The flag is set before SplitterDistance is assigned, so the SplitterMoved
                ' handler saves from this point on.
                _splitterRestauradoAlArranque = True
                SplitContainer1.SuspendLayout()
                SplitContainer1.SplitterDistance = nuevoSplitterDistance
                SplitContainer1.ResumeLayout(True)
            End If
        Catch ex As Exception
            Debug.WriteLine("Aviso controlado al aplicar SplitterDistance optimizado: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Brings the selection back to the last sheet node. With ActualizarHojasEnArbol it also
    ''' reactivates that sheet and rebuilds the tree. Without it, it only selects the node again.
    ''' </summary>
    Private Sub RecuperarUltimoNodoSeleccionadoYActualizar(Optional ActualizarHojasEnArbol As Boolean = False)
        Try
            If ultimoNodoHojaSeleccionado Is Nothing Then Exit Sub
            ' In this method the node's Text is used as the sheet name, not its Tag.
            Dim nombreHojaObjetivo As String = ultimoNodoHojaSeleccionado.Text
            If ActualizarHojasEnArbol Then
                If Not ExisteHojaFisica(nombreHojaObjetivo) Then Exit Sub
                Dim HojaARecuperar As Excel.Worksheet = CType(libroActual.Sheets(nombreHojaObjetivo), Excel.Worksheet)
                RecargarHojasOnClic = False
                HojaARecuperar.Activate()
                ' Rebuilding the tree replaces its nodes. The stored reference is therefore looked
                ' up again by name, and the method returns.
                CargarHojasEnArbol(HojaARecuperar.Name)
                RecargarHojasOnClic = True
                ultimoNodoHojaSeleccionado = BuscarNodoPorTextoEnEstructura(nombreHojaObjetivo)
                Exit Sub
            End If
            ' A node that is still attached to a TreeView can be selected directly. A detached
            ' node from an earlier rebuild must be found again by its text.
            If ultimoNodoHojaSeleccionado.TreeView IsNot Nothing Then
                TreeView1.SelectedNode = ultimoNodoHojaSeleccionado
                ultimoNodoHojaSeleccionado.EnsureVisible()
                Exit Sub
            End If
            Dim nodoRecuperadoGlobalmente As TreeNode = BuscarNodoPorTextoEnEstructura(nombreHojaObjetivo)
            If nodoRecuperadoGlobalmente IsNot Nothing Then
                TreeView1.SelectedNode = nodoRecuperadoGlobalmente
                nodoRecuperadoGlobalmente.EnsureVisible()
                ultimoNodoHojaSeleccionado = nodoRecuperadoGlobalmente
            End If

        Catch ex As Exception
            Debug.WriteLine("Error al recuperar el último nodo seleccionado: " & ex.Message)
        Finally
            RecargarHojasOnClic = True
        End Try
    End Sub


    ''' <summary>
    ''' Searches the root's children and grandchildren in order, ignoring case, and returns the
    ''' first node whose text matches, or Nothing. Each child is checked before its own children, so
    ''' a group named like a sheet is found first.
    ''' </summary>
    Private Function BuscarNodoPorTextoEnEstructura(textoObjetivo As String) As TreeNode
        If TreeView1.Nodes.Count > 0 Then
            Dim nodoRaiz As TreeNode = TreeView1.Nodes(0)
            For Each nodoHijo As TreeNode In nodoRaiz.Nodes
                If nodoHijo.Text.Equals(textoObjetivo, StringComparison.OrdinalIgnoreCase) Then
                    Return nodoHijo
                End If
                If nodoHijo.Nodes.Count > 0 Then
                    For Each nodoNieto As TreeNode In nodoHijo.Nodes
                        If nodoNieto.Text.Equals(textoObjetivo, StringComparison.OrdinalIgnoreCase) Then
                            Return nodoNieto
                        End If
                    Next
                End If
            Next
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Updates the remembered node and its Tag after a sheet is activated by name elsewhere. Any
    ''' error is ignored, and nothing changes when no node matches.
    ''' </summary>
    Public Sub ActualizarReferenciaUltimoNodoPorTexto(nombreHoja As String)
        Try
            Dim nodoEncontrado As TreeNode = BuscarNodoPorTextoEnEstructura(nombreHoja)
            If nodoEncontrado IsNot Nothing Then
                ultimoNodoHojaSeleccionado = nodoEncontrado
                UltimoNombreHojaVisibleSeleccionado = nodoEncontrado.Tag.ToString()
            End If

        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Saves the highlight option and pushes it to every panel, so all open windows show the same
    ''' highlight.
    ''' </summary>
    Private Sub GuardarYSincronizarResalte(OpcionResalte As String)

        My.Settings.DlgOpcionesResaltadoDef = OpcionResalte

        My.Settings.Save()
        Globals.ThisAddIn.SincronizarResalteEnTodosLosPaneles(OpcionResalte)
    End Sub

    Private Sub BtnCrearHoja_Click(sender As Object, e As EventArgs) Handles BtnCrearHoja.Click
        CrearNuevaHojaFisica("")
    End Sub


    ''' <summary>
    ''' Looks for a top-level group node with this exact text. The comparison is case-sensitive,
    ''' unlike BuscarNodoPorTextoEnEstructura.
    ''' </summary>
    Private Function ExisteGrupo(NombreGrupo As String) As Boolean
        If TreeView1.Nodes.Count > 0 Then
            Dim nodoRaiz As TreeNode = TreeView1.Nodes(0)
            For Each nodoGrupo As TreeNode In nodoRaiz.Nodes
                If nodoGrupo.Name.StartsWith("GRUPO_") AndAlso nodoGrupo.Text = NombreGrupo Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function


    ''' <summary>
    ''' Marks the selected group as hidden or visible in its config row. If the user says Yes, it
    ''' also hides or shows the group's sheets, and then rebuilds the tree.
    ''' </summary>
    Public Sub AlternarVisibilidadCarpetaSeleccionada(ocultar As Boolean)
        If TreeView1.SelectedNode Is Nothing OrElse Not TreeView1.SelectedNode.Name.StartsWith("GRUPO_") Then Exit Sub
        If libroActual Is Nothing Then Exit Sub

        Dim respuesta As DialogResult
        Try
            Dim accionRevertirContenido As Boolean = False
            Dim nombreGrupoActual As String = TreeView1.SelectedNode.Text
            ' The group's config row number comes from the node name. For example, "GRUPO_12"
            ' gives row 12.
            Dim filaExcelGrupoSeleccionado As Integer = Convert.ToInt32(TreeView1.SelectedNode.Name.Replace("GRUPO_", ""))
            ' Las hojas del grupo se leen antes de la pregunta: mientras está abierta, una recarga del árbol puede cambiar la selección
            Dim hojasDelGrupo = TreeView1.SelectedNode.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Tag.ToString().ToLower()).ToList()

            ' The question is asked only when hiding a group that has visible sheets, or showing a
            ' group that has hidden sheets.
            If ocultar = True And GrupoTieneHojasVisibles = True Then accionRevertirContenido = True
            If ocultar = False And GrupoTieneHojasOcultas = True Then accionRevertirContenido = True

            If accionRevertirContenido Then

                Dim mensajePregunta As String
                If ocultar Then
                    mensajePregunta = "¿Desea también ocultar todas las hojas contenidas dentro del grupo '" & nombreGrupoActual & "'?"
                Else
                    mensajePregunta = "¿Desea volver visibles todas las hojas contenidas dentro del grupo '" & nombreGrupoActual & "'?"
                End If

                respuesta = MessageBox.Show(mensajePregunta, "MT Sheet Manager",
                MessageBoxButtons.YesNoCancel,
                MessageBoxIcon.Question,
                MessageBoxDefaultButton.Button2)

                ' Cancel leaves everything unchanged. No gives only the group flag, and Yes also
                ' changes the sheets.
                If respuesta = DialogResult.Cancel Then Exit Sub
            End If

            ' Excel no deja ocultar la última hoja visible: si todas las visibles están en el grupo, no se cambia nada
            If ocultar AndAlso accionRevertirContenido AndAlso respuesta = DialogResult.Yes Then
                ' Checks that some visible worksheet outside the group would remain. Names are
                ' compared in lower case, to match how the group's sheet list was stored.
                If Not libroActual.Worksheets.Cast(Of Excel.Worksheet)().Any(Function(h) h.Visible = Excel.XlSheetVisibility.xlSheetVisible AndAlso Not hojasDelGrupo.Contains(h.Name.ToLower())) Then
                    MessageBox.Show("No se pueden ocultar las hojas del grupo '" & nombreGrupoActual & "' porque un libro de Excel debe contener al menos una hoja de cálculo visible.", "MT Sheet Manager", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If


            libroActual.Application.ScreenUpdating = False
            libroActual.Application.DisplayAlerts = False
            RecargarHojasOnClic = False

            Dim wsDatos As Excel.Worksheet = CType(libroActual.Sheets(NOMBRE_HOJA_CONFIG), Excel.Worksheet)
            Dim visibilidadOriginalConfigTree As Excel.XlSheetVisibility = wsDatos.Visible
            ' The config sheet is hidden while it is edited, and its original visibility is put
            ' back afterwards.
            wsDatos.Visible = Excel.XlSheetVisibility.xlSheetHidden


            ' The group's control column stores "1" for hidden and "0" for visible.
            wsDatos.Cells(filaExcelGrupoSeleccionado, COLUMNA_CONTROL_VISIBILIDAD).Value = If(ocultar, "1", "0")

            If accionRevertirContenido AndAlso respuesta = DialogResult.Yes Then
                Dim colAProcesar As Integer = 3
                Dim nombreHojaHija As String = CStr(wsDatos.Cells(filaExcelGrupoSeleccionado, colAProcesar).Value)

                ' Goes through the child sheet names from column 3 until the first empty cell.
                ' Sheets listed after an empty cell are not reached, and missing sheets are
                ' skipped.
                While Not String.IsNullOrEmpty(nombreHojaHija)

                    If ExisteHojaFisica(nombreHojaHija) Then
                        Dim hojaFisica As Excel.Worksheet = CType(libroActual.Sheets(nombreHojaHija), Excel.Worksheet)
                        hojaFisica.Visible = If(ocultar, Excel.XlSheetVisibility.xlSheetHidden, Excel.XlSheetVisibility.xlSheetVisible)
                    End If

                    colAProcesar += 1
                    nombreHojaHija = CStr(wsDatos.Cells(filaExcelGrupoSeleccionado, colAProcesar).Value)
                End While
            End If


            wsDatos.Visible = visibilidadOriginalConfigTree
            RecargarHojasOnClic = True

            ' The tree is rebuilt with no sheet name, so it reloads every group and sheet.
            CargarHojasEnArbol("")

        Catch ex As Exception
            Debug.WriteLine("Error al alternar visibilidad de la carpeta en columna final: " & ex.Message)
        Finally
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
            RecargarHojasOnClic = True
        End Try
    End Sub


    ''' <summary>
    ''' This menu item only hides groups, so it always passes True.
    ''' </summary>
    Private Sub ItemOcultarGrupo_Click(sender As Object, e As EventArgs) Handles ItemOcultarGrupo.Click
        AlternarVisibilidadCarpetaSeleccionada(True)
    End Sub


End Class

Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Copies the listed sheets into a new workbook and, if asked, builds a reduced config sheet
    ''' there. With a path it saves an .xlsx without asking, closes it and sets ExportacionExitosa.
    ''' Without a path it opens Excel's Save As dialog and leaves the new workbook open either way.
    ''' Any error sets the flag False and shows a message.
    ''' </summary>
    Private Sub ExportarHojasALibroNuevo(listaHojas As List(Of String), listaGrupos As List(Of String), incluirConfig As Boolean, Optional rutaFisicaGuardado As String = "")
        Dim app As Microsoft.Office.Interop.Excel.Application = libroActual.Application
        Try
            app.ScreenUpdating = False
            app.DisplayAlerts = False

            Dim nuevoLibro As Microsoft.Office.Interop.Excel.Workbook

            ' Copy with no Before or After sends all named sheets at once into one new workbook,
            ' which Excel makes active, so the next line picks it up through ActiveWorkbook.
            Dim arraySheets(listaHojas.Count - 1) As String
            For i As Integer = 0 To listaHojas.Count - 1
                arraySheets(i) = listaHojas(i)
            Next
            libroActual.Sheets(arraySheets).Copy()
            nuevoLibro = app.ActiveWorkbook

            ' The config sheet is rebuilt only when requested and when at least one group was
            ' chosen. If the source workbook has no config sheet, the empty Catch leaves
            ' wsConfigAntiguo as Nothing and the block is skipped.
            If incluirConfig AndAlso listaGrupos.Count > 0 Then
                Dim wsConfigAntiguo As Microsoft.Office.Interop.Excel.Worksheet = Nothing
                Try
                    wsConfigAntiguo = libroActual.Sheets(NOMBRE_HOJA_CONFIG)
                Catch
                End Try

                If wsConfigAntiguo IsNot Nothing Then
                    Dim wsConfigNuevo As Microsoft.Office.Interop.Excel.Worksheet = nuevoLibro.Sheets.Add(Before:=nuevoLibro.Sheets(1))
                    wsConfigNuevo.Name = NOMBRE_HOJA_CONFIG

                    ' Searching up from the bottom of column 1 finds the last group row even when
                    ' column 1 has empty rows above it.
                    Dim lastRowViejo As Integer = wsConfigAntiguo.Cells(wsConfigAntiguo.Rows.Count, 1).End(Microsoft.Office.Interop.Excel.XlDirection.xlUp).Row
                    Dim filaNuevoConfig As Integer = 1

                    ' Only rows whose column-1 name is in listaGrupos are copied, and they are
                    ' packed from row 1 down. Example: kept groups on old rows 2 and 5 end up on
                    ' new rows 1 and 2.
                    For i As Integer = 1 To lastRowViejo
                        Dim nombreGrupoViejo As String = CStr(wsConfigAntiguo.Cells(i, 1).Value)
                        If Not String.IsNullOrEmpty(nombreGrupoViejo) AndAlso listaGrupos.Contains(nombreGrupoViejo) Then
                            ' The leading apostrophe makes Excel store the name as text, so a name
                            ' that looks like a number or a formula is kept as typed.
                            wsConfigNuevo.Cells(filaNuevoConfig, 1).Value = "'" & nombreGrupoViejo
                            wsConfigNuevo.Cells(filaNuevoConfig, 2).Value = wsConfigAntiguo.Cells(i, 2).Value

                            ' The source column walks every child until the first empty cell,
                            ' while the destination column moves on only for exported sheets, so
                            ' the kept names stay contiguous from column 3. Example: old children
                            ' [X, Y, Z] with only X and Z exported give X in column 3 and Z in
                            ' column 4.
                            Dim colDestinoHoja As Integer = 3
                            Dim colOrigenHoja As Integer = 3
                            Do While wsConfigAntiguo.Cells(i, colOrigenHoja).Value IsNot Nothing
                                Dim nombreHojaVinculada As String = CStr(wsConfigAntiguo.Cells(i, colOrigenHoja).Value)
                                ' List.Contains matches names exactly, case included.
                                If listaHojas.Contains(nombreHojaVinculada) Then
                                    wsConfigNuevo.Cells(filaNuevoConfig, colDestinoHoja).Value = "'" & nombreHojaVinculada
                                    colDestinoHoja += 1
                                End If
                                colOrigenHoja += 1
                            Loop

                            filaNuevoConfig += 1
                        End If
                    Next
                    ' A very hidden sheet cannot be unhidden from Excel's own menus.
                    ' UserInterfaceOnly protection blocks edits made by hand but still lets code
                    ' write to the sheet.
                    wsConfigNuevo.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVeryHidden
                    wsConfigNuevo.Protect(Password:=SEC_HOJA_CONFIG, UserInterfaceOnly:=True)
                End If
            End If

            ' Any file already at the path is deleted first, so SaveAs never meets an existing
            ' file. The xlOpenXMLWorkbook format writes a macro-free .xlsx.
            If Not String.IsNullOrEmpty(rutaFisicaGuardado) Then
                If System.IO.File.Exists(rutaFisicaGuardado) Then
                    System.IO.File.Delete(rutaFisicaGuardado)
                End If
                nuevoLibro.SaveAs(rutaFisicaGuardado, Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)
                nuevoLibro.Close(False)
                ExportacionExitosa = True
            Else
                ' Alerts are turned back on so the Save As dialog can show its own prompts. Show
                ' returns False when the user cancels. The export still counts as done, because
                ' the new workbook already exists, open and unsaved.
                app.DisplayAlerts = True
                Dim guardadoExitoso As Boolean = app.Dialogs(Microsoft.Office.Interop.Excel.XlBuiltInDialog.xlDialogSaveAs).Show()

                If guardadoExitoso Then
                    MessageBox.Show("Las hojas seleccionadas han sido exportadas con éxito.", "Exportación Completada", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Las hojas seleccionadas han sido exportadas con éxito, pero el nuevo libro aún no se ha guardado.", "Exportación Completada", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ExportacionExitosa = True
            End If

        Catch ex As Exception
            ExportacionExitosa = False
            MessageBox.Show("Ocurrió un error al intentar exportar las hojas: " & ex.Message, "Error de Exportación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Both settings end as True, not as their values before the call.
            app.ScreenUpdating = True
            app.DisplayAlerts = True
        End Try
    End Sub

    Private Sub BtnIniciarPrueba_Click(sender As Object, e As EventArgs) Handles BtnIniciarPrueba.Click
        ' After a Yes, the request carries the machine code plus the computer and user names, both
        ' upper-cased. Any reply containing "20" counts as success, and the whole reply is shown
        ' to the user as the end date. Then version "2" and 15 remaining days are set, and mode 2
        ' is passed on, the same value EstablecerVisibilidadBotonObjetivo handles.
        Dim resp As DialogResult = MessageBox.Show("¿Desea iniciar un periodo de prueba por 15 días con todas las características disponibles habilitadas?", "Iniciar periodo de prueba", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If resp = Windows.Forms.DialogResult.Yes Then
            Dim resultado As String = WRequest(RutaCoreData & "sm_reg_pc.php?idpcx=" & CodMaqStr & "&CP=" & UCase(Environ("COMPUTERNAME")) & "&UN=" & UCase(Environ("USERNAME")))

            If resultado Like "*20*" Then
                VersionEntregaAPP = "2"
                DiasREstantes = 15
                Globals.ThisAddIn.OcultarBotonEnTodosLosPanelesActivos(2)
                MsgBox("Se ha iniciado el periodo de prueba de 15 días correctamente, la fecha de finalización de este periodo es " & resultado & ".", MsgBoxStyle.Information, "MT Sheet Manager")
            Else
                MsgBox("Algo ocurrió al intentar configurar el periodo de prueba.", MsgBoxStyle.Exclamation, "MT Sheet Manager")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mode 1 shows the transfer button and hides the activate and trial buttons. Mode 2 hides the
    ''' trial and transfer buttons and turns the activate button into a narrow label showing
    ''' DiasREstantes, in the transfer button's colours. Any other value, including 0, restores the
    ''' unactivated buttons.
    ''' </summary>
    Public Sub EstablecerVisibilidadBotonObjetivo(activarprueba As Integer)
        Try
            If activarprueba = 1 Then
                CtrlActivados = True
                BtnTransferirLic.Visible = CtrlActivados
                BtnActivar.Visible = False
                BtnIniciarPrueba.Visible = False
            ElseIf activarprueba = 2 Then
                CtrlActivados = True
                BtnIniciarPrueba.Visible = False
                BtnActivar.Text = DiasREstantes
                BtnActivar.Width = 45
                BtnActivar.BackColor = BtnTransferirLic.BackColor
                BtnActivar.ForeColor = BtnTransferirLic.ForeColor
                BtnTransferirLic.Visible = False
            Else
                CtrlActivados = False
                Str_id_producto = "00000-00000-00000-00000-00000"
                BtnTransferirLic.Visible = CtrlActivados
                BtnActivar.BackColor = System.Drawing.Color.FromArgb(&HCA, &H1D, &H11)
                BtnActivar.ForeColor = System.Drawing.Color.Yellow
                BtnActivar.Width = 75
                BtnActivar.Text = " Activar"
                BtnActivar.Visible = True
                BtnIniciarPrueba.Visible = True
            End If

            ' Whatever the mode, CtrlActivados then enables or disables the group button, three
            ' context menus and dropping onto the tree. MenuRaiz is not switched here.
            BtnCrearGrupo.Enabled = CtrlActivados
            MenuCarpetas.Enabled = CtrlActivados
            MenuHojas.Enabled = CtrlActivados
            MenuHojasSueltas.Enabled = CtrlActivados
            TreeView1.AllowDrop = CtrlActivados

        Catch ex As Exception
            Debug.WriteLine("Error al cambiar visibilidad: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A sheet counts as empty only when its UsedRange is a single cell with no value. Any wider
    ''' used range counts as filled, even if it holds only formatting. No workbook, an empty name or
    ''' any error, such as a missing sheet, also returns True.
    ''' </summary>
    Private Function EstaHojaFisicaVacia(nombreHoja As String) As Boolean
        If libroActual Is Nothing OrElse String.IsNullOrEmpty(nombreHoja) Then Return True

        Try
            Dim hojaCandidata As Microsoft.Office.Interop.Excel.Worksheet = libroActual.Sheets(nombreHoja)
            Dim rangoUtilizado As Microsoft.Office.Interop.Excel.Range = hojaCandidata.UsedRange

            If rangoUtilizado.Rows.Count > 1 OrElse rangoUtilizado.Columns.Count > 1 Then
                Return False
            End If

            If rangoUtilizado.Cells(1, 1).Value Is Nothing Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Debug.WriteLine("Error al evaluar vacuidad de hoja: " & ex.Message)
            Return True
        End Try
    End Function

    Private Sub ImprimirHoja()
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse nodoSeleccionado.Name <> "HOJA" Then Exit Sub

        Try
            ' Tag holds the sheet's real name here, while copying reads the node's Text.
            Dim nombreReal As String = nodoSeleccionado.Tag.ToString()
            Dim hojaDestino As Microsoft.Office.Interop.Excel.Worksheet = libroActual.Sheets(nombreReal)

            ' Select(True) replaces the current sheet selection, so the print dialog works on this
            ' sheet alone.
            hojaDestino.Select(True)
            libroActual.Application.Dialogs(Microsoft.Office.Interop.Excel.XlBuiltInDialog.xlDialogPrint).Show()
        Catch ex As Exception
            MessageBox.Show("No se pudo abrir el cuadro de impresión: " & ex.Message, "Imprimir", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ItemImprimirHojaSuelta_Click(sender As Object, e As EventArgs) Handles ItemImprimirHojaSuelta.Click
        ImprimirHoja()
    End Sub

    Private Sub ItemImprimirHoja_Click(sender As Object, e As EventArgs) Handles ItemImprimirHoja.Click
        ImprimirHoja()
    End Sub

    Private Sub EstablecerColorFicha()
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse nodoSeleccionado.Name <> "HOJA" Then Exit Sub

        Try
            Dim nombreReal As String = nodoSeleccionado.Tag.ToString()
            Dim hojaDestino As Microsoft.Office.Interop.Excel.Worksheet = libroActual.Sheets(nombreReal)

            Using cd As New System.Windows.Forms.ColorDialog()
                ' The dialog starts at the tab's current colour only when the tab has one.
                ' xlColorIndexNone means no colour, and the dialog then opens at its default.
                If Convert.ToInt32(hojaDestino.Tab.ColorIndex) <> Excel.XlColorIndex.xlColorIndexNone Then
                    Dim codigoColor As Integer = Convert.ToInt32(hojaDestino.Tab.Color)
                    cd.Color = System.Drawing.ColorTranslator.FromOle(codigoColor)
                End If

                If cd.ShowDialog() = DialogResult.OK Then
                    ' Tab.Color takes an OLE colour, so ToOle and FromOle convert in both
                    ' directions. The tree is then reloaded, passing the sheet's name, so its node
                    ' reflects the change.
                    hojaDestino.Tab.Color = System.Drawing.ColorTranslator.ToOle(cd.Color)
                    CargarHojasEnArbol(nombreReal)
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show("No se pudo aplicar el color a la pestaña: " & ex.Message, "Color de Pestaña", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ItemEstablecerColorPestanaHoja_Click(sender As Object, e As EventArgs) Handles ItemEstablecerColorPestanaHoja.Click
        EstablecerColorFicha()
    End Sub

    Private Sub ItemEstablecerColorPestanaHojaSuelta_Click(sender As Object, e As EventArgs) Handles ItemEstablecerColorPestanaHojaSuelta.Click
        EstablecerColorFicha()
    End Sub

    Private Sub QuitarColorFicha()
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        If nodoSeleccionado Is Nothing OrElse nodoSeleccionado.Name <> "HOJA" Then Exit Sub

        Try
            Dim nombreReal As String = nodoSeleccionado.Tag.ToString()
            QuitarColorAPestana(nombreReal)
            CargarHojasEnArbol(nombreReal)
        Catch ex As Exception
            MessageBox.Show("No se pudo remover el color de la pestaña: " & ex.Message, "Color de Pestaña", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ItemQuitarColorPestanaHoja_Click(sender As Object, e As EventArgs) Handles ItemQuitarColorPestanaHoja.Click
        QuitarColorFicha()
    End Sub

    Private Sub ItemQuitarColorPestanaHojaSuelta_Click(sender As Object, e As EventArgs) Handles ItemQuitarColorPestanaHojaSuelta.Click
        QuitarColorFicha()
    End Sub

    ''' <summary>
    ''' Returns Color.Empty when the sheet does not exist or its tab has no colour. NombreHoja has
    ''' no declared type, so it arrives as Object.
    ''' </summary>
    Private Function ObtenerColorPestana(NombreHoja) As System.Drawing.Color
        ObtenerColorPestana = Color.Empty
        If ExisteHojaFisica(NombreHoja) Then
            Dim indiceColorHoja As Integer = CType(libroActual.Sheets(NombreHoja), Microsoft.Office.Interop.Excel.Worksheet).Tab.ColorIndex
            If Not indiceColorHoja = Excel.XlColorIndex.xlColorIndexNone Then
                Dim CodigoColor As Integer = Convert.ToInt32(CType(libroActual.Sheets(NombreHoja), Microsoft.Office.Interop.Excel.Worksheet).Tab.Color)
                ObtenerColorPestana = System.Drawing.ColorTranslator.FromOle(CodigoColor)
            End If
        End If
        Return ObtenerColorPestana
    End Function
    ''' <summary>
    ''' Sets DisplayWorkbookTabs on every open Excel window. The inner Catch skips a window that
    ''' rejects the change, so the remaining windows are still set.
    ''' </summary>
    Public Sub ControlarVisibilidadPestañasEnTodasLasVentanas(mostrar As Boolean)
        If Globals.ThisAddIn.Application Is Nothing Then Exit Sub
        Try
            For Each ventana As Microsoft.Office.Interop.Excel.Window In Globals.ThisAddIn.Application.Windows
                Try
                    ventana.DisplayWorkbookTabs = mostrar
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
            Debug.WriteLine("Error crítico al controlar visibilidad masiva de pestañas: " & ex.Message)
        End Try
    End Sub

    Private Sub ConfigurarMenusAlAbrir_Opened(sender As Object, e As EventArgs) Handles MenuCarpetas.Opened, MenuHojas.Opened, MenuHojasSueltas.Opened, MenuRaiz.Opened
        Dim menuAbierto As ContextMenuStrip = DirectCast(sender, ContextMenuStrip)

        ' A new renderer is created on each opening and shared by the menu and all its submenus at
        ' every depth.
        Dim renderizadorCompartido As New RenderizadorMenu()

        AplicarEsteticaAVentanaMenu(menuAbierto)
        menuAbierto.Renderer = renderizadorCompartido

        InyectarEsteticaSubmenusRecursivo(menuAbierto.Items, renderizadorCompartido)
    End Sub

    Private Sub InyectarEsteticaSubmenusRecursivo(coleccionItems As ToolStripItemCollection, renderizador As RenderizadorMenu)
        For Each itemBase As ToolStripItem In coleccionItems
            If TypeOf itemBase Is ToolStripMenuItem Then
                Dim itemMenu As ToolStripMenuItem = DirectCast(itemBase, ToolStripMenuItem)
                If itemMenu.HasDropDownItems Then
                    itemMenu.DropDown.Renderer = renderizador
                    AplicarEsteticaAVentanaMenu(itemMenu.DropDown)

                    ' Removing the handler before adding it keeps exactly one Paint handler on
                    ' each submenu, however many times the menu is opened.
                    RemoveHandler itemMenu.DropDown.Paint, AddressOf MotorPaintMenusUnificado_Paint
                    AddHandler itemMenu.DropDown.Paint, AddressOf MotorPaintMenusUnificado_Paint

                    InyectarEsteticaSubmenusRecursivo(itemMenu.DropDown.Items, renderizador)
                End If
            End If
        Next
    End Sub

    Private Sub MotorPaintMenusUnificado_Paint(sender As Object, e As PaintEventArgs) Handles MenuCarpetas.Paint, MenuHojas.Paint, MenuHojasSueltas.Paint, MenuRaiz.Paint
        Dim menuDraw As ToolStripDropDown = DirectCast(sender, ToolStripDropDown)
        Try
            ' A single flag covers all four menus and their submenus. The first Paint that finds
            ' it True clears it and rounds that window. Later Paint events skip the rounding until
            ' the flag is set True again.
            If esPrimeraAperturaMenu Then
                esPrimeraAperturaMenu = False
                AplicarRegionRedondeada(menuDraw)
            End If
        Catch ex As Exception
            Debug.WriteLine("Error controlado en Paint de menús: " & ex.Message)
        End Try
    End Sub

End Class

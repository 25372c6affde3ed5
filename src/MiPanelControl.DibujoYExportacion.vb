' Paints the sheet tree by hand and runs the context-menu commands that act on the open workbook
' in libroActual. DrawNode chooses text colours and underlines from three things: the node name
' ("RAIZ_NODO", "GRUPO_…" or "HOJA"), the Excel visibility and tab colour of the sheet, and the
' OpcionResalteParaNombresHojas setting. The bulk commands work the same way each time: they turn
' off Excel screen updating, change the workbook, and turn updating back on in a Finally block.
' The export path starts in EjecutarExportacionPrevia, which builds a list of sheets and a list of
' groups from the selected node. It may then show FrmExportarOpciones, and finally calls
' ExportarHojasALibroNuevo once for a single file, or once per sheet, reading ExportacionExitosa
' after each call.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.CallType
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Public Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The handler draws the whole node itself, in this order: background, selection underline,
    ''' icon, text, and then the optional tab-colour line under unselected sheet names.
    ''' </summary>
    Private Sub TreeView1_DrawNode(ByVal sender As Object, ByVal e As DrawTreeNodeEventArgs) Handles TreeView1.DrawNode
        ' Nodes with empty text are skipped before anything is painted, background included.
        If e.Node Is Nothing OrElse String.IsNullOrEmpty(e.Node.Text) Then Return
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        ' A node without its own NodeFont falls back to the font of the tree.
        Dim fuente As Font = If(e.Node.NodeFont, e.Node.TreeView.Font)
        Dim nodeColor As Color = ColorLetraDefTreeview
        Dim tabColor As Color = Color.Empty

        If e.Node.Name = "RAIZ_NODO" Then
            nodeColor = ColorLetraDefTreeview
        ElseIf e.Node.Name.StartsWith("GRUPO_") Then
            ' A group node gets the default text colour only when it has no ForeColor of its own
            ' and a workbook is open; in every other case its own ForeColor is used.
            If e.Node.ForeColor = Color.Empty AndAlso libroActual IsNot Nothing Then nodeColor = ColorLetraDefTreeview Else nodeColor = e.Node.ForeColor
        ElseIf e.Node.Name = "HOJA" Then
            ' With no workbook open, or when the sheet named in Tag is not found, a sheet node
            ' returns early and nothing is painted for it.
            If libroActual Is Nothing Then Return
            Try
                ' The sheet is looked up by the node's Tag. If Tag is Nothing, ToString throws,
                ' the Catch below logs it, and drawing continues with the default colours.
                Dim nombreHoja As String = e.Node.Tag.ToString()
                If Not ExisteHojaFisica(nombreHoja) Then Return
                Dim hojaObj = CType(libroActual.Sheets(nombreHoja), Microsoft.Office.Interop.Excel.Worksheet)
                Dim esHija As Boolean = (e.Node.Parent IsNot Nothing AndAlso e.Node.Parent.Name.StartsWith("GRUPO_"))
                ' Only xlSheetHidden greys the text; every other visibility value goes through the
                ' colour rules below.
                Dim esOculta As Boolean = (hojaObj.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden)

                ' Determinar color de pestaña
                If e.Node.ForeColor <> Color.Empty Then
                    tabColor = e.Node.ForeColor
                ElseIf esHija AndAlso e.Node.Parent.ForeColor <> Color.Empty Then
                    tabColor = e.Node.Parent.ForeColor
                Else
                    tabColor = ObtenerColorPestana(nombreHoja)
                End If

                ' Determinar color del texto
                If esOculta Then
                    nodeColor = Color.Gray
                Else
                    ' Options "2" and "4" make sheet text take the group or tab colour, and
                    ' options "3" and "4" add the tab-colour underline further down. For example,
                    ' option "4" gives both the coloured text and the underline.
                    Dim opcionHojaHeredaColorLetraDelGrupo As Boolean = (OpcionResalteParaNombresHojas = "2" OrElse OpcionResalteParaNombresHojas = "4")
                    If opcionHojaHeredaColorLetraDelGrupo Then
                        If esHija Then
                            ' A sheet inside a group with no colour uses the default text colour,
                            ' even when the sheet has a tab colour of its own.
                            nodeColor = If(e.Node.Parent.ForeColor = Color.Empty, ColorLetraDefTreeview, e.Node.Parent.ForeColor)
                        Else
                            nodeColor = If(tabColor <> Color.Empty, tabColor, ColorLetraDefTreeview)
                        End If
                    Else
                        nodeColor = ColorLetraDefTreeview
                    End If
                End If
            Catch ex As Exception
                ' Errors are only logged. nodeColor and tabColor keep whatever values they had
                ' reached, so the node is still drawn.
                System.Diagnostics.Debug.WriteLine("Error optimizado en DrawNode de hojas: " & ex.Message)
            End Try
        End If

        ' These are the left and right insets, in pixels, for every underline drawn below.
        Dim lineIndentSelected As Integer = 6
        Dim lineIndentSelectedRight As Integer = 1

        ' Determinar alineación de texto
        Dim textAlign As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine
        Dim nodeBounds As Rectangle = e.Bounds

        ' --- Extensión de fondo ---
        ' Aplicado a todos los dibujos (seleccionado o no)
        Dim background_nodeStart As Integer = e.Bounds.X - 20
        If background_nodeStart < 0 Then background_nodeStart = 0

        ' También ajustamos el ancho para que cubra el hueco manteniendo el borde derecho
        Dim background_nodeWidth As Integer = e.Bounds.Width + (e.Bounds.X - background_nodeStart)

        ' Ajustamos el rectángulo de fondo
        Dim backgroundRect As New Rectangle(background_nodeStart, e.Bounds.Y, background_nodeWidth, e.Bounds.Height)

        ' Both branches fill with PanelColorBack, so selection shows only through the lines drawn
        ' in this branch and never through the background colour.
        If (e.State And TreeNodeStates.Selected) = TreeNodeStates.Selected Then
            ' Usamos backgroundRect en lugar de nodeRectAncho
            Using br As New SolidBrush(PanelColorBack)
                e.Graphics.FillRectangle(br, backgroundRect)
            End Using

            ' Lógica de dibujo de línea inferior: Solo para nodos sueltos o raíz
            Dim baseStartPoint As New Point(e.Bounds.X + lineIndentSelected, e.Bounds.Y + e.Bounds.Height - 2)
            Dim baseEndPoint As New Point(e.Bounds.X + e.Bounds.Width - lineIndentSelectedRight, e.Bounds.Y + e.Bounds.Height - 2)
            Dim tabStartPoint As New Point(e.Bounds.X + lineIndentSelected, e.Bounds.Y + e.Bounds.Height - 1)
            Dim tabEndPoint As New Point(e.Bounds.X + e.Bounds.Width - lineIndentSelectedRight, e.Bounds.Y + e.Bounds.Height - 1)
            ' A selected group or root node gets a 1 px line in the default text colour.
            If e.Node.Name.StartsWith("GRUPO_") Or e.Node.Name.StartsWith("RAIZ_") Then
                Using myPen2 As Pen = New Pen(ColorLetraDefTreeview, 1)
                    e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.None
                    e.Graphics.DrawLine(myPen2, baseStartPoint, baseEndPoint)
                End Using
            End If

            If e.Node.Name = "HOJA" Then
                ' A selected visible sheet gets a 3 px line in ColorFondoElementoPersonalizado. A
                ' selected hidden sheet gets a 1 px line in its tab colour instead.
                If ExisteHojaFisica(CStr(e.Node.Tag)) Then
                    Dim hojaObj = CType(libroActual.Sheets(e.Node.Tag), Microsoft.Office.Interop.Excel.Worksheet)
                    If hojaObj.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible Then
                        Using myPen As Pen = New Pen(Funciones.ColorFondoElementoPersonalizado, 3)
                            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.None
                            e.Graphics.DrawLine(myPen, baseStartPoint, baseEndPoint)
                        End Using
                    Else
                        Dim colorCheck = tabColor
                        ' With options "1" or "2", the hidden-sheet line is drawn in the panel
                        ' background colour, so it does not stand out from the fill.
                        If OpcionResalteParaNombresHojas = "1" Or OpcionResalteParaNombresHojas = "2" Then colorCheck = PanelColorBack
                        Using myPen As Pen = New Pen(colorCheck, 1)
                            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.None
                            e.Graphics.DrawLine(myPen, tabStartPoint, tabEndPoint)
                        End Using
                    End If
                End If
            End If

        Else
            ' --- ESTADO NORMAL (No Seleccionado) ---
            ' Usamos backgroundRect en lugar de nodeRect
            Using br As New SolidBrush(PanelColorBack)
                e.Graphics.FillRectangle(br, backgroundRect)
            End Using
        End If

        ' The icon is drawn 16 px to the left of the bounds and centred vertically, which places
        ' it inside the widened background. Example: with Height=20, iconY is Y+2. Selected nodes
        ' use SelectedImageIndex, and an index outside the ImageList is skipped.
        If e.Node.TreeView.ImageList IsNot Nothing AndAlso Not e.Node.ImageIndex < 0 Then
            Dim imageIndexToDraw As Integer = If((e.State And TreeNodeStates.Selected) = TreeNodeStates.Selected, e.Node.SelectedImageIndex, e.Node.ImageIndex)
            If imageIndexToDraw >= 0 AndAlso imageIndexToDraw < e.Node.TreeView.ImageList.Images.Count Then
                Dim iconX As Integer = e.Bounds.X - 16
                Dim iconY As Integer = e.Bounds.Y + (e.Bounds.Height - 16) \ 2
                e.Graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
                e.Graphics.DrawImage(e.Node.TreeView.ImageList.Images(imageIndexToDraw), iconX, iconY)
            End If
        End If

        ' Dibujar el texto
        Dim rectTxt As New Rectangle(nodeBounds.X + 3, nodeBounds.Y, nodeBounds.Width - 3, nodeBounds.Height)
        TextRenderer.DrawText(e.Graphics, e.Node.Text, fuente, rectTxt, nodeColor, textAlign)

        ' === CÓDIGO PARA EL RESALTE CON LÍNEA DEL COLOR DE PESTAÑA ===
        If Me.OpcionResalteParaNombresHojas = "3" Or Me.OpcionResalteParaNombresHojas = "4" Then
            If e.Node.Name = "HOJA" Then
                Try
                    ' An empty tabColor means no colour was found, so no line is drawn.
                    If tabColor <> Color.Empty Then
                        ' Calcular el ancho real del texto para posicionar la capa correctamente
                        Dim textSize As Size = TextRenderer.MeasureText(e.Graphics, e.Node.Text, fuente, New Size(e.Bounds.Width, e.Bounds.Height), TextFormatFlags.Default)
                        Dim layerYPos As Integer = e.Bounds.Y + e.Bounds.Height - 1
                        Dim layerStart As New Point(e.Bounds.X + lineIndentSelected, layerYPos)
                        Dim layerEnd As New Point(e.Bounds.X + textSize.Width - lineIndentSelectedRight, layerYPos)
                        If (e.State And TreeNodeStates.Selected) <> TreeNodeStates.Selected Then
                            Using myPen2 As Pen = New Pen(tabColor, 1)
                                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.None
                                e.Graphics.DrawLine(myPen2, layerStart, layerEnd)
                            End Using
                        End If
                    End If
                Catch ex As Exception
                    System.Diagnostics.Debug.WriteLine("Error al pintar línea indicadora de color: " & ex.Message)
                End Try
            End If
        End If
    End Sub

    Private Sub ItemQuitarDescripcion_Click(sender As System.Object, e As System.EventArgs) Handles ItemQuitarDescripcion.Click
        ' The "Quitar" mode string selects removal inside QuitarEditarDescripcion.
        QuitarEditarDescripcion("Quitar")
    End Sub

    Private Sub ItemEliminarTodasLasDescripociones_Click(sender As System.Object, e As System.EventArgs) Handles ItemEliminarTodasLasDescripociones.Click
        ' Nothing happens when no workbook is open.
        If libroActual Is Nothing Then Exit Sub

        ' Confirmación de la acción
        Dim resultado As DialogResult = MessageBox.Show(
        "¿Está seguro de que desea eliminar las descripciones de todos los grupos?" & vbCrLf & vbCrLf &
        "Esto no se puede deshacer si guarda y cierra el archivo.",
        "Confirmar eliminación masiva",
        MessageBoxButtons.YesNo,
        MessageBoxIcon.Warning
    )

        ' The workbook is changed only after the user answers Yes.
        If resultado = DialogResult.Yes Then
            Try
                ' === INICIO: SUSPENDER ACTUALIZACIONES DE PANTALLA ===
                libroActual.Application.ScreenUpdating = False
                ' Alerts and screen updating are switched off for the bulk change; the Finally
                ' block switches them back on even when the change fails.
                libroActual.Application.DisplayAlerts = False ' Para evitar preguntas si se borran datos
                ' =====================================================
                ' Llamar a borrado masivo
                ObtenerOCrearHojaOculta(libroActual).Range("B:B").ClearContents()

                ' Recargar el árbol
                CargarHojasEnArbol("")

                MessageBox.Show("Las descripciones de todos los grupos han sido eliminadas.",
                                "MT Sheet Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                MessageBox.Show("Error al eliminar las descripciones de los grupos en forma masiva: " & ex.Message,
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' === RESTAURAR PANTALLA ===
                If libroActual IsNot Nothing Then
                    libroActual.Application.ScreenUpdating = True
                    libroActual.Application.DisplayAlerts = True
                End If
                ' ==========================
            End Try
        End If
    End Sub

    Private Sub ItemQuitarColorATodosLosGrupos_Click(sender As System.Object, e As System.EventArgs) Handles ItemQuitarColorATodosLosGrupos.Click
        ' Only the children of the first top-level node are examined.
        Dim nodoRaiz As TreeNode = TreeView1.Nodes(0)
        Dim confirmacion As DialogResult = MessageBox.Show("¿Está seguro de que desea eliminar los colores de fondo de todas las pestañas de las hojas del libro actual?" & vbCrLf & "Esta acción no se puede deshacer.", "Confirmar eliminación de color de fondo de grupos", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        If confirmacion = DialogResult.Yes Then
            Try
                libroActual.Application.ScreenUpdating = False
                ' Only sheets inside group nodes lose their tab colour. Sheets placed directly
                ' under the root are not touched, which is what the closing message says.
                For Each nodoGrupo As TreeNode In nodoRaiz.Nodes
                    If nodoGrupo.Name.StartsWith("GRUPO_") Then
                        For Each nodoHoja As TreeNode In nodoGrupo.Nodes
                            If nodoHoja.Name = "HOJA" Then
                                ' Sheets whose Tag no longer matches an existing sheet are
                                ' skipped.
                                If ExisteHojaFisica(nodoHoja.Tag.ToString()) Then QuitarColorAPestana(nodoHoja.Tag.ToString())
                            End If
                        Next
                        ' Clearing the group ForeColor makes DrawNode fall back to the default
                        ' colours for the group and its child sheets.
                        nodoGrupo.ForeColor = Color.Empty
                    End If
                Next
                ' Screen updating is restored before the message box appears; the Finally block
                ' restores it again if an exception skipped this line.
                libroActual.Application.ScreenUpdating = True
                MessageBox.Show("Se eliminaron los colores de fondo de todas las pestañas de las hojas solo de los grupos, las hojas sueltas mantienen su color de fondo de pestaña.", "MT Sheet Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("Error al quitar el color en Excel: " & ex.Message, "Error")
            Finally
                If libroActual IsNot Nothing Then libroActual.Application.ScreenUpdating = True
            End Try
        End If
    End Sub

    ' ==============================================================================
    ' LÓGICA DE EXPORTACIÓN PREVIA
    ' ==============================================================================
    Private Sub ItemExportarGrupo_Click(sender As System.Object, e As System.EventArgs) Handles ItemExportarGrupo.Click, ItemExportarHojaSuelta.Click, ItemExportarHoja.Click
        ' All three menu items share one handler. What gets exported depends only on the node
        ' selected in the tree, not on which item was clicked.
        EjecutarExportacionPrevia()
    End Sub

    Private Sub EjecutarExportacionPrevia()
        ' Sheet names are collected from node Text, while DrawNode looks sheets up by Tag.
        If libroActual Is Nothing OrElse TreeView1.SelectedNode Is Nothing Then Return

        ' Identificar Seleccion
        Dim listaHojasParaExportar As New List(Of String) ' Nombres físicos (Names)
        Dim listaGruposMarcadosParaExportar As New List(Of String) ' Nombres de Grupos
        Dim nodoSeleccionado As TreeNode = TreeView1.SelectedNode
        Dim hayGruposEnSeleccion As Boolean = False
        Dim puedeLlevarConfig As Boolean = False

        ' Selecting a group adds the group and the Text of each of its children. A group with no
        ' children leaves the sheet list empty and ends at the "no valid sheets" message.
        If nodoSeleccionado.Name.StartsWith("GRUPO_") Then
            ' Si el nodo elegido es un Grupo, añadir a la lista de iniciales la colección de hojas contenidas
            listaGruposMarcadosParaExportar.Add(nodoSeleccionado.Text)
            For Each nodoHoja As TreeNode In nodoSeleccionado.Nodes
                listaHojasParaExportar.Add(nodoHoja.Text) ' Agregamos el nombre físico (Name)
            Next
            hayGruposEnSeleccion = True ' Hay grupos seleccionados
            puedeLlevarConfig = True 'Como se selecciono un grupo, es factible mantener la exportación de la configuración. Salvo caso de error.

        ElseIf nodoSeleccionado.Name = "HOJA" Then
            ' Si el nodo elegido es una Hoja, añadir a la lista de iniciales la propia hoja.
            listaHojasParaExportar.Add(nodoSeleccionado.Text)
            'Si además el nodo elegido es parte de un grupo, y que ese grupo no esté ya entre los elegidos para exportar, anexarlo, a fines de poder exportar su config.
            If nodoSeleccionado.Parent IsNot Nothing AndAlso nodoSeleccionado.Parent.Name.StartsWith("GRUPO_") Then
                puedeLlevarConfig = True 'Como se selecciono un grupo, es factible mantener la exportación de la configuración. Salvo caso de error.
                If Not listaGruposMarcadosParaExportar.Contains(nodoSeleccionado.Parent.Text) Then
                    listaGruposMarcadosParaExportar.Add(nodoSeleccionado.Parent.Text)
                End If
            End If
            hayGruposEnSeleccion = False ' No hay grupos seleccionados por ende, no podría mantener la config.
        End If

        ' Selecting the root node, or any node that is neither a group nor a sheet, also ends
        ' here, because both lists stay empty.
        If listaHojasParaExportar.Count = 0 Then
            MessageBox.Show("No hay hojas válidas seleccionadas para exportar.", "Exportar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' ==============================================================================
        ' Mostrar diálogo de opciones p/ exportación
        ' ==============================================================================
        Dim querer_mantener_config As Boolean
        Dim deseo_exportacion_independiente As Boolean
        ' The options dialog is shown only when a group is involved in the selection.
        If puedeLlevarConfig Then
            Using frmExp As New FrmExportarOpciones
                ' Deshabilitar checkbox si NO hay grupos en la selección
                If listaGruposMarcadosParaExportar.Count = 0 Then
                    frmExp.RbchkLlevarConfig.Checked = False
                    frmExp.RbNochkLlevarConfig.Checked = True
                    frmExp.RbchkLlevarConfig.Enabled = False ' Deshabilitar opción
                    frmExp.RbArchivosIndependientes.Enabled = False ' Deshabilitar opción
                    frmExp.RbUnSoloArchivo.Checked = True

                End If
                ' The second If always overrides the first, so the final height depends only on
                ' the number of sheets: one sheet gives 230, and two or more give 325.
                If hayGruposEnSeleccion = False Then
                    frmExp.Height = 230
                Else
                    frmExp.Height = 325
                End If
                If listaHojasParaExportar.Count = 1 Then
                    frmExp.Height = 230 ' Altura reducida si solo hay una hoja.
                Else
                    frmExp.Height = 325
                End If

                If frmExp.ShowDialog() = DialogResult.OK Then
                    'Parámetros para enviar al proceso de exportación.
                    querer_mantener_config = frmExp.RbchkLlevarConfig.Checked
                    ' A height of 325 marks that the independent-files option was offered. With a
                    ' single sheet the height is 230, so the export always goes to one file.
                    If frmExp.Height = 325 And frmExp.RbArchivosIndependientes.Checked Then
                        deseo_exportacion_independiente = True
                    Else
                        deseo_exportacion_independiente = False
                    End If
                    If (deseo_exportacion_independiente = True) AndAlso (listaHojasParaExportar.Count > 1) Then
                        ' --- Exportación a archivos individuales (Solo posible si hay más de 1 hoja!) ---


                        ' Si eligió Carpeta y hay más de una hoja
                        Using fbd As New FolderBrowserDialog()
                            fbd.Description = "Seleccione la carpeta de destino para guardar las hojas independientes:"
                            ' If the user cancels the folder dialog, nothing is exported.
                            If fbd.ShowDialog() = DialogResult.OK Then
                                Dim rutaCarpeta As String = fbd.SelectedPath
                                Dim contadorExportadosExitoso As Integer = 0

                                For Each nombreHoja As String In listaHojasParaExportar
                                    ' Se genera la ruta de archivo individual con el nombre de cada hoja.
                                    ' Se pasa el archivo a la función de exportación pidiéndole que exporte solo la hoja respectiva con el nombre de la misma.
                                    Dim tmpHojasParaExportar As New List(Of String) From {nombreHoja}
                                    ' Each sheet becomes "<sheet name>.xlsx" in the chosen folder.
                                    Dim rutaArchivoIndividual As String = Path.Combine(rutaCarpeta, nombreHoja & ".xlsx")
                                    ' Every file receives the full group list. ExportacionExitosa
                                    ' is read after each call to count successes.
                                    ExportarHojasALibroNuevo(tmpHojasParaExportar, listaGruposMarcadosParaExportar, querer_mantener_config, rutaArchivoIndividual)
                                    If ExportacionExitosa Then
                                        contadorExportadosExitoso += 1
                                    End If
                                Next

                                ' The summary appears only when every file succeeded. Example:
                                ' with 3 sheets and 2 successes, the counter ends at 2 and no
                                ' summary is shown here.
                                If contadorExportadosExitoso = listaHojasParaExportar.Count Then
                                    MessageBox.Show("Se han exportado con éxito los " & contadorExportadosExitoso & " archivos independientes en la carpeta seleccionada.", "Exportación de hojas", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        End Using
                    Else
                        ' --- Exportación en un único archivo ---
                        ExportarHojasALibroNuevo(listaHojasParaExportar, listaGruposMarcadosParaExportar, querer_mantener_config, "")
                    End If
                End If
            End Using
        Else
            ' LLAMADA SIN CONFIGURACIÓN (Carga simplificada)
            ExportarHojasALibroNuevo(listaHojasParaExportar, listaGruposMarcadosParaExportar, False, "")
        End If
    End Sub

End Class

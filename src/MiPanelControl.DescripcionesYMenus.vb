Imports Microsoft.Office.Interop.Excel

Partial Public Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    ' --- Variables a nivel de clase ---

    ' Variable estática para portapapeles SOLO para nodos de hoja de cálculo


#Region "ItemEditarDescripcion_Click - Muestra y permite editar la descripción del grupo seleccionado"


    ''' <summary>
    ''' The node Name decides the kind. A name starting with "GRUPO_" is a group whose Tag is its
    ''' description; "HOJA" is a sheet whose Tag is the sheet name used to index libroActual.Sheets.
    ''' Any failure, such as a Tag naming a sheet that no longer exists, shows the generic error
    ''' text.
    ''' </summary>
    Private Sub ActualizarEtiquetaDescripcion(ByVal nodo As TreeNode)
        If nodo Is Nothing Then
            lblDescripcion.Text = ""
            Exit Sub
        End If

        Try
            If nodo.Name.StartsWith("GRUPO_") Then
                Dim desc As String = CStr(nodo.Tag)
                ' Mostramos la descripción completa guardada en el nodo
                If String.IsNullOrWhiteSpace(desc) Then
                    lblDescripcion.Text = "Grupo """ & nodo.Text & """: Sin descripción."
                Else
                    lblDescripcion.Text = "Grupo """ & nodo.Text & """: " & desc
                End If

            ElseIf nodo.Name = "HOJA" Then
                Dim hojaActual As Worksheet = CType(Me.libroActual.Sheets(nodo.Tag), Worksheet)

                ' Only xlSheetVisible counts as visible; hidden and very hidden sheets both get
                ' the hidden message.
                If hojaActual.Visible = XlSheetVisibility.xlSheetVisible Then
                    If nodo.Parent IsNot Nothing AndAlso nodo.Parent.Name.StartsWith("GRUPO_") Then
                        lblDescripcion.Text = "Hoja '" & hojaActual.Name & "' dentro del Grupo """ & nodo.Parent.Text & """."

                    Else
                        lblDescripcion.Text = "Hoja '" & hojaActual.Name & "' fuera de un grupo."
                    End If
                Else
                    lblDescripcion.Text = "Hoja '" & hojaActual.Name & "' con la visibilidad oculta en Excel. Haga clic derecho para ver más opciones."
                End If
            Else
                lblDescripcion.Text = "Cree un nuevo grupo (carpeta), seleccione uno para ver su descripción o haga clic derecho para ver más opciones."
            End If

        Catch ex As Exception
            lblDescripcion.Text = "Error al leer descripción."
        End Try

    End Sub


    Private Sub ItemEditarDescripcion_Click(sender As Object, e As EventArgs) Handles ItemEditarDescripcion.Click
        QuitarEditarDescripcion("Editar")
    End Sub


    ''' <summary>
    ''' Edits or clears the description of the selected group. Requires a selected node and an open
    ''' workbook. Column 2 of the config sheet holds the description, and the node Tag mirrors it.
    ''' </summary>
    Private Sub QuitarEditarDescripcion(ByVal EditarQuitar As String)
        Dim nodo As TreeNode = TreeView1.SelectedNode
        If nodo Is Nothing OrElse Me.libroActual Is Nothing Then Exit Sub

        Dim nombreNodo As String = nodo.Text
        Dim descActual As String = CStr(nodo.Tag)
        Dim nuevaDesc As String

        If EditarQuitar = "Editar" Then
            ' Pedir la nueva descripción
            nuevaDesc = InputBox(
                "Ingrese los comentarios o descripción para el grupo '" & nombreNodo & "'." & vbCrLf & vbCrLf &
                "Tenga en cuenta que esta descripción se guarda en el archivo y podrá ser vista por otros usuarios que usen esta aplicación: ",
                "Descripción del Grupo",
                descActual)

            ' Si cancela el InputBox, no hacemos nada más
            If String.IsNullOrEmpty(nuevaDesc) Then
                ' InputBox returns an empty string both on Cancel and when the user clears the box
                ' and presses OK, so this path can never clear a description; clearing only
                ' happens when EditarQuitar is anything other than "Editar".
                Exit Sub
            Else
                nuevaDesc = nuevaDesc.Trim()
            End If
        Else
            ' Aquí se borra o quita la descripción
            nuevaDesc = ""
        End If


        Try
            ' BUSCAR Y GUARDAR EN LA HOJA OCULTA
            Dim wsConfig As Worksheet = ObtenerOCrearHojaOculta(Me.libroActual)
            ' The last used row of column A is found by jumping up from the sheet's final row. If
            ' column A is empty this gives 1, so row 1 is still checked.
            Dim ultimaFila As Integer = wsConfig.Cells(wsConfig.Rows.Count, 1).End(XlDirection.xlUp).Row

            ' Groups are matched by node text against column A, and only the first matching row is
            ' written. If no row matches, nothing is saved and both the Tag and the label keep
            ' their old values.
            For i As Integer = 1 To ultimaFila
                If CStr(wsConfig.Cells(i, 1).Value) = nombreNodo Then
                    ' Si encontramos el grupo, guardamos la nueva descripción
                    If String.IsNullOrEmpty(nuevaDesc) Then
                        ' Writing Nothing empties the cell instead of storing an empty string, so
                        ' the row reads as having no description.
                        wsConfig.Cells(i, 2).Value = Nothing
                    Else
                        wsConfig.Cells(i, 2).Value = nuevaDesc
                    End If

                    ' The Tag changes only after the cell write succeeds; if the write throws, the
                    ' catch leaves the in-memory description as it was.
                    nodo.Tag = nuevaDesc ' Actualizamos el tag oculto en memoria

                    ' ACTUALIZAMOS EL LABEL VISUALMENTE
                    ActualizarEtiquetaDescripcion(nodo)

                    Exit For ' Salimos del ciclo una vez encontrado y actualizado el nodo
                End If
            Next


        Catch ex As Exception
            MessageBox.Show("Error al guardar la descripción en Excel: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


#End Region


#Region "Manejo de eventos click en menú raíz"


    Private Sub ItemCrearGrupoRaiz_Click(sender As Object, e As EventArgs) Handles ItemCrearGrupoRaiz.Click
        BtnCrearGrupo_Click(sender, e)
    End Sub


    Private Sub TreeView1_MouseClick(sender As Object, e As MouseEventArgs) Handles TreeView1.MouseClick
        ' Clearing the menu on every click leaves no context menu attached to the tree afterwards.
        TreeView1.ContextMenuStrip = Nothing ' Limpiar el menú contextual por defecto
    End Sub


#End Region

#Region "Desasignar Todas las carpetas"

    ''' <summary>
    ''' Removes every group by deleting the whole ___ConfigTree sheet; sheets themselves are kept
    ''' and become ungrouped. There is no undo.
    ''' </summary>
    Private Sub ItemEliminarTodasLasCarpetas_Click(sender As Object, e As EventArgs) Handles ItemEliminarTodasLasCarpetas.Click
        If Me.libroActual Is Nothing Then Return

        ' Pedir confirmación principal al usuario
        Dim resultado As DialogResult = MessageBox.Show("¿Está seguro de que desea eliminar TODOS los grupos (carpetas) creados?" & vbCrLf & vbCrLf & "Las hojas internas no se borrarán, solo se sacarán de sus grupos y quedarán sueltas, pero esta acción no se puede deshacer.", "Confirmar eliminación masiva", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

        If resultado <> DialogResult.Yes Then Return

        Try
            ' Desactivamos la actualización de pantalla y las alertas mientras se elimina la configuración
            Me.libroActual.Application.ScreenUpdating = False
            ' With alerts off, Delete removes the sheet without Excel's confirmation prompt, which
            ' would otherwise block the panel waiting for the user.
            Me.libroActual.Application.DisplayAlerts = False
            ' Reloading on click stays off while the config sheet is deleted and tab order is
            ' resynchronised, and is turned back on before the tree is reloaded (after an error, in
            ' the Finally).
            Funciones.RecargarHojasOnClic = False

            ' Eliminamos la hoja oculta de configuración con todos los grupos
            Dim wsConfig As Worksheet = Me.libroActual.Sheets(NOMBRE_HOJA_CONFIG)
            ' Excel refuses to delete a very hidden sheet, so the config sheet is set to plain
            ' hidden first; the delete then works whichever visibility it had.
            wsConfig.Visible = XlSheetVisibility.xlSheetHidden
            wsConfig.Delete()

            SincronizarOrdenDePestañasEnExcel("")

            Funciones.RecargarHojasOnClic = True
            RecuperarUltimoNodoSeleccionadoYActualizar(True)


        Catch ex As Exception
            MessageBox.Show("Error al eliminar las carpetas de forma masiva: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            ' Nos aseguramos de que siempre se reactiven la actualización de pantalla y las alertas.
            If Me.libroActual IsNot Nothing Then
                ' Runs even after an error, so Excel is never left with screen updating or alerts
                ' switched off.
                Me.libroActual.Application.ScreenUpdating = True
                Me.libroActual.Application.DisplayAlerts = True
            End If
            Funciones.RecargarHojasOnClic = True
        End Try


    End Sub


    ''' <summary>
    ''' Recomputes the enabled and checked state of every root-menu item each time the menu opens.
    ''' All scans look only at the direct children of TreeView1.Nodes(0). When CtrlActivados is
    ''' False, the editing items are forced off. Errors are only written to Debug, and items keep
    ''' whatever state they had reached.
    ''' </summary>
    Private Sub MenuRaiz_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MenuRaiz.Opening


        If Me.libroActual Is Nothing Then Exit Sub

        Try

            If TreeView1.Nodes.Count > 0 Then
                If String.IsNullOrEmpty(PortapapelesMTSM) Then
                    ItemPegarEnRaiz.Enabled = False
                Else
                    ItemPegarEnRaiz.Enabled = True
                End If

                If CtrlActivados Then
                    ItemCrearGrupoRaiz.Enabled = True
                Else
                    ItemCrearGrupoRaiz.Enabled = False
                End If

                Dim existeExpandido As Boolean = False
                Dim existeContraido As Boolean = False
                Dim raizRecorrer As TreeNode = TreeView1.Nodes(0)
                For Each nodoHijo As TreeNode In raizRecorrer.Nodes
                    ' Buscamos solo GRUPOS

                    If nodoHijo.Name.StartsWith("GRUPO_") Then
                        If nodoHijo.IsExpanded = True Then
                            existeExpandido = True
                        Else
                            existeContraido = True
                        End If
                        ' Once both a collapsed and an expanded group have been found, neither
                        ' flag can change, so scanning stops.
                        If existeExpandido AndAlso existeContraido Then Exit For ' Salir temprano del ciclo
                    End If
                Next

                If CtrlActivados Then
                    ' Expand all is offered only if some group is collapsed, and Collapse all only
                    ' if some group is expanded.
                    ItemExpandirTodo.Enabled = existeContraido
                    ItemContraerTodo.Enabled = existeExpandido

                    ItemImportarEnRaiz.Enabled = True

                Else
                    ItemExpandirTodo.Enabled = False
                    ItemContraerTodo.Enabled = False

                    ItemImportarEnRaiz.Enabled = False
                End If


                ItemMostrarBarraPestanas.Checked = My.Settings.MostrarBarraPestaEx
                ItemOcultarBarraPestanas.Checked = Not My.Settings.MostrarBarraPestaEx

                ' Activar los items de hojas ocultas si hay alguna hoja oculta

                Dim hojaEstaOculta As Boolean = False
                For Each hoja As Worksheet In Me.libroActual.Worksheets
                    ' Only xlSheetHidden counts here, so a workbook whose only hidden sheets are
                    ' very hidden leaves both unhide items disabled.
                    If hoja.Visible = XlSheetVisibility.xlSheetHidden Then
                        hojaEstaOculta = True
                        Exit For
                    End If
                Next

                If CtrlActivados Then
                    ItemHacerVisiblesHojasOcultas.Enabled = hojaEstaOculta
                Else
                    ItemHacerVisiblesHojasOcultas.Enabled = False
                End If

                If CtrlActivados Then
                    ItemHojasOcultas.Enabled = hojaEstaOculta
                Else
                    ItemHojasOcultas.Enabled = False
                End If


                ItemMostrarHojasEnArbol.Checked = MostrarHojasOcultasEnArbol
                ItemNoMostrarHojasEnArbol.Checked = Not MostrarHojasOcultasEnArbol


                ' Controlamos las opciones de eliminación, colores y resaltados

                Dim raiz As TreeNode = TreeView1.Nodes(0)
                Dim existeHojaDeGrupoConColor As Boolean = False
                Dim existeHojaConColor As Boolean = False
                Dim existeGrupo As Boolean = False
                Dim ExisteGruposConDesc As Boolean = False


                For Each nodoG As TreeNode In raiz.Nodes
                    ' Buscamos solo GRUPOS
                    If nodoG.Name.StartsWith("GRUPO_") Then
                        existeGrupo = True
                        Exit For
                    End If
                Next

                ' ITEM EN PRINCIPAL ELIMINAR TODAS LAS CARPETAS
                ItemEliminarTodasLasCarpetas.Enabled = existeGrupo

                ' Buscamos algún GRUPO con descripción
                For Each nodoG As TreeNode In raiz.Nodes
                    If nodoG.Name.StartsWith("GRUPO_") Then
                        If nodoG.Tag <> "" Then
                            ExisteGruposConDesc = True
                            Exit For
                        End If
                    End If
                Next

                ' ITEM EN PRINCIPAL ELIMINAR TODAS LAS DESCRIPCIONES
                ItemEliminarTodasLasDescripociones.Enabled = ExisteGruposConDesc

                For Each hoja As Worksheet In Me.libroActual.Worksheets
                    ' Tab.ColorIndex comes back as an Object, hence the conversion. A tab without
                    ' colour reports xlColorIndexNone (-4142), so any other value means the tab is
                    ' coloured.
                    Dim indiceColorPestana As Integer = Convert.ToInt32(hoja.Tab.ColorIndex)
                    Dim tieneColor As Boolean = (indiceColorPestana <> XlColorIndex.xlColorIndexNone)

                    If tieneColor = True Then
                        existeHojaConColor = True
                        ' The lookup lowercases the sheet name, so hojasAsignadas must hold
                        ' lower-case names or coloured sheets will not match.
                        If hojasAsignadas.Contains(hoja.Name.ToLower) Then
                            existeHojaDeGrupoConColor = True
                        End If
                        ' existeHojaConColor is already True on this path, so the loop stops as
                        ' soon as one coloured sheet is also found in hojasAsignadas.
                        If existeHojaConColor = True AndAlso existeHojaDeGrupoConColor = True Then Exit For
                    End If
                Next

                ' ITEMS DE QUITAR COLORES Y RESALTADO
                If CtrlActivados Then
                    ItemQuitarColorATodosLosGrupos.Enabled = existeHojaDeGrupoConColor ' aquí para grupos
                    ItemQuitarColorPestanaHojas.Enabled = existeHojaConColor  ' aqui para hojas
                    ItemResaltadoDelTextoDeGruposRaiz.Enabled = existeHojaConColor    ' Aquí para las hojas con color
                Else
                    ItemQuitarColorATodosLosGrupos.Enabled = False ' aquí para grupos
                    ItemQuitarColorPestanaHojas.Enabled = False ' aqui para hojas
                    ItemResaltadoDelTextoDeGruposRaiz.Enabled = False   ' Aquí para las hojas con color
                End If


                ' Actualizamos el UI para MenuItems de ItemResaltadoDelTextoDeGruposRaiz y todos sus subitems
                If existeHojaConColor = True Then
                    Dim opcionResaltado As String
                    opcionResaltado = My.Settings.DlgOpcionesResaltadoDef
                    ' Stored highlight option: "1" or an empty (never saved) setting means no
                    ' highlight, "2" colours the names, "3" underlines them, and any other value
                    ' selects colour plus underline. Exactly one subitem is checked.
                    If (opcionResaltado = "1") Or (opcionResaltado = "") Then

                        ItemSinResalte.Checked = True

                        ItemColorNombresHojas.Checked = False
                        ItemLíneaInferiorNombres.Checked = False
                        ItemColorYLineaInferiorNombres.Checked = False

                    ElseIf opcionResaltado = "2" Then

                        ItemSinResalte.Checked = False

                        ItemColorNombresHojas.Checked = True

                        ItemLíneaInferiorNombres.Checked = False

                        ItemColorYLineaInferiorNombres.Checked = False

                    ElseIf opcionResaltado = "3" Then

                        ItemSinResalte.Checked = False

                        ItemColorNombresHojas.Checked = False

                        ItemLíneaInferiorNombres.Checked = True

                        ItemColorYLineaInferiorNombres.Checked = False

                    Else

                        ItemSinResalte.Checked = False

                        ItemColorNombresHojas.Checked = False

                        ItemLíneaInferiorNombres.Checked = False

                        ItemColorYLineaInferiorNombres.Checked = True

                    End If

                End If

                ' Verificar si existe en ___ConfigTree alguna entrada de grupos ocultos en el arbol de carpetas (columna 100)
                Dim existeGrupoOculto As Boolean = False
                ' The sheet is looked up only after confirming it exists, because
                ' Sheets("___ConfigTree") throws when it is missing.
                If ExisteHojaFisica(NOMBRE_HOJA_CONFIG) = True Then

                    Dim wsConfig As Worksheet = Me.libroActual.Sheets(NOMBRE_HOJA_CONFIG)
                    Dim ultimaFila As Integer = wsConfig.Cells(wsConfig.Rows.Count, 1).End(XlDirection.xlUp).Row
                    For i As Integer = 1 To ultimaFila
                        ' Column 100 holds "1" for groups hidden from the tree. A single such row
                        ' is enough to enable showing hidden groups.
                        If CStr(wsConfig.Cells(i, COLUMNA_CONTROL_VISIBILIDAD).Value) = "1" Then
                            existeGrupoOculto = True
                            Exit For
                        End If
                    Next
                End If

                ItemMostrarGruposOcultos.Enabled = existeGrupoOculto

            Else
                ' With an empty tree, only these items are switched off; the other items keep the
                ' state from the previous opening.
                ItemEliminarTodasLasCarpetas.Enabled = False
                ItemEliminarTodasLasDescripociones.Enabled = False
                ItemQuitarColorATodosLosGrupos.Enabled = False
                ItemQuitarColorPestanaHojas.Enabled = False
                ItemHacerVisiblesHojasOcultas.Enabled = False
                ItemHojasOcultas.Enabled = False

            End If

        Catch ex As Exception
            Debug.WriteLine("Error al validar visibilidad del menú raíz: " & ex.Message)
        End Try

    End Sub


    Private Sub MenuRaiz_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles MenuRaiz.Closed
        ' Limpiamos la región en el momento preciso en que el menú se cierra.
        Dim menu As ContextMenuStrip = DirectCast(sender, ContextMenuStrip)
        menu.Region = Nothing

        ' Reseteamos el estado para que el menú dibuje sin borde la próxima vez
        ' que se abra.
        esPrimeraAperturaMenu = True
    End Sub


    Private Sub MenuCarpetas_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MenuCarpetas.Opening
        Try

            If TreeView1.Nodes.Count > 0 Then

                Dim nodoSelec As TreeNode = TreeView1.SelectedNode

                Dim GrupoTieneHojasVisibles As Boolean = False
                ' These shared flags are reset on every opening so they describe only the
                ' currently selected group.
                Funciones.GrupoTieneHojasOcultas = False
                Funciones.GrupoTieneHojasVisibles = False

                ' validaciones a nivel de la carpeta seleccionada
                'Si el nodoSelec tiene hojas visibles entonces habilitamos EstablecerColor
                Dim cantidadHojasVisibles As Integer = 0
                For Each nodoHoja As TreeNode In nodoSelec.Nodes

                    If nodoHoja.Name.StartsWith("HOJA") Then
                        Dim hojaMenuContext As Worksheet = CType(libroActual.Sheets(nodoHoja.Tag.ToString), Worksheet)

                        ' Any visibility other than xlSheetHidden, very hidden included, is
                        ' counted as visible and added to cantidadHojasVisibles.
                        If hojaMenuContext.Visible = XlSheetVisibility.xlSheetHidden Then
                            Funciones.GrupoTieneHojasOcultas = True
                        Else
                            GrupoTieneHojasVisibles = True
                            Funciones.GrupoTieneHojasVisibles = True
                            cantidadHojasVisibles += 1

                        End If

                    End If

                Next nodoHoja

                ItemEstablecerColor.Enabled = GrupoTieneHojasVisibles

                ItemReordenarHojasDelGrupo.Enabled = False
                ' cantidadHojasVisibles counts visible sheets in the group. Reordering needs at least two,
                ' and the share text switches between plural, singular and empty-group forms: 0
                ' gives the no-sheets text.
                If cantidadHojasVisibles > 1 Then
                    ItemCompartirGrupoDeHojasPorCorreo.Text = "Compartir hojas del grupo por correo"
                    ItemReordenarHojasDelGrupo.Enabled = True
                ElseIf cantidadHojasVisibles = 1 Then
                    ItemCompartirGrupoDeHojasPorCorreo.Text = "Compartir hoja del grupo por correo"
                Else
                    ItemCompartirGrupoDeHojasPorCorreo.Text = "Grupo sin hojas para compartir por correo"
                End If
                ItemCompartirGrupoDeHojasPorCorreo.Enabled = GrupoTieneHojasVisibles
                ItemExportarGrupo.Enabled = GrupoTieneHojasVisibles

                'Si hay contenido en el portapapeles interno entonces habilitamos ItemPegarEnCarpeta
                If String.IsNullOrEmpty(PortapapelesMTSM) Then
                    ItemPegarEnCarpeta.Enabled = False
                Else
                    ItemPegarEnCarpeta.Enabled = True
                End If

                ' Habilitamos QuitarColor solo si alguna hoja de la carpeta seleccionada ya tiene color
                Dim hojasConColor As Boolean = False
                For Each nodoHoja As TreeNode In nodoSelec.Nodes
                    If nodoHoja.Name = "HOJA" Then
                        ' The existence check keeps a node whose sheet was deleted or renamed from
                        ' throwing when libroActual.Sheets is indexed.
                        If ExisteHojaFisica(nodoHoja.Tag.ToString) = True Then
                            Dim hoja As Worksheet = CType(libroActual.Sheets(nodoHoja.Tag.ToString), Worksheet)
                            Dim indiceColorPestana As Integer = Convert.ToInt32(hoja.Tab.ColorIndex)
                            Dim hojaSinColor As Boolean = (indiceColorPestana = XlColorIndex.xlColorIndexNone)
                            If hojaSinColor = False Then ' tiene color
                                hojasConColor = True
                                Exit For
                            End If
                        End If
                    End If
                Next

                ' Removing colour also requires at least one visible sheet, even when only hidden
                ' sheets in the group are coloured.
                If GrupoTieneHojasVisibles = True Then
                    ItemQuitarColor.Enabled = hojasConColor
                Else ' no tiene hojas visibles no se puede quitar colores
                    ItemQuitarColor.Enabled = False
                End If


            Else
                ItemEstablecerColor.Enabled = False
                ItemQuitarColor.Enabled = False

            End If

        Catch ex As Exception
            Debug.WriteLine("Error al validar visibilidad del menú raíz: " & ex.Message)
        End Try

    End Sub


    Private Sub MenuCarpetas_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles MenuCarpetas.Closed
        ' Limpiamos la región en el momento preciso en que el menú se cierra.
        Dim menu As ContextMenuStrip = DirectCast(sender, ContextMenuStrip)
        menu.Region = Nothing

        ' Reseteamos el estado para que el menú dibuje sin borde la próxima vez
        ' que se abra.
        esPrimeraAperturaMenu = True
    End Sub


    Private Sub MenuHojasSueltas_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MenuHojasSueltas.Opening
        Try

            If TreeView1.Nodes.Count > 0 Then

                Dim raiz As TreeNode = TreeView1.Nodes(0)
                Dim hayCarpeta As Boolean = False
                For Each nodoHijo As TreeNode In raiz.Nodes
                    ' Buscamos solo GRUPOS, ya que las CARPETAS se dibujan como "GRUPO"
                    If nodoHijo.Name.StartsWith("GRUPO_") Then
                        hayCarpeta = True
                        Exit For ' Salir temprano del ciclo
                    End If
                Next


                ' A loose sheet can be assigned only when at least one group exists directly under
                ' the root node.
                ItemAsignarHojaAGrupo.Enabled = hayCarpeta

            Else
                ItemAsignarHojaAGrupo.Enabled = False
            End If
        Catch ex As Exception
            Debug.WriteLine("Error al validar visibilidad del menú raíz: " & ex.Message)
        End Try

    End Sub


    Private Sub MenuHojasSueltas_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles MenuHojasSueltas.Closed
        ' Limpiamos la región en el momento preciso en que el menú se cierra.
        Dim menu As ContextMenuStrip = DirectCast(sender, ContextMenuStrip)
        menu.Region = Nothing

        ' Reseteamos el estado para que el menú dibuje sin borde la próxima vez
        ' que se abra.
        esPrimeraAperturaMenu = True
    End Sub


    Private Sub MenuHojas_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles MenuHojas.Closed
        ' Limpiamos la región en el momento preciso en que el menú se cierra.
        Dim menu As ContextMenuStrip = DirectCast(sender, ContextMenuStrip)
        menu.Region = Nothing

        ' Reseteamos el estado para que el menú dibuje sin borde la próxima vez
        ' que se abra.
        esPrimeraAperturaMenu = True
    End Sub


    Private Sub BtnAcercaDe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAcercaDe.Click

        Using frm As New FrmAcerca()
            frm.ShowDialog()
        End Using

    End Sub


    Private Sub BtnAyuda_Click(sender As Object, e As EventArgs) Handles BtnAyuda.Click
        ' One help form is reused; a new one is created only when none exists or the previous one
        ' was closed and disposed.
        If Me.FrmAyuda Is Nothing OrElse Me.FrmAyuda.IsDisposed Then
            Me.FrmAyuda = New FrmAyuda()
        End If

        Me.FrmAyuda.SeleccionarTopicoMostrar("01")
        Me.FrmAyuda.Show()
    End Sub


    ''' <summary>
    ''' Only an OK result changes state: VersionEntregaAPP becomes "3" and the button is hidden in
    ''' every active panel. The thanks message is skipped when the activation was a transfer. Cancel
    ''' leaves everything as it was.
    ''' </summary>
    Private Sub BtnActivar_Click(sender As Object, e As EventArgs) Handles BtnActivar.Click

        Using frm As New FrmActivacion()

            Dim ConInstalacion As String = ""
            Dim Desactivado As String = ""
            If frm.ShowDialog() = DialogResult.OK Then
                VersionEntregaAPP = "3"
                Globals.ThisAddIn.OcultarBotonEnTodosLosPanelesActivos(1)
                If frm.Transferencia = False Then
                    MsgBox("La activación de esta aplicación en esta PC se realizó con éxito." & Chr(13) & "Gracias por adquirir una licencia de uso.", MsgBoxStyle.Information, "MT Sheet Manager")
                End If
            Else
                Exit Sub
            End If

        End Using


    End Sub

    ''' <summary>
    ''' The server is asked first about this machine (CodMaqStr). "0" means not marked for transfer,
    ''' "1" means already marked, and any other reply, including an error, shows the failure
    ''' message.
    ''' </summary>
    Private Sub BtnTransferirLic_Click(sender As Object, e As EventArgs) Handles BtnTransferirLic.Click

        ' Defaults to "1"; the undo request in the "1" branch sends this unchanged value as
        ' opttrans.
        Dim valorOptTransfer As String = "1"
        Dim mensajeReferencia As String = WRequest(RutaCoreData & "sm_ver_trans_lic.php?idpcx=" & CodMaqStr)

        If mensajeReferencia = "0" Then ' 0 Si no hay marcado de transferencia, 1 si ya hay transferencia, 2 si hubo error
            ' MOSTRAR LAS OPCIONES DE TRANSFERENCIA Y ELEGIR UNA
            Using doTransFr As New FrmOpcionesTransferencia()
                If doTransFr.ShowDialog() = DialogResult.OK Then
                    valorOptTransfer = doTransFr.TransferenciaSeleccionada
                    ' accion=a records the chosen option, and only a reply of "1" counts as
                    ' success.
                    Dim mensaje As String = WRequest(RutaCoreData & "sm_trans_lic.php?idpcx=" & CodMaqStr & "&accion=a&opttrans=" & valorOptTransfer)
                    If mensaje = "1" Then ' 0 No hay marcado de transferencia, 1 Si provisionó uno ok, 2 si hubo error (es decir no se insertó la linea de provisión)

                        ' Option "1" only marks the licence, so the add-in keeps working here
                        ' until the code is used on another PC. Option "2" deactivates this PC
                        ' immediately. Any other option value changes nothing locally and shows no
                        ' message.
                        If valorOptTransfer = "1" Then
                            Str_transf_disponible = "1"
                            ActualizarIconosTransfer()
                            MsgBox("Se ha provisionado esta activación para que pueda ser transferida a otra PC correctamente, mientras no use su código de activación en otra PC para activar la aplicación, podrá seguir usándola en esta computadora sin interrupción alguna.", MsgBoxStyle.Information, "MT Sheet Manager")


                        ElseIf valorOptTransfer = "2" Then
                            ' "-1" with -1 is the reverse of the "3" with 1 set on activation, so
                            ' every open panel loses licensed access at once.
                            VersionEntregaAPP = "-1"
                            Globals.ThisAddIn.OcultarBotonEnTodosLosPanelesActivos(-1)
                            MsgBox("Se ha eliminado la activación de esta aplicación en esta PC correctamente para que pueda ser transferida a otra PC, ya no podrá seguir usando esta aplicación en esta PC, salvo si la activa nuevamente con el mismo código o con otro código de activación adquirido.", MsgBoxStyle.Information, "MT Sheet Manager")
                        End If
                    Else
                        MsgBox("Algo ocurrió al intentar provisionar esta activación para que pueda ser transferida a otra PC.", MsgBoxStyle.Exclamation, "MT Sheet Manager")
                    End If


                Else
                    Exit Sub
                End If
            End Using
            ' FIN MOSTRAR LAS OPCIONES DE TRANSFERENCIA

        ElseIf mensajeReferencia = "1" Then
            ' PREGUNTAR SI DESEA DESHACER ESTE MARCADO DE TRANSFERENCIA (al valor 0)
            Dim resp As DialogResult
            resp = MessageBox.Show("Ya se marcó la licencia de esta PC para que pueda ser transferida a otra PC, pero aún no se ha activado en ninguna otra y puede deshacer ese marcado." & vbCr & vbCr & "Desea deshacer el marcado de transferencia para seguir usando esta licencia en esta computadora?.", "MT Sheet Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

            If resp = DialogResult.Yes Then

                ' accion=d removes the transfer mark; success restores Str_transf_disponible to
                ' "0" and refreshes the transfer icons.
                Dim mensaje As String = WRequest(RutaCoreData & "sm_trans_lic.php?idpcx=" & CodMaqStr & "&accion=d&opttrans=" & valorOptTransfer)
                If mensaje = "1" Then
                    Str_transf_disponible = "0"
                    ActualizarIconosTransfer()
                    MsgBox("Se deshizo el marcado de transferencia de esta licencia, ya no esta disponible para usarla en otra PC salvo si su código de activación aún tiene activaciones disponibles.", MsgBoxStyle.Information, "MT Sheet Manager")


                Else
                    MsgBox("Algo ocurrió al intentar provisionar esta activación para que pueda ser transferida a otra PC.", MsgBoxStyle.Exclamation, "MT Sheet Manager")

                End If
            End If
        Else
            MsgBox("Algo ocurrió al intentar provisionar esta activación para que pueda ser transferida a otra PC.", MsgBoxStyle.Exclamation, "MT Sheet Manager")
        End If

    End Sub


#End Region

End Class

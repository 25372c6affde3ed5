' Handles drag and drop in a TreeView that shows the current workbook's sheets and groups, and
' saves the groups in a configuration worksheet. In that worksheet each row holds a group name in
' column 1, an optional description in column 2, member sheet names from column 3 onward, and a
' value in COLUMNA_CONTROL_VISIBILIDAD. ItemDrag starts a drag, and DragEnter chooses the effect
' from the data. DragDrop either hands a sheet from another workbook to
' ProcesarInyeccionDeHojaInterLibros, or rewrites the configuration rows through
' ReordenarFilasDeGruposEnRAM or MoverHojaDeGrupoEnExcel. After an in-panel drop it syncs the tab
' order with RecargarHojasOnClic off, then rebuilds the tree 50 ms later.
' PurgarHojaEliminadaDeConfiguracion removes a deleted sheet's cell from the configuration rows.
Imports System.Drawing
Imports System.Windows.Forms
Imports EXCEL = Microsoft.Office.Interop.Excel

Partial Public Class MiPanelControl
    Inherits UserControl

    ''' <summary>
    ''' Only nodes named "GRUPO_…" (groups) or "HOJA" (sheets) start a drag, and any other node is
    ''' ignored. DoDragDrop is synchronous, so arrastrandoNodo stays True for the whole drag and the
    ''' Finally clears it only once the drop has finished.
    ''' </summary>
    Private Sub TreeView1_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles TreeView1.ItemDrag
        Dim nodoArrastrado As TreeNode = CType(e.Item, TreeNode)
        If nodoArrastrado Is Nothing Then Exit Sub

        Try
            arrastrandoNodo = True ' Encendemos la bandera al empezar el arrastre

            ' A group is dragged as the bare TreeNode with only Move allowed, so it carries no
            ' text and other panels cannot accept it.
            If nodoArrastrado.Name.StartsWith("GRUPO_") Then
                ' 1. Arrastre de grupo: solo se permite mover
                TreeView1.DoDragDrop(nodoArrastrado, DragDropEffects.Move)
            ElseIf nodoArrastrado.Name = "HOJA" Then
                ' A hidden sheet is recognised only by its icon index matching
                ' Funciones.Indice_icono_hoja_oculta.
                Dim esHojaOculta As Boolean = (nodoArrastrado.ImageIndex = Funciones.Indice_icono_hoja_oculta)

                ' 2. Arrastre de hoja: se ofrece el nodo y el texto "LIBRO|HOJA"
                If Not esHojaOculta Then
                    ' The DataObject carries two formats: the TreeNode for reordering inside this
                    ' panel, and text that other panels can read.
                    Dim dataObject As New DataObject()
                    dataObject.SetData(GetType(TreeNode), nodoArrastrado)

                    ' The text is the workbook name and the node text joined by a pipe, e.g.
                    ' "Ventas.xlsx|Enero". DragEnter and DragDrop recognise a sheet drag only by
                    ' the presence of "|".
                    Dim textoLibroHoja = Me.libroActual.Name & "|" & nodoArrastrado.Text
                    dataObject.SetData(DataFormats.Text, textoLibroHoja)

                    ' Disparamos el arrastre permitiendo copiar o mover
                    TreeView1.DoDragDrop(dataObject, DragDropEffects.Copy Or DragDropEffects.Move)
                Else
                    ' Las hojas ocultas no se pueden arrastrar
                    arrastrandoNodo = False
                    MessageBox.Show("No se puede reordenar en forma independiente una hoja oculta.", "Hoja oculta", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            ' Errors are only written to debug output, and the drag is silently dropped.
            System.Diagnostics.Debug.WriteLine("Error en ItemDrag: " & ex.Message)
        Finally
            arrastrandoNodo = False
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the cursor effect in priority order: a TreeNode from this same TreeView gets Move,
    ''' text containing "|" gets Copy, and anything else gets None. A sheet dragged within this
    ''' panel carries both formats, but the TreeNode test returns first.
    ''' </summary>
    Private Sub TreeView1_DragEnter(sender As Object, e As DragEventArgs) Handles TreeView1.DragEnter
        Try
            ' 1. Reordenamiento interno entre nodos del panel
            If e.Data.GetDataPresent(GetType(TreeNode)) Then
                Dim nodoRecibido As TreeNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
                ' A TreeNode that belongs to another panel's TreeView is not accepted as Move
                ' here; it can still qualify through its text.
                If nodoRecibido IsNot Nothing AndAlso nodoRecibido.TreeView Is TreeView1 Then
                    e.Effect = DragDropEffects.Move
                    Return
                End If
            End If

            ' 2. Texto con formato "LIBRO|HOJA" proveniente de otro panel
            If e.Data.GetDataPresent(DataFormats.Text) Then
                Dim cadenaNombre As String = CType(e.Data.GetData(DataFormats.Text), String)

                ' Only the pipe is checked, so any text such as "a|b" is accepted as Copy, and the
                ' real validation happens in DragDrop.
                If cadenaNombre.Contains("|") Then
                    e.Effect = DragDropEffects.Copy
                    Return
                End If
            End If

            ' Reached, for example, by a group dragged from another panel, which has a TreeNode
            ' from a different tree and no text.
            e.Effect = DragDropEffects.None
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error en DragEnter compatible: " & ex.Message)
            e.Effect = DragDropEffects.None
        End Try
    End Sub


    ' Método auxiliar: busca el nodo visible que ocupa la coordenada vertical indicada
    Private Function ObtenerNodoPorCoordenadaY(coordenadaY As Integer) As TreeNode
        ' Scans root nodes in order, returning the first whose vertical bounds contain the
        ' coordinate, and descends only into expanded nodes because collapsed children have no
        ' visible rows. Any exception results in Nothing.
        Try

            For Each nodo As TreeNode In TreeView1.Nodes
                ' Both ends are inclusive, so a Y on the shared edge of two rows matches the upper
                ' one. For example, a node at Y=0 with Height=18 claims y=18 even though the next
                ' row starts there.
                If coordenadaY >= nodo.Bounds.Y AndAlso coordenadaY <= (nodo.Bounds.Y + nodo.Bounds.Height) Then
                    Return nodo
                End If
                If nodo.IsExpanded AndAlso nodo.Nodes.Count > 0 Then
                    Dim hijo As TreeNode = BuscarHijoPorCoordenadaYRecursivo(nodo.Nodes, coordenadaY)
                    If hijo IsNot Nothing Then Return hijo
                End If
            Next
        Catch

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Depth-first helper that applies the same bounds test to a child collection and returns the
    ''' first hit, or Nothing. It has no Try, so errors reach the caller's handler.
    ''' </summary>
    Private Function BuscarHijoPorCoordenadaYRecursivo(coleccion As TreeNodeCollection, coordenadaY As Integer) As TreeNode
        For Each nodo As TreeNode In coleccion
            If coordenadaY >= nodo.Bounds.Y AndAlso coordenadaY <= (nodo.Bounds.Y + nodo.Bounds.Height) Then
                Return nodo
            End If
            If nodo.IsExpanded AndAlso nodo.Nodes.Count > 0 Then
                Dim enc As TreeNode = BuscarHijoPorCoordenadaYRecursivo(nodo.Nodes, coordenadaY)
                If enc IsNot Nothing Then Return enc
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Handles three drop cases: a sheet from a different workbook, a group reorder, and a sheet
    ''' moved within or between groups. Only the in-panel cases rewrite the configuration here and
    ''' then schedule a tree reload.
    ''' </summary>
    Private Sub TreeView1_DragDrop(sender As Object, e As DragEventArgs) Handles TreeView1.DragDrop
        Try
            ' Shared by both branches. True means the pointer was above the vertical middle of the
            ' target node, which callers read as "insert before".
            Dim soltadoEnLaMitadSuperiorDestino As Boolean = False

            ' =====================================================================================
            ' CASO 1: SOLTADO EXTERNO - HOJA PROVENIENTE DE OTRO LIBRO
            ' =====================================================================================
            If e.Data.GetDataPresent(DataFormats.Text) Then
                Dim datosRecibidos As String = CType(e.Data.GetData(DataFormats.Text), String)
                ' Si contiene el separador "LIBRO|HOJA" proviene de un arrastre de hoja
                If datosRecibidos.Contains("|") Then
                    ' Only the workbook part (partes(0)) is used here; the whole "LIBRO|HOJA"
                    ' string is passed on unchanged.
                    Dim partes() As String = datosRecibidos.Split("|"c)
                    Dim libroOrigen As String = partes(0)

                    ' Solo se procesa aquí si la hoja proviene de un libro distinto al activo
                    If libroOrigen.ToLower() <> libroActual.Name.ToLower() Then
                        e.Effect = DragDropEffects.Copy

                        Dim puntoMouseExterno As Point = New Point(e.X, e.Y)
                        ' e.X and e.Y are screen coordinates and must be converted to client
                        ' coordinates before GetNodeAt.
                        Dim puntoLocalExterno As Point = TreeView1.PointToClient(puntoMouseExterno)
                        Dim nodoDestino As TreeNode = TreeView1.GetNodeAt(puntoLocalExterno)

                        Dim idGrupoDestino As Integer = 0
                        Dim destinoEsGrupo As Boolean = False
                        Dim nombreHojaDestino As String = ""

                        If nodoDestino IsNot Nothing Then
                            ' "\" binds tighter than "+", so this is Y + Height\2. For example,
                            ' Y=40 and Height=18 give 49, and a drop at y=45 counts as the upper
                            ' half.
                            Dim mitadDestino As Integer = nodoDestino.Bounds.Y + nodoDestino.Bounds.Height \ 2
                            soltadoEnLaMitadSuperiorDestino = (puntoLocalExterno.Y < mitadDestino)

                            If nodoDestino.Name = "HOJA" Then
                                ' The target sheet's name is taken from Tag, not from the
                                ' displayed Text.
                                nombreHojaDestino = nodoDestino.Tag.ToString()
                                If nodoDestino.Parent IsNot Nothing AndAlso nodoDestino.Parent.Name.StartsWith("GRUPO_") Then
                                    destinoEsGrupo = True
                                    ' The group id is the parent's Name without the "GRUPO_"
                                    ' prefix, e.g. "GRUPO_3" gives 3. A non-numeric suffix makes
                                    ' Convert throw, and the Catch ends the drop.
                                    idGrupoDestino = Convert.ToInt32(nodoDestino.Parent.Name.Replace("GRUPO_", ""))
                                End If
                            ElseIf nodoDestino.Name.StartsWith("GRUPO_") Then
                                destinoEsGrupo = True
                                idGrupoDestino = Convert.ToInt32(nodoDestino.Name.Replace("GRUPO_", ""))
                                ' An empty sheet name tells the injection routine that the drop
                                ' landed on the group itself. A drop on empty space keeps the
                                ' defaults: no group, id 0, no sheet.
                                nombreHojaDestino = ""
                            End If
                        End If

                        ' BeginInvoke queues the injection on the UI thread, so it runs after this
                        ' handler returns and the drag operation has ended. The lambda captures
                        ' the values computed above.
                        Me.BeginInvoke(Sub()
                                           ProcesarInyeccionDeHojaInterLibros(datosRecibidos, destinoEsGrupo, idGrupoDestino, nombreHojaDestino, soltadoEnLaMitadSuperiorDestino)
                                       End Sub)

                        arrastrandoNodo = False
                        Return
                    End If
                End If
            End If

            ' =====================================================================================
            ' CASO 2 Y 3: SOLTADO INTERNO - EL TRADICIONAL DEL TREEVIEW
            ' =====================================================================================
            Dim colorDestinoFinal As Color = SystemColors.WindowText

            Dim puntoMouse As Point = New Point(e.X, e.Y)
            Dim puntoLocalTree As Point = TreeView1.PointToClient(puntoMouse)
            Dim nodoSoltado As TreeNode = TreeView1.GetNodeAt(puntoLocalTree)
            ' This is Nothing when the data holds only text, e.g. same-workbook text without a
            ' node, and then the next line exits.
            Dim nodoArrastrado As TreeNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)

            If nodoArrastrado Is Nothing Then Exit Sub
            ' For sheet nodes, Tag holds the sheet name used in the configuration rows and
            ' workbook. The reload later reselects this name.
            Dim nombreHojaRecibida As String = nodoArrastrado.Tag.ToString()
            soltadoEnLaMitadSuperiorDestino = False


            ' ----------------------------------------------------------------------------------------------------------
            ' Predecimos si el usuario introdujo un grupo por drag-drop
            ' ----------------------------------------------------------------------------------------------------------
            If nodoArrastrado.Name.StartsWith("GRUPO_") Then
                ' A group drag has no sheet to reselect after the reload.
                nombreHojaRecibida = ""
                If nodoSoltado IsNot Nothing AndAlso nodoSoltado.Name = "HOJA" AndAlso nodoSoltado.Parent IsNot Nothing Then
                    ' A drop on a sheet inside a group is treated as a drop on that sheet's group.
                    nodoSoltado = nodoSoltado.Parent
                End If
                ' AndAlso binds tighter than OrElse, so this reads: another group node, or no node
                ' at all. A drop on itself or on an ungrouped sheet skips the reorder but still
                ' reloads the tree.
                If nodoSoltado IsNot Nothing AndAlso nodoSoltado.Name.StartsWith("GRUPO_") AndAlso nodoSoltado IsNot nodoArrastrado OrElse nodoSoltado Is Nothing Then
                    soltadoEnLaMitadSuperiorDestino = False
                    Dim nombreGrupoDestinoBase As String = ""
                    If nodoSoltado IsNot Nothing Then
                        Dim mitadDestino As Integer = nodoSoltado.Bounds.Y + nodoSoltado.Bounds.Height \ 2
                        ' Upper half means the group row is written before the target group's row,
                        ' otherwise after it.
                        soltadoEnLaMitadSuperiorDestino = (puntoLocalTree.Y < mitadDestino)
                        nombreGrupoDestinoBase = nodoSoltado.Text
                    Else

                        ' An empty destination makes ReordenarFilasDeGruposEnRAM append the group
                        ' row at the end.
                        nombreGrupoDestinoBase = ""
                    End If
                    ReordenarFilasDeGruposEnRAM(nodoArrastrado.Text, nombreGrupoDestinoBase, soltadoEnLaMitadSuperiorDestino)
                    ' RecargarHojasOnClic is False only while the tab sync runs and is restored
                    ' right after it.
                    Funciones.RecargarHojasOnClic = False
                    SincronizarOrdenDePestañasEnExcel("")
                    Funciones.RecargarHojasOnClic = True
                End If

                ' The reload runs 50 ms later on a thread-pool continuation and is marshalled back
                ' with Invoke, because the TreeView may only be touched on the UI thread.
                Task.Delay(50).ContinueWith(New Action(Of Task)(Sub(tarea)
                                                                    Me.Invoke(New MethodInvoker(Sub() CargarHojasEnArbol(nombreHojaRecibida)))
                                                                End Sub))
                Exit Sub
            End If


            If nodoSoltado IsNot Nothing Then
                ' Same midpoint rule as the external case: Y plus half the height.
                Dim mitadDestino As Integer = nodoSoltado.Bounds.Y + nodoSoltado.Bounds.Height \ 2
                If puntoLocalTree.Y < mitadDestino Then
                    soltadoEnLaMitadSuperiorDestino = True
                End If

                ' ----------------------------------------------------------------------------------------------------------
                ' Predecimos si el usuario intercambió dos hojas cualesquiera por DragDrop. Ya no estamos en la sección grupos
                ' ----------------------------------------------------------------------------------------------------------
                If nodoSoltado.Name = "HOJA" AndAlso Not nodoSoltado Is nodoArrastrado Then

                    Dim grupoDestino As TreeNode = nodoSoltado.Parent
                    Dim nombreHojaDestino = nodoSoltado.Tag.ToString()

                    If grupoDestino IsNot Nothing AndAlso grupoDestino.Name.StartsWith("GRUPO_") Then

                        ' MoverHojaDeGrupoEnExcel first removes the sheet from every group and
                        ' then inserts it beside the target sheet, so this works both within one
                        ' group and across groups.
                        Me.MoverHojaDeGrupoEnExcel(nombreHojaRecibida, grupoDestino.Text, nombreHojaDestino, soltadoEnLaMitadSuperiorDestino)

                        If grupoDestino.ForeColor <> Drawing.Color.Empty Then
                            colorDestinoFinal = grupoDestino.ForeColor
                        Else
                            colorDestinoFinal = SystemColors.WindowText
                        End If

                    Else

                        ' An empty group name only removes the sheet from all groups. The physical
                        ' tab is then moved before or after the target tab.
                        Me.MoverHojaDeGrupoEnExcel(nombreHojaRecibida, "", nombreHojaDestino, soltadoEnLaMitadSuperiorDestino)
                        OrdenarPestañasAlSoltarEnHoja(nombreHojaRecibida, nombreHojaDestino, soltadoEnLaMitadSuperiorDestino)

                    End If

                ElseIf nodoSoltado.Name.StartsWith("GRUPO_") Then

                    ' Dropping a sheet onto the group it already belongs to does nothing and
                    ' returns before the sync and reload.
                    If nodoArrastrado.Parent IsNot Nothing AndAlso nodoArrastrado.Parent Is nodoSoltado Then
                        arrastrandoNodo = False
                        Return
                    End If

                    Dim destinoEsElPrimerNodoDelArbol As Boolean = (nodoSoltado.Index = 0 AndAlso nodoSoltado.Parent Is Nothing)

                    ' In the upper half of the first root group, the group's text is passed as the
                    ' reference sheet. With an empty group name, the callee only ungroups the
                    ' sheet.
                    If soltadoEnLaMitadSuperiorDestino AndAlso destinoEsElPrimerNodoDelArbol Then
                        Me.MoverHojaDeGrupoEnExcel(nombreHojaRecibida, "", nodoSoltado.Text, False)
                    Else
                        ' Otherwise the sheet is appended to the end of the target group's list,
                        ' with no reference sheet.
                        Me.MoverHojaDeGrupoEnExcel(nombreHojaRecibida, nodoSoltado.Text, "", False)

                        If nodoSoltado.ForeColor <> Drawing.Color.Empty Then
                            colorDestinoFinal = nodoSoltado.ForeColor
                        Else
                            colorDestinoFinal = SystemColors.WindowText
                        End If
                    End If

                ElseIf nodoSoltado.Parent Is Nothing Then
                    ' A root node that is neither the source's group nor a group, such as an
                    ' ungrouped sheet dropped on itself, leaves the sheet ungrouped.
                    Me.MoverHojaDeGrupoEnExcel(nombreHojaRecibida, "", "", False)
                End If
            Else
                ' Dropping on empty space removes the sheet from every group.
                Me.MoverHojaDeGrupoEnExcel(nombreHojaRecibida, "", "", False)
            End If


            ' =====================================================================================
            ' SINCRONIZACIÓN DE LAS PESTAÑAS UNA VEZ CONSUMADA LA TRANSFERENCIA
            ' =====================================================================================
            Funciones.RecargarHojasOnClic = False
            SincronizarOrdenDePestañasEnExcel("")
            Funciones.RecargarHojasOnClic = True

            ' Rebuilds the tree after the drop and reselects the dragged sheet by name.
            Task.Delay(50).ContinueWith(New Action(Of Task)(Sub(tarea)
                                                                Me.Invoke(New MethodInvoker(Sub() CargarHojasEnArbol(nombreHojaRecibida)))
                                                            End Sub))


        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error en DragDrop unificado seguro: " & ex.Message)
            arrastrandoNodo = False
        End Try
    End Sub

    ''' <summary>
    ''' Reads every configuration row into memory, moves the dragged group's row, then clears the
    ''' sheet and writes all rows back in the new order. Nothing is written if the group is not
    ''' found.
    ''' </summary>
    Private Sub ReordenarFilasDeGruposEnRAM(nombreGrupoArrastrado As String, nombreGrupoDestino As String, insertarAntes As Boolean)
        Try
            ' Sheets() throws if the configuration sheet is missing, and the Catch logs it.
            Dim hojaConfig As EXCEL.Worksheet = CType(libroActual.Sheets(NOMBRE_HOJA_CONFIG), EXCEL.Worksheet)
            ' Last non-empty row of column A, found with End(xlUp) from the sheet's bottom row.
            Dim filaMax As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(EXCEL.XlDirection.xlUp).Row

            libroActual.Application.ScreenUpdating = False
            libroActual.Application.DisplayAlerts = False

            ' 1. Copiamos en memoria todas las filas de grupos (nombre, descripción y hojas)
            Dim filas As New List(Of List(Of Object))
            Dim filaArrastrada As List(Of Object) = Nothing
            ' Estado oculto de cada grupo (columna de control), que se conserva al reescribir
            Dim estadoOcultoPorGrupo As New Dictionary(Of String, Object)

            For r As Integer = 1 To filaMax
                Dim celdasFila As New List(Of Object)
                Dim c As Integer = 1
                ' At least columns 1 and 2 are read even when empty, so an empty description does
                ' not cut off the sheet names. Reading stops at the first empty cell after column
                ' 2.
                While hojaConfig.Cells(r, c).Value IsNot Nothing OrElse c <= 2
                    celdasFila.Add(hojaConfig.Cells(r, c).Value)
                    c += 1
                End While
                filas.Add(celdasFila)
                Dim estadoOculto = hojaConfig.Cells(r, COLUMNA_CONTROL_VISIBILIDAD).Value
                ' The visibility value is keyed by group name, so it can be restored on the
                ' rewritten row. A repeated name overwrites the earlier value.
                If estadoOculto IsNot Nothing Then estadoOcultoPorGrupo(CStr(celdasFila(0))) = estadoOculto

                ' If several rows share the name, the last one read is the one moved.
                If celdasFila.Count > 0 AndAlso CStr(celdasFila(0)) = nombreGrupoArrastrado Then
                    filaArrastrada = celdasFila
                End If
            Next

            ' Exit Sub still runs the Finally, which restores ScreenUpdating and DisplayAlerts.
            If filaArrastrada Is Nothing Then Exit Sub

            ' 2. Movemos la fila del grupo arrastrado a su nueva posición
            filas.Remove(filaArrastrada)

            ' Example: rows [A,B,C], with C dropped on A's lower half. After removal the list is
            ' [A,B], A is at 0, so posicion becomes 1 and the result is [A,C,B]. An unknown
            ' destination leaves -1, which is clamped to 0 (top).
            Dim posicion As Integer = -1
            If String.IsNullOrEmpty(nombreGrupoDestino) Then
                posicion = filas.Count
            Else
                For k As Integer = 0 To filas.Count - 1
                    If CStr(filas(k)(0)) = nombreGrupoDestino Then
                        posicion = k
                        Exit For
                    End If
                Next
                If Not insertarAntes Then posicion += 1
            End If

            If posicion < 0 Then posicion = 0
            If posicion > filas.Count Then posicion = filas.Count
            filas.Insert(posicion, filaArrastrada)

            ' 3. Reescribimos la hoja de configuración con el nuevo orden
            hojaConfig.Cells.ClearContents()

            Dim fila As Integer = 1
            For Each celdas As List(Of Object) In filas
                For col As Integer = 1 To celdas.Count
                    If celdas(col - 1) IsNot Nothing Then
                        ' Every column except the description is written with a leading apostrophe
                        ' so Excel stores it as text, e.g. "001" stays "001". The description is
                        ' written as read.
                        If col <> 2 Then
                            hojaConfig.Cells(fila, col).Value = "'" & celdas(col - 1).ToString()
                        Else
                            hojaConfig.Cells(fila, col).Value = celdas(col - 1)
                        End If
                    End If
                Next
                If estadoOcultoPorGrupo.ContainsKey(CStr(celdas(0))) Then hojaConfig.Cells(fila, COLUMNA_CONTROL_VISIBILIDAD).Value = estadoOcultoPorGrupo(CStr(celdas(0)))
                fila += 1
            Next

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error catastrófico en reordenador RAM: " & ex.Message)
        Finally
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Removes nombreHoja from every group (case-insensitive), then inserts it into
    ''' nombreGrupoDestino if that group exists, then rewrites the whole configuration sheet. An
    ''' empty or unknown group name just ungroups the sheet.
    ''' </summary>
    Private Sub MoverHojaDeGrupoEnExcel(nombreHoja As String, nombreGrupoDestino As String, Optional nombreHojaReferencia As String = "", Optional insertarAntes As Boolean = False)

        If libroActual Is Nothing Then Exit Sub

        Try
            ' Obtenemos o creamos la hoja oculta "___ConfigTree"
            Dim hojaConfig As EXCEL.Worksheet = ObtenerOCrearHojaOculta(libroActual)

            ' 1. CAPTURAR LOS GRUPOS Y LAS DESCRIPCIONES EXISTENTES
            Dim filaMax As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Microsoft.Office.Interop.Excel.XlDirection.xlUp).Row
            ' Maps group name to (description, sheet list). Add throws on a repeated group name,
            ' and the Catch then exits before anything is cleared.
            Dim diccionarioGrupos As New Dictionary(Of String, Tuple(Of String, List(Of String)))
            ' Estado oculto de cada grupo (columna de control), que se conserva al reescribir
            Dim estadoOcultoPorGrupo As New Dictionary(Of String, Object)

            For r As Integer = 1 To filaMax
                Dim nombreGrupo As String = CStr(hojaConfig.Cells(r, 1).Value)
                ' Rows with an empty column A are not captured and so disappear on rewrite.
                If Not String.IsNullOrEmpty(nombreGrupo) Then
                    Dim descGrupo As String = CStr(hojaConfig.Cells(r, 2).Value)
                    If descGrupo Is Nothing Then descGrupo = ""
                    Dim hojasDelGrupo As New List(Of String)

                    ' Capturar las hojas dinámicamente
                    Dim columna As Integer = 3
                    ' Sheet names are read from column 3 up to the first empty cell.
                    While hojaConfig.Cells(r, columna).Value IsNot Nothing
                        Dim nombreHojaEnFila As String = CStr(hojaConfig.Cells(r, columna).Value)
                        ' Dropping the sheet here, in every group, is what makes the move remove
                        ' it from its old group.
                        If nombreHojaEnFila.ToLower() <> nombreHoja.ToLower() Then
                            hojasDelGrupo.Add(nombreHojaEnFila)
                        End If
                        columna += 1
                    End While

                    diccionarioGrupos.Add(nombreGrupo, Tuple.Create(descGrupo, hojasDelGrupo))
                    Dim estadoOculto = hojaConfig.Cells(r, COLUMNA_CONTROL_VISIBILIDAD).Value
                    If estadoOculto IsNot Nothing Then estadoOcultoPorGrupo(nombreGrupo) = estadoOculto
                End If
            Next

            ' 2. INSERCIÓN EN MEMORIA DE LA HOJA EN EL GRUPO DESTINO
            If Not String.IsNullOrEmpty(nombreGrupoDestino) AndAlso diccionarioGrupos.ContainsKey(nombreGrupoDestino) Then
                ' This is the same list held inside the tuple, so inserting into it updates the
                ' dictionary entry.
                Dim listaHojasDest As List(Of String) = diccionarioGrupos(nombreGrupoDestino).Item2

                If Not String.IsNullOrEmpty(nombreHojaReferencia) Then
                    Dim indiceRef As Integer = -1
                    For k As Integer = 0 To listaHojasDest.Count - 1
                        If listaHojasDest(k).ToLower() = nombreHojaReferencia.ToLower() Then
                            indiceRef = k
                            Exit For
                        End If
                    Next

                    ' Example: list [H1,H2,H3], reference H2, insertarAntes False. indiceRef is 1,
                    ' so the sheet goes in at 2, giving [H1,H2,X,H3]. A missing reference appends
                    ' to the end.
                    If indiceRef <> -1 Then
                        If insertarAntes Then
                            listaHojasDest.Insert(indiceRef, nombreHoja)
                        Else
                            listaHojasDest.Insert(indiceRef + 1, nombreHoja)
                        End If
                    Else
                        listaHojasDest.Add(nombreHoja)
                    End If
                Else
                    listaHojasDest.Add(nombreHoja)
                End If
            End If

            ' 3. LIMPIEZA Y REESCRITURA ÍNTEGRA DE LA HOJA DE CONFIGURACIÓN
            Dim rangoLimpieza As Microsoft.Office.Interop.Excel.Range = hojaConfig.Range("A1", hojaConfig.Cells(hojaConfig.Rows.Count, hojaConfig.Columns.Count))
            ' Clears from A1 to the sheet's last cell before the rows are written back in
            ' dictionary order.
            rangoLimpieza.ClearContents()

            Dim fila As Integer = 1
            For Each par In diccionarioGrupos
                Dim nombreGrupoIt As String = par.Key
                Dim descGrupoIt As String = par.Value.Item1
                Dim hojasDelGrupoIt As List(Of String) = par.Value.Item2

                ' Forzamos el prefijo de texto, escribimos el nombre y su descripción
                hojaConfig.Cells(fila, 1).Value = "'" & nombreGrupoIt
                If Not String.IsNullOrEmpty(descGrupoIt) Then
                    hojaConfig.Cells(fila, 2).Value = descGrupoIt
                Else
                    hojaConfig.Cells(fila, 2).Value = Nothing
                End If

                Dim colGrp As Integer = 3
                For Each nombreH As String In hojasDelGrupoIt
                    ' The apostrophe prefix keeps sheet names that look numeric stored as text.
                    hojaConfig.Cells(fila, colGrp).Value = "'" & nombreH
                    colGrp += 1
                Next
                ' Restores the visibility value saved for the group before the clear.
                If estadoOcultoPorGrupo.ContainsKey(nombreGrupoIt) Then hojaConfig.Cells(fila, COLUMNA_CONTROL_VISIBILIDAD).Value = estadoOcultoPorGrupo(nombreGrupoIt)

                fila += 1
            Next

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error crítico en MoverHojaDeGrupoEnExcel con persistencia de descripción: " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Moves the dragged sheet's physical tab directly before or after the target tab. It does
    ''' nothing unless both names match an existing worksheet.
    ''' </summary>
    Private Sub OrdenarPestañasAlSoltarEnHoja(nombreHojaArrastrada As String, nombreHojaDestino As String, insertarAntes As Boolean)
        If libroActual Is Nothing Then Exit Sub
        Try

            libroActual.Application.ScreenUpdating = False

            libroActual.Application.DisplayAlerts = False

            ' Events are turned off so the Move does not raise workbook events. Together with
            ' screen updating and alerts, they are restored in the Finally.
            Globals.ThisAddIn.Application.EnableEvents = False

            If ExisteHojaFisica(nombreHojaArrastrada) AndAlso ExisteHojaFisica(nombreHojaDestino) Then

                Dim hojaMovible As Microsoft.Office.Interop.Excel.Worksheet = CType(libroActual.Sheets(nombreHojaArrastrada), Microsoft.Office.Interop.Excel.Worksheet)
                Dim hojaReferencia As Microsoft.Office.Interop.Excel.Worksheet = CType(libroActual.Sheets(nombreHojaDestino), Microsoft.Office.Interop.Excel.Worksheet)

                If insertarAntes Then

                    hojaMovible.Move(Before:=hojaReferencia)
                Else

                    hojaMovible.Move(After:=hojaReferencia)
                End If
            End If

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error al ordenar pestañas por referencia: " & ex.Message)
        Finally
            If libroActual IsNot Nothing Then
                ' Restoring settings may itself fail, and that failure is swallowed so it does not
                ' hide the original result.
                Try

                    Globals.ThisAddIn.Application.EnableEvents = True

                    libroActual.Application.ScreenUpdating = True

                    libroActual.Application.DisplayAlerts = True
                Catch
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Compares names trimmed and case-insensitively, so "Hoja1 " matches "hoja1". Only Worksheets
    ''' are enumerated, and the result is False when no workbook is set.
    ''' </summary>
    Public Function ExisteHojaFisica(nombreHoja As String) As Boolean
        If libroActual Is Nothing Then Return False

        For Each hojaEnLibro As Microsoft.Office.Interop.Excel.Worksheet In libroActual.Worksheets
            If hojaEnLibro.Name.Trim().Equals(nombreHoja.Trim(), StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Deletes the first cell, in column 3 or later of any row, whose text equals the deleted
    ''' sheet's name (case-insensitive). Only that one occurrence is removed.
    ''' </summary>
    Public Sub PurgarHojaEliminadaDeConfiguracion(nombreHojaBorrada As String)
        If libroActual Is Nothing Then Exit Sub

        Dim hojaConfig As EXCEL.Worksheet = Nothing

        Try

            ' Checking existence first avoids the exception Sheets() throws for a missing name. In
            ' that case hojaConfig stays Nothing and the Finally changes nothing.
            If ExisteHojaFisica(NOMBRE_HOJA_CONFIG) Then

                hojaConfig = CType(libroActual.Sheets(NOMBRE_HOJA_CONFIG), EXCEL.Worksheet)
            Else

                Exit Sub
            End If

            If hojaConfig IsNot Nothing Then
                ' 1. Desactivamos eventos y desprotegemos la hoja
                libroActual.Application.EnableEvents = False
                libroActual.Application.ScreenUpdating = False

                ' The sheet is unprotected with SEC_HOJA_CONFIG so the cell can be deleted. The
                ' Finally protects it again.
                hojaConfig.Unprotect(SEC_HOJA_CONFIG)

                ' ---------------------------------------------------------------------------------------------------------
                ' Búsqueda directa de la hoja borrada por contenido
                ' ---------------------------------------------------------------------------------------------------------

                ' A. Encontramos dinámicamente la última fila física donde anidan las jerarquías de grupos
                Dim filaFinal As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(Microsoft.Office.Interop.Excel.XlDirection.xlUp).Row

                Dim rangoHojaBorrada As EXCEL.Range = Nothing

                ' B. Recorremos verticalmente toda la base de datos de grupos
                For r As Integer = 1 To filaFinal
                    ' Empezamos a checar desde la columna 3 (donde se listan las hojas al lado del grupo)
                    Dim c As Integer = 3
                    ' Each row's sheet list is scanned up to its first empty cell.
                    While hojaConfig.Cells(r, c).Value IsNot Nothing

                        Dim nombreHojaEnFila As String = CStr(hojaConfig.Cells(r, c).Value)

                        If nombreHojaEnFila.ToLower() = nombreHojaBorrada.ToLower() Then
                            ' Capturamos el rango de la celda encontrada
                            rangoHojaBorrada = CType(hojaConfig.Cells(r, c), EXCEL.Range)
                            ' Exit For leaves the outer row loop directly from inside the While.
                            Exit For
                        End If

                        c += 1
                    End While

                    If rangoHojaBorrada IsNot Nothing Then Exit For
                Next

                ' C. Si no se encuentra, no hay nada que eliminar
                If rangoHojaBorrada Is Nothing Then
                    ' Exit Sub inside the Try still runs the Finally, so protection and events are
                    ' restored.
                    Exit Sub
                End If

                ' Shifting left closes the gap, so readers that stop at the first empty cell still
                ' see the remaining sheets. For example, G | desc | A | X | B with X deleted
                ' becomes G | desc | A | B.
                rangoHojaBorrada.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDeleteShiftDirection.xlShiftToLeft)
            End If
        Catch ex As Exception

            System.Diagnostics.Debug.WriteLine("Error en la extirpación por celda: " & ex.Message)
        Finally
            ' Protegemos la hoja y restablecemos el entorno de Excel
            If libroActual IsNot Nothing AndAlso hojaConfig IsNot Nothing Then
                ' UserInterfaceOnly:=True blocks edits from the user interface but lets code
                ' modify the sheet.
                hojaConfig.Protect(SEC_HOJA_CONFIG, UserInterfaceOnly:=True, AllowFormattingCells:=False, AllowSorting:=False)
                libroActual.Application.EnableEvents = True
                libroActual.Application.ScreenUpdating = True
            End If
        End Try
    End Sub


End Class

' Manages the workbook from the side panel's tree: it deletes, renames and colours groups, assigns
' a sheet to a group or takes it out, and renames, deletes or duplicates real worksheets. Group
' membership lives on a registry sheet with one row per group: column 1 holds the group name and
' column 3 onward holds its sheet names, read until the first empty cell. Most actions edit that
' registry and then reload the tree through CargarHojasEnArbol. SincronizarOrdenDePestañasEnExcel
' then moves Excel's tabs into the order that the rows give.
Imports System.Drawing
Imports Excel = Microsoft.Office.Interop.Excel ' Importa las interfaces principales de Excel
Imports System.Threading.Tasks

Partial Public Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    Private Sub ItemEliminarGrupo_Click(sender As Object, e As EventArgs) Handles ItemEliminarGrupo.Click
        ' Nothing here checks the node type, so this handler acts on whatever node is selected and
        ' uses its text as the group name.
        Dim nodoGrupo = TreeView1.SelectedNode
        If nodoGrupo Is Nothing OrElse libroActual Is Nothing Then Return
        
        Dim mensaje As String
        Dim Titulo = "Eliminar grupo"
        Dim icono As MessageBoxIcon
        
        ' The warning icon and wording are used only when the group still has child sheets. The
        ' singular text covers exactly one child, for example "contiene 1 hoja agrupada".
        If nodoGrupo.Nodes.Count > 0 Then
            If nodoGrupo.Nodes.Count = 1 Then
                mensaje = $"El grupo '{nodoGrupo.Text}' contiene {nodoGrupo.Nodes.Count} hoja agrupada." & vbCrLf & vbCrLf & _
                          "¿Está seguro de que desea eliminar el grupo? Las hoja NO se borrará de Excel, pero se sacará del grupo y volverá a la raíz."
            Else
                mensaje = $"El grupo '{nodoGrupo.Text}' contiene {nodoGrupo.Nodes.Count} hojas agrupadas." & vbCrLf & vbCrLf & _
                          "¿Está seguro de que desea eliminar el grupo? Las hojas NO se borrarán de Excel, pero se sacarán del grupo y volverán a la raíz."
            End If
            icono = MessageBoxIcon.Exclamation
        Else
            mensaje = $"¿Está seguro de que desea eliminar el grupo vacío '{nodoGrupo.Text}'?"
            icono = MessageBoxIcon.Question
        End If

        Dim respuesta As DialogResult = MessageBox.Show(mensaje, Titulo, MessageBoxButtons.YesNo, icono)

        If respuesta = DialogResult.Yes Then
            Try
                Dim hojaOculta = ObtenerOCrearHojaOculta(libroActual)
                ' End(xlUp) from the bottom row of column 1 gives the last used row. If the column
                ' is empty, it gives 1, so the loop still runs once.
                Dim ultimaFila As Integer = hojaOculta.Cells(hojaOculta.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row
                Dim nombreGrupo As String = nodoGrupo.Text

                ' Borrar la fila en el registro
                For f As Integer = 1 To ultimaFila
                    ' The match is exact and case-sensitive, and only the first matching row is
                    ' removed. Shifting up keeps the remaining rows contiguous, which the reload
                    ' and the sync both rely on.
                    If CStr(hojaOculta.Cells(f, 1).Value) = nombreGrupo Then
                        Dim rangoFila As Excel.Range = hojaOculta.Rows(f)
                        rangoFila.Delete(Excel.XlDeleteShiftDirection.xlShiftUp) ' elimina shift up
                        Exit For
                    End If
                Next

                ' Recargamos el arbol funciones
                CargarHojasEnArbol("")
                ' The shared flag is lowered only while the tabs are being moved and is raised
                ' again right after.
                Funciones.RecargarHojasOnClic = False
                SincronizarOrdenDePestañasEnExcel()
                Funciones.RecargarHojasOnClic = True

            Catch ex As Exception
                MessageBox.Show("Error al eliminar el grupo: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub ItemRenombrar_Click(sender As Object, e As EventArgs) Handles ItemRenombrar.Click
        Dim nodoGrupo = TreeView1.SelectedNode
        If nodoGrupo Is Nothing OrElse libroActual Is Nothing Then Return

        Dim textoActual As String = nodoGrupo.Text
        ' InputBox returns an empty string on Cancel, and the whitespace check below treats that
        ' as "do nothing".
        Dim nuevoNombre As String = InputBox("Ingrese el nuevo nombre para el grupo seleccionado:", "Renombrar Grupo", textoActual)

        ' Trimming happens before the comparison, so "Ventas " typed over "Ventas" counts as
        ' unchanged and is ignored.
        If Not String.IsNullOrWhiteSpace(nuevoNombre) AndAlso nuevoNombre.Trim() <> textoActual Then
            If ExisteGrupo(nuevoNombre.Trim()) Then
                MsgBox("Existe un grupo con el nombre especificado: " & nuevoNombre.Trim(), Microsoft.VisualBasic.MsgBoxStyle.Information, "MT Sheet Manager")
                Return
            End If

            Try
                ' Actualizar el texto en la hoja oculta
                Dim hojaOculta = ObtenerOCrearHojaOculta(libroActual)
                Dim ultimaFila As Integer = hojaOculta.Cells(hojaOculta.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

                For f As Integer = 1 To ultimaFila
                    ' Only the first row whose column 1 equals the old name exactly is rewritten.
                    ' The tree node is renamed afterward, so a failed registry write leaves the
                    ' node unchanged.
                    If CStr(hojaOculta.Cells(f, 1).Value) = textoActual Then
                        ' The leading apostrophe makes Excel store the value as text, so a name
                        ' such as "2024" or "1/2" is not turned into a number or date.
                        hojaOculta.Cells(f, 1).Value = "'" & nuevoNombre.Trim()
                        Exit For
                    End If
                Next

                ' Actualizar el texto en el árbol
                nodoGrupo.Text = nuevoNombre.Trim()

            Catch ex As Exception
                MessageBox.Show("Error al renombrar el grupo: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub


    Private Sub ItemSacarDeCarpeta_Click(sender As Object, e As EventArgs) Handles ItemSacarDeCarpeta.Click
        Dim nodoHoja = TreeView1.SelectedNode
        If nodoHoja Is Nothing OrElse libroActual Is Nothing Then Return
        Try
            ' The node's Tag holds the sheet name, so this throws if Tag is empty. The Catch shows
            ' that error.
            Dim nombreHoja = nodoHoja.Tag.ToString()
            ' Quitar el grupo usando la misma logica que si se "asigna" a un grupo vacio
            AsignarHojaAGrupoEnExcel(nombreHoja, "")
        Catch ex As Exception
            MessageBox.Show("Error al sacar la hoja del grupo: " & ex.Message, "Error")
        End Try
    End Sub

    Private Sub ItemAsignarHojaAGrupo_Click(sender As Object, e As EventArgs) Handles ItemAsignarHojaAGrupo.Click
        Dim nodoHoja = TreeView1.SelectedNode
        ' Node.Name doubles as a type marker: "HOJA" for sheet nodes and a "GRUPO_" prefix for
        ' group nodes.
        If nodoHoja Is Nothing OrElse nodoHoja.Name <> "HOJA" Then
            MessageBox.Show("Por favor, seleccione una HOJA en el árbol primero.", "Atención")
            Return
        End If

        ' 1. Obtener lista de grupos actuales
        Dim listaGrupos As New List(Of String)()
        ' Groups are read only from the children of the first root node, so the list follows the
        ' tree as it is now rather than the registry.
        For Each nodoGrupo As TreeNode In TreeView1.Nodes(0).Nodes
            If nodoGrupo.Name.StartsWith("GRUPO_") Then
                listaGrupos.Add(nodoGrupo.Text)
            End If
        Next

        If listaGrupos.Count = 0 Then
            MessageBox.Show("No hay grupos creados todavía. Cree un grupo primero.", "Atención")
            Return
        End If

        ' 2. Mostrar InputBox con Combo
        Dim grupoSeleccionado As String = ""

        Using f As New FrmSeleccionarGrupo()
            ' The saved default comes from user settings. When it is empty, the first group in
            ' tree order is preselected.
            Dim nombreOptDef = My.Settings.DlgSeleccionarGrupoOptDef
            If nombreOptDef = "" Then
                nombreOptDef = listaGrupos(0)
            End If
            f.CargarGrupos(listaGrupos, nombreOptDef)
            f.Text = "Asignar '" & nodoHoja.Text & "' a un grupo"
            ' Any result other than OK cancels. Leaving the Using block then disposes the form.
            If f.ShowDialog() = DialogResult.OK Then
                grupoSeleccionado = f.GrupoSeleccionado
            Else
                Return
            End If

        End Using

        ' 4. Chequear y ejecutar
        If listaGrupos.Contains(grupoSeleccionado) Then
            AsignarHojaAGrupoEnExcel(nodoHoja.Tag.ToString(), grupoSeleccionado)
        ElseIf Not String.IsNullOrEmpty(grupoSeleccionado) Then
            MessageBox.Show("El grupo ingresado no existe.", "Error")
        End If
    End Sub

    Private Sub RenombrarHoja()
        Dim nodoHoja = TreeView1.SelectedNode

        ' El nodo debe ser una hoja y el libro de trabajo debe estar disponible.
        If nodoHoja Is Nothing OrElse nodoHoja.Name <> "HOJA" OrElse libroActual Is Nothing Then
            Return
        End If

        ' Tag, not Text, holds the real sheet name, because the node text may differ from it.
        Dim nombreActual As String = nodoHoja.Tag.ToString()
        Dim nuevoNombre As String = InputBox("Ingrese el nuevo nombre para la hoja de Excel:", "Renombrar Hoja", nombreActual)

        ' Validar entrada.
        If String.IsNullOrWhiteSpace(nuevoNombre) OrElse nuevoNombre.Trim() = nombreActual Then
            Return
        End If

        nuevoNombre = nuevoNombre.Trim()

        ' Reglas de Excel para nombres de hojas.
        If nuevoNombre.Length > 31 Then
            MessageBox.Show("El nombre de la hoja no puede superar los 31 caracteres.", "Error de Excel", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' La comprobación de caracteres prohibidos, la manejará Excel
        ' Validamos solo si la hoja ya existe.
        If ExisteHojaFisica(nuevoNombre) Then
            MessageBox.Show("El nombre de la hoja ya existe, elija un nuevo nombre.", "La hoja ya existe", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' Renombrar la hoja de cálculo física en Excel.
        Try
        ' The sheet is renamed before the registry is edited. If Excel rejects the name, the
        ' exception skips the registry update, which stays consistent.
        Dim hojaFisica = DirectCast(libroActual.Sheets(nombreActual), Excel.Worksheet)
        hojaFisica.Name = nuevoNombre

        ' Actualizar el nombre de la hoja en la hoja oculta de registro.
        Dim hojaOculta = ObtenerOCrearHojaOculta(libroActual)
        Dim ultimaFila As Integer = hojaOculta.Cells(hojaOculta.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

        ' Every row is scanned from column 3 until a blank cell. The match ignores case because
        ' Excel sheet names are case-insensitive.
        For f As Integer = 1 To ultimaFila
            Dim C As Integer = 3
            Dim celda As Excel.Range = hojaOculta.Cells(f, C)
            Do While celda.Value IsNot Nothing
                If CStr(celda.Value).ToLower() = nombreActual.ToLower() Then
                    celda.Value = "'" & nuevoNombre
                    ' In VB, Exit For leaves the enclosing For even from inside the Do loop, so
                    ' the search stops at the first match across all rows.
                    Exit For
                End If
                C += 1
                celda = hojaOculta.Cells(f, C)
            Loop
        Next

        ' Recargar el árbol para reflejar el cambio (esto ordena todo).
        CargarHojasEnArbol(nuevoNombre)

        Catch ex As Exception
            MessageBox.Show("No se pudo renombrar la hoja. Asegúrese de que el nombre no contenga caracteres prohibidos (\, /, ?, *, [, ]) y que no exista otra hoja con el mismo nombre." & vbCrLf & vbCrLf & "Error: " & ex.Message, "Error de Excel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Método de evento para el menú (Renombrar)
    Private Sub ItemRenombrarHoja_Click(sender As Object, e As EventArgs) Handles ItemRenombrarHoja.Click
        RenombrarHoja()
    End Sub

    ' Método de evento para el menú (Renombrar Hoja Suelta)
    Private Sub ItemRenombrarHojaSuelta_Click(sender As Object, e As EventArgs) Handles ItemRenombrarHojaSuelta.Click
        RenombrarHoja()
    End Sub

    Private Sub EliminarHojaDeLibro()
        Dim nodoHoja = TreeView1.SelectedNode

        ' El nodo debe ser una hoja y el libro de trabajo debe estar disponible.
        If nodoHoja Is Nothing OrElse nodoHoja.Name <> "HOJA" OrElse libroActual Is Nothing Then
            Return
        End If

        Dim nombreHoja As String = nodoHoja.Tag.ToString()

        ' Contar las hojas visibles del libro.
        Dim hojasVisibles As Integer = 0
        Dim respuesta As DialogResult
        For Each ws As Excel.Worksheet In libroActual.Worksheets
            If ws.Visible = Excel.XlSheetVisibility.xlSheetVisible Then hojasVisibles += 1
        Next

        If Not (hojasVisibles > 1) Then
            MessageBox.Show("No se puede eliminar la hoja porque un libro de Excel debe contener al menos una hoja de cálculo visible.", "Error de Excel", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        respuesta = MessageBox.Show("¿Está completamente seguro de que desea eliminar la hoja '" & nombreHoja & "'?" & vbCrLf & "Esta acción borrará todos sus datos permanentemente y no se puede deshacer.", "Confirmar eliminación de hoja", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        If respuesta <> DialogResult.Yes Then Return

        Try
            ' Turning alerts off suppresses Excel's own delete confirmation, since the user
            ' already confirmed above. The Finally block always turns them back on.
            libroActual.Application.DisplayAlerts = False
            Dim hojaFisica = DirectCast(libroActual.Sheets(nombreHoja), Excel.Worksheet)
            hojaFisica.Delete()
        Catch ex As Exception
            MessageBox.Show("No se pudo eliminar la hoja seleccionada. Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If libroActual IsNot Nothing Then libroActual.Application.DisplayAlerts = True
        End Try
    End Sub

    ' Método de evento para el menú (Eliminar Hoja)
    Private Sub ItemEliminarHoja_Click(sender As Object, e As EventArgs) Handles ItemEliminarHoja.Click
        EliminarHojaDeLibro()
    End Sub

    ' Método de evento para el menú (Eliminar Hoja Suelta)
    Private Sub ItemEliminarHojaSuelta_Click(sender As Object, e As EventArgs) Handles ItemEliminarHojaSuelta.Click
        EliminarHojaDeLibro()
    End Sub

    Private Sub DuplicarHoja()
        Dim nodoHoja = TreeView1.SelectedNode

        ' El nodo debe ser una hoja y el libro de trabajo debe estar disponible.
        If nodoHoja Is Nothing OrElse nodoHoja.Name <> "HOJA" OrElse libroActual Is Nothing Then
            Return
        End If

        Dim nombreOriginal As String = nodoHoja.Tag.ToString()

        Try
            ' Screen updating and alerts are turned off for the copy and the tab reordering. The
            ' Finally block restores both even when a step throws.
            libroActual.Application.ScreenUpdating = False
            libroActual.Application.DisplayAlerts = False

            ' Copiar la hoja justo detrás de la original.
            Dim hojaOriginal = DirectCast(libroActual.Sheets(nombreOriginal), Excel.Worksheet)
            ' Copying with After places the copy right behind the original, so the name Excel gave
            ' it, such as "Hoja1 (2)", is read from the next position. The copy of a hidden sheet
            ' does not become the active sheet.
            hojaOriginal.Copy(After:=hojaOriginal)
            ' This reads the copy back by position, because Copy does not return the new sheet.
            Dim hojaNueva = DirectCast(libroActual.Sheets(hojaOriginal.Index + 1), Excel.Worksheet)
            Dim nombreNuevo As String = hojaNueva.Name

            ' Si la hoja original está en un grupo, la copia se registra en el mismo grupo.
            Dim nombreGrupo As String = ""
            ' A sheet node whose parent is a group node belongs to that group. Loose sheets skip
            ' the registry edit, and the sync later appends the copy as an unregistered sheet.
            If nodoHoja.Parent IsNot Nothing AndAlso nodoHoja.Parent.Name.StartsWith("GRUPO_") Then nombreGrupo = nodoHoja.Parent.Text

            If Not String.IsNullOrEmpty(nombreGrupo) Then
                Dim hojaOculta = ObtenerOCrearHojaOculta(libroActual)
                Dim ultimaFila As Integer = hojaOculta.Cells(hojaOculta.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

                For f As Integer = 1 To ultimaFila
                    If CStr(hojaOculta.Cells(f, 1).Value) = nombreGrupo Then
                        ' Leer las hojas registradas en el grupo.
                        Dim hojasDelGrupo As New List(Of String)()
                        Dim C As Integer = 3
                        ' Collects the group's current sheet list from column 3 up to the first
                        ' blank cell.
                        Do While hojaOculta.Cells(f, C).Value IsNot Nothing
                            hojasDelGrupo.Add(CStr(hojaOculta.Cells(f, C).Value))
                            C += 1
                        Loop

                        ' Insertar la copia detrás de la original.
                        Dim indiceOriginal As Integer = -1
                        ' Worked case: the row holds A, B, C, and "b" is duplicated as "B (2)".
                        ' The match ignores case and finds index 1, so the copy is inserted at 2,
                        ' giving A, B, B (2), C. If no entry matches, the copy is added at the
                        ' end.
                        For i As Integer = 0 To hojasDelGrupo.Count - 1
                            If hojasDelGrupo(i).ToLower() = nombreOriginal.ToLower() Then
                                indiceOriginal = i
                                Exit For
                            End If
                        Next
                        If indiceOriginal <> -1 Then
                            hojasDelGrupo.Insert(indiceOriginal + 1, nombreNuevo)
                        Else
                            hojasDelGrupo.Add(nombreNuevo)
                        End If

                        ' Reescribir la fila del grupo.
                        Dim ultimaColumna As Integer = hojaOculta.Cells(f, hojaOculta.Columns.Count).End(Excel.XlDirection.xlToLeft).Column
                        If ultimaColumna < 3 Then ultimaColumna = 3
                        Dim rangoHojas As Excel.Range = hojaOculta.Range(hojaOculta.Cells(f, 3), hojaOculta.Cells(f, ultimaColumna))
                        rangoHojas.ClearContents()

                        Dim columna As Integer = 3
                        For Each nombre As String In hojasDelGrupo
                            ' Each name is written back as text with the apostrophe prefix,
                            ' starting again at column 3.
                            hojaOculta.Cells(f, columna).Value = "'" & nombre
                            columna += 1
                        Next
                        Exit For
                    End If
                Next
            End If

            Funciones.RecargarHojasOnClic = False
            SincronizarOrdenDePestañasEnExcel()
            Funciones.RecargarHojasOnClic = True

            ' Recargar el árbol seleccionando la copia.
            Task.Delay(50).ContinueWith(Sub(t) Me.Invoke(New MethodInvoker(Sub() CargarHojasEnArbol(nombreNuevo))))

        Catch ex As Exception
            MessageBox.Show("No se pudo duplicar la hoja de forma ordenada. Error: " & ex.Message, "Error de VSTO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
        End Try
    End Sub

    ' Método de evento para el menú (Duplicar Hoja)
    Private Sub ItemDuplicarHoja_Click(sender As Object, e As EventArgs) Handles ItemDuplicarHoja.Click
        DuplicarHoja()
    End Sub

    ' Método de evento para el menú (Duplicar Hoja Suelta)
    Private Sub ItemDuplicarHojaSuelta_Click(sender As Object, e As EventArgs) Handles ItemDuplicarHojaSuelta.Click
        DuplicarHoja()
    End Sub


    ''' <summary>
    ''' The order is built from registry rows top to bottom, then from any unregistered worksheets
    ''' in workbook order. Each sheet is then moved to the end in turn. Example: rows give Ventas,
    ''' Costos and the workbook also has Resumen, so the final tabs end Ventas, Costos, Resumen. The
    ''' registry sheet and any ignored sheet are never moved, so they end up in front of all moved
    ''' sheets.
    ''' </summary>
    Public Sub SincronizarOrdenDePestañasEnExcel(Optional nombreHojaIgnorarAlOrdenar As String = "")
        If libroActual Is Nothing Then Return

        Try
            libroActual.Application.ScreenUpdating = False
            libroActual.Application.DisplayAlerts = False

            Dim ordenGlobal = New List(Of String)()
            Dim hojaOculta As Excel.Worksheet = Nothing

            ' Without a registry sheet, the order is simply the current worksheets, so the moves
            ' keep their relative order.
            If ExisteHojaFisica(NOMBRE_HOJA_CONFIG) Then
                hojaOculta = DirectCast(libroActual.Sheets(NOMBRE_HOJA_CONFIG), Excel.Worksheet)
                Dim ultimaFila As Integer = hojaOculta.Cells(hojaOculta.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

                For f As Integer = 1 To ultimaFila
                    Dim C As Integer = 3
                    Do While hojaOculta.Cells(f, C).Value IsNot Nothing
                        Dim nombreHoja As String = hojaOculta.Cells(f, C).Value
                        If String.IsNullOrEmpty(nombreHojaIgnorarAlOrdenar) OrElse nombreHoja.ToLower() <> nombreHojaIgnorarAlOrdenar.ToLower() Then
                            ' Names are lowered and de-duplicated, so a sheet listed in two rows
                            ' takes the position of its first row.
                            If Not ordenGlobal.Contains(nombreHoja.ToLower()) Then ordenGlobal.Add(nombreHoja.ToLower())   'Con ToLower() para que haga bien la comparación
                        End If
                        C += 1
                    Loop
                Next
            End If

            ' Agregar hojas no registradas
            For Each ws As Excel.Worksheet In libroActual.Worksheets
                ' The registry sheet itself is never added to the order.
                If ws.Name <> NOMBRE_HOJA_CONFIG AndAlso Not ordenGlobal.Contains(ws.Name.ToLower()) Then
                    If String.IsNullOrEmpty(nombreHojaIgnorarAlOrdenar) OrElse ws.Name.ToLower() <> nombreHojaIgnorarAlOrdenar.ToLower() Then
                        ordenGlobal.Add(ws.Name.ToLower())  'Con ToLower() para que haga bien la comparación
                    End If
                End If
            Next

            ' With zero or one name there is nothing to reorder, so no sheet is moved.
            If ordenGlobal.Count > 1 Then
                ' Mover las hojas en Excel
                For Each nombreHoja As String In ordenGlobal
                    For Each ws As Excel.Worksheet In libroActual.Worksheets
                        'Nos aseguramos de comparar pasando a minúsculas uno de los valores
                        If ws.Name.ToLower() = nombreHoja Then
                            ' Moving each sheet after the current last sheet, one by one in list
                            ' order, leaves them as a contiguous tail in exactly that order.
                            ws.Move(After:=libroActual.Sheets(libroActual.Sheets.Count))
                            Exit For
                        End If
                    Next
                Next
            End If

        Catch ex As Exception
            ' Failures are only written to the debug output, so callers never see an exception
            ' from this method.
            System.Diagnostics.Debug.WriteLine("Error al sincronizar pestañas de forma limpia: " & ex.Message)
        Finally
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
        End Try
    End Sub

    Private Sub ItemEstablecerColor_Click(sender As Object, e As EventArgs) Handles ItemEstablecerColor.Click
        Dim nodoGrupo = TreeView1.SelectedNode
        If nodoGrupo Is Nothing OrElse libroActual Is Nothing Then Return

        If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim colorSeleccionado As Drawing.Color = ColorDialog1.Color

            Try
                ' Excel's Tab.Color takes an OLE colour, which stores the channels as
                ' blue-green-red. Pure red (255,0,0) becomes 255, for example.
                Dim oleColor As Integer = ColorTranslator.ToOle(colorSeleccionado)
                libroActual.Application.ScreenUpdating = False

                For Each nodoSubHoja As TreeNode In nodoGrupo.Nodes
                    ' Only direct children that are sheet nodes and still exist as worksheets are
                    ' coloured. Missing sheets are skipped silently.
                    If nodoSubHoja.Name = "HOJA" AndAlso ExisteHojaFisica(nodoSubHoja.Tag.ToString()) Then
                        Dim hojaFisica = DirectCast(libroActual.Sheets(nodoSubHoja.Tag.ToString()), Microsoft.Office.Interop.Excel.Worksheet)
                        hojaFisica.Tab.Color = oleColor
                    End If
                Next

                ' The node colour changes only after every tab has been set. If any tab fails, the
                ' node keeps its old colour.
                nodoGrupo.ForeColor = colorSeleccionado
            Catch ex As Exception
                MessageBox.Show("Error al establecer el color en Excel: " & ex.Message, "Error")
            Finally
                libroActual.Application.ScreenUpdating = True
            End Try
        End If
    End Sub

    Private Sub ItemQuitarColor_Click(sender As Object, e As EventArgs) Handles ItemQuitarColor.Click
        Dim nodoGrupo = TreeView1.SelectedNode
        If nodoGrupo Is Nothing OrElse libroActual Is Nothing Then Return

        Try
            libroActual.Application.ScreenUpdating = False

            For Each nodoSubHoja As TreeNode In nodoGrupo.Nodes
                If nodoSubHoja.Name = "HOJA" AndAlso ExisteHojaFisica(nodoSubHoja.Tag.ToString()) Then
                    Dim hojaFisica = DirectCast(libroActual.Sheets(nodoSubHoja.Tag.ToString()), Microsoft.Office.Interop.Excel.Worksheet)
                    ' In Excel's object model, assigning False to Tab.Color removes the tab
                    ' colour.
                    hojaFisica.Tab.Color = False
                End If
            Next

            ' Visual: Quitar color en el ícono del árbol
            nodoGrupo.ForeColor = Color.Empty
        Catch ex As Exception
            MessageBox.Show("Error al quitar el color en Excel: " & ex.Message, "Error")
        Finally
            libroActual.Application.ScreenUpdating = True
        End Try
    End Sub

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Each selection change, including one made in code, refreshes the description label for
        ' the newly selected node.
        ActualizarEtiquetaDescripcion(e.Node)
    End Sub

End Class

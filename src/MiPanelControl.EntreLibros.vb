' Lets a tree panel copy worksheets between workbooks open in the same Excel instance and
' bulk-import sheets from a file into libroActual. Copy stores a "workbookName|sheetName" string
' in a shared field. Paste, import and keyboard shortcuts all route into
' ProcesarInyeccionDeHojaInterLibros, which finds the source workbook, copies the sheet next to an
' anchor or at the end, gives it a unique name, can write it into a group row of the config sheet,
' and then resyncs tab order and reloads the tree. During each copy, RecargarHojasOnClic,
' ScreenUpdating and DisplayAlerts are switched off, and a Finally block turns them back on.
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Target workbook for every copy and import; while it is Nothing, both routines return without
    ''' doing anything.
    ''' </summary>
    Public libroActual As Excel.Workbook
    ''' <summary>
    ''' Shared, so a sheet copied in one panel instance can be pasted from any other; only
    ''' ItemCopiarHoja_Click sets it, and it is never cleared.
    ''' </summary>
    Public Shared PortapapelesMTSM As String


    ''' <summary>
    ''' Copies one sheet into libroActual. datosOrigen is "workbookName|sheetName".
    ''' hojaReferencia picks the position; if it is empty or no longer exists, the copy goes
    ''' after the last sheet. If caerEnGrupo is set and filaGrupoDestino &gt; 0, the name is
    ''' also written into that group's row of ___ConfigTree. Returns whether the sheet was copied.
    ''' </summary>
    Private Function ProcesarInyeccionDeHojaInterLibros(datosOrigen As String, caerEnGrupo As Boolean, filaGrupoDestino As Integer, hojaReferencia As String, insertarAntes As Boolean) As Boolean
        ' Returns before any Application state is changed.
        If libroActual Is Nothing OrElse String.IsNullOrEmpty(datosOrigen) Then Return False

        Try
            ' Input without a "|" makes partes(1) throw; the Catch below only logs it and
            ' nothing is copied. Only the first "|" splits, since a sheet name may hold one.
            Dim partes = datosOrigen.Split(New Char() {"|"c}, 2)
            Dim nombreLibroOrigen = partes(0)
            Dim nombreHojaOrigen = partes(1)

            Dim app = libroActual.Application
            Dim libroOrigen As Excel.Workbook = Nothing

            ' The name match ignores case and the first match wins.
            For Each wb As Excel.Workbook In app.Workbooks
                If wb.Name.ToLower() = nombreLibroOrigen.ToLower() Then
                    libroOrigen = wb
                    Exit For
                End If
            Next

            ' The Finally below still runs on this early return, so ScreenUpdating and
            ' DisplayAlerts are set to True even though they were never turned off.
            If libroOrigen Is Nothing Then Return False

            app.ScreenUpdating = False
            app.DisplayAlerts = False
            RecargarHojasOnClic = False

            ' Sheets(name) throws when the sheet is missing; the Catch turns that into a False
            ' result.
            Dim hojaFuente As Excel.Worksheet = libroOrigen.Sheets(nombreHojaOrigen)
            Dim nombreFinal As String = nombreHojaOrigen
            Dim contador As Integer = 1
            ' Numbering always builds on the original name: if "Ventas" and "Ventas (1)" exist,
            ' the loop tries "Ventas (1)", then settles on "Ventas (2)".
            While ExisteHojaFisica(nombreFinal)
                nombreFinal = nombreHojaOrigen & " (" & contador & ")"
                contador += 1
            End While

            Dim hojaAncla As Excel.Worksheet = Nothing
            ' A reference that is empty or no longer exists leaves hojaAncla as Nothing, so the
            ' copy is appended after the last sheet.
            If Not String.IsNullOrEmpty(hojaReferencia) AndAlso ExisteHojaFisica(hojaReferencia) Then
                hojaAncla = libroActual.Sheets(hojaReferencia)
            End If

            ' The copy is taken by its position next to the anchor: a copy of a hidden sheet is
            ' not activated by Excel.
            Dim hojaCopia As Excel.Worksheet
            If hojaAncla IsNot Nothing Then
                If insertarAntes Then
                    hojaFuente.Copy(Before:=hojaAncla)
                    ' Inserting before the anchor pushes the anchor one place right, so the copy
                    ' sits at its new Index minus 1; for an anchor at 4, the copy lands at 4 and
                    ' the anchor moves to 5.
                    hojaCopia = libroActual.Sheets(hojaAncla.Index - 1)
                Else
                    hojaFuente.Copy(After:=hojaAncla)
                    ' Inserting after the anchor leaves the anchor's index unchanged, so the copy
                    ' is at Index plus 1.
                    hojaCopia = libroActual.Sheets(hojaAncla.Index + 1)
                End If
            Else
                hojaFuente.Copy(After:=libroActual.Sheets(libroActual.Sheets.Count))
                hojaCopia = libroActual.Sheets(libroActual.Sheets.Count)
            End If

            ' Applies the unique name computed above; it was checked against libroActual before
            ' the copy existed.
            hojaCopia.Name = nombreFinal
            ' Forces the copy to be visible even when the source sheet was hidden.
            hojaCopia.Visible = Excel.XlSheetVisibility.xlSheetVisible

            If caerEnGrupo AndAlso filaGrupoDestino > 0 Then
                Dim wsCfg As Excel.Worksheet = libroActual.Sheets(NOMBRE_HOJA_CONFIG)
                Dim visibilidadOriginal = wsCfg.Visible
                ' The sheet's visibility is saved here and restored once the row has been
                ' rewritten.
                wsCfg.Visible = Excel.XlSheetVisibility.xlSheetHidden

                Dim hijos As New List(Of String)
                ' Group children start in column 3, and reading stops at the first empty cell, so
                ' any names after a gap are not in the list.
                Dim i As Integer = 3
                While wsCfg.Cells(filaGrupoDestino, i).Value IsNot Nothing
                    hijos.Add(CStr(wsCfg.Cells(filaGrupoDestino, i).Value))
                    i += 1
                End While

                ' The default is to append. Every caller in this class passes "" as the reference,
                ' so new names always go at the end of the group.
                Dim idxIns As Integer = hijos.Count

                If Not String.IsNullOrEmpty(hojaReferencia) Then
                    ' If the reference is not a child of this group, idxRef is -1 and the name is
                    ' still appended.
                    Dim idxRef = hijos.FindIndex(Function(s) s.ToLower() = hojaReferencia.ToLower())
                    If idxRef >= 0 Then
                        If insertarAntes Then
                            idxIns = idxRef
                        Else
                            idxIns = idxRef + 1
                        End If
                    End If
                End If

                ' Clamps the index so List.Insert cannot throw.
                If idxIns < 0 Then idxIns = 0
                If idxIns > hijos.Count Then idxIns = hijos.Count
                hijos.Insert(idxIns, nombreFinal)

                ' Searching left from the sheet's last column finds the true last filled cell, so
                ' the clear also removes names that sit past a gap the read loop stopped at.
                Dim ultimaColumna As Integer = wsCfg.Cells(filaGrupoDestino, wsCfg.Columns.Count).End(Excel.XlDirection.xlToLeft).Column
                ' If only columns 1 and 2 are filled, or the row is empty, there is nothing to
                ' clear.
                If ultimaColumna >= 3 Then
                    wsCfg.Range(wsCfg.Cells(filaGrupoDestino, 3), wsCfg.Cells(filaGrupoDestino, ultimaColumna)).ClearContents()
                End If
                Dim columna As Integer = 3
                For Each nombreHijo As String In hijos
                    ' The leading apostrophe makes Excel store the name as text, so a name such as
                    ' "001" is not turned into a number.
                    wsCfg.Cells(filaGrupoDestino, columna).Value = "'" & nombreHijo
                    columna += 1
                Next
                wsCfg.Visible = visibilidadOriginal
            End If

            ' The flag is turned back on before the tab resync and the tree reload; the reload
            ' receives the new sheet's name.
            RecargarHojasOnClic = True
            SincronizarOrdenDePestañasEnExcel("")
            CargarHojasEnArbol(nombreFinal)

            libroActual.Activate()
            hojaCopia.Activate()
            ' libroOrigen cannot be Nothing here because of the check above, so this switch to the
            ' source workbook and back always runs.
            If libroOrigen IsNot Nothing Then
                libroOrigen.Activate()
                Application.DoEvents()
                libroActual.Activate()
                hojaCopia.Activate()
            End If
            Return True
        Catch ex As Exception
            ' Any failure, including a datosOrigen with no "|", ends up here and returns False
            ' without telling the user.
            Debug.WriteLine("Error en motor unificado posicional: " & ex.Message)
            Return False
        Finally
            If libroActual IsNot Nothing Then
                libroActual.Application.ScreenUpdating = True
                libroActual.Application.DisplayAlerts = True
            End If
            RecargarHojasOnClic = True
        End Try
    End Function

    ''' <summary>
    ''' Only a node named "HOJA" is copied; for any other selection the clipboard keeps its previous
    ''' value.
    ''' </summary>
    Private Sub ItemCopiarHoja_Click(sender As Object, e As EventArgs) Handles ItemCopiarHoja.Click, ItemCopiarHojaSuelta.Click
        If Me.TreeView1.SelectedNode IsNot Nothing AndAlso Me.TreeView1.SelectedNode.Name = "HOJA" Then
            ' Guardando de forma segura y blindada los puntos cardinales.
            PortapapelesMTSM = libroActual.Name & "|" & Me.TreeView1.SelectedNode.Text
        End If
    End Sub
    Private Sub ItemPegarEnCarpeta_Click(sender As Object, e As EventArgs) Handles ItemPegarEnCarpeta.Click
        If Me.TreeView1.SelectedNode IsNot Nothing AndAlso Me.TreeView1.SelectedNode.Name.StartsWith("GRUPO_") Then
            If String.IsNullOrEmpty(PortapapelesMTSM) Then Exit Sub

            Dim nodoGrupo = Me.TreeView1.SelectedNode
            ' The group node's Name carries the config row, e.g. "GRUPO_7" gives row 7; a
            ' non-numeric suffix makes Convert.ToInt32 throw, and nothing here catches it.
            Dim filaGrupo = Convert.ToInt32(nodoGrupo.Name.Replace("GRUPO_", ""))

            ' Inyección directa a la carpeta
            ProcesarInyeccionDeHojaInterLibros(PortapapelesMTSM, True, filaGrupo, "", False)
        End If
    End Sub
    Private Sub ItemPegarEnRaiz_Click(sender As Object, e As EventArgs) Handles ItemPegarEnRaiz.Click
        If String.IsNullOrEmpty(PortapapelesMTSM) Then Exit Sub
        ' A root paste touches no group row and appends the sheet after the last sheet.
        ProcesarInyeccionDeHojaInterLibros(PortapapelesMTSM, False, 0, "", False)
    End Sub

    ' Nuevo motor de selección múltiple y mudanza posicional de bulto
    Public Sub EjecutarImportacionMasiva()
        ' Both import menu items run this method; whether the sheets go into a group depends only
        ' on the node selected when it starts.
        If libroActual Is Nothing Then Exit Sub
        Dim nodoSeleccionado = Me.TreeView1.SelectedNode
        Dim app = libroActual.Application
        Dim libroTemp As Excel.Workbook = Nothing

        Using dialog As New OpenFileDialog() With {
            .Title = "Seleccione el libro de Excel para importar hojas",
            .Filter = "Archivos de Excel (*.xlsx; *.xlsm; *.xls)|*.xlsx;*.xlsm;*.xls",
            .Multiselect = False
        }

            If dialog.ShowDialog() <> DialogResult.OK Then Exit Sub

            Try
                app.ScreenUpdating = False
                app.DisplayAlerts = False
                RecargarHojasOnClic = False

                ' The file is opened read-only with its window hidden, and it is closed without
                ' saving on every path out of this method.
                libroTemp = app.Workbooks.Open(dialog.FileName, ReadOnly:=True)
                libroTemp.Windows(1).Visible = False

                Dim listaHojas As New List(Of String)
                For Each ws As Excel.Worksheet In libroTemp.Worksheets
                    ' The config sheet is never offered for import.
                    If ws.Name <> NOMBRE_HOJA_CONFIG Then listaHojas.Add(ws.Name)
                Next
                ' Screen updating is back on while the options form is open; it is turned off
                ' again before the copies start.
                app.ScreenUpdating = True

                Dim hojasSeleccionadas As New List(Of String)
                Using frm As New FrmImportarOpciones()
                    frm.LstHojasImportar.Items.Clear()
                    frm.LstHojasImportar.SelectionMode = SelectionMode.MultiSimple ' Fuerza absoluta para evitar errores de arranque
                    For Each h In listaHojas
                        frm.LstHojasImportar.Items.Add(h)
                    Next
                    If frm.ShowDialog() = DialogResult.OK Then
                        For Each it In frm.LstHojasImportar.SelectedItems
                            hojasSeleccionadas.Add(it.ToString())
                        Next
                    Else
                        ' Exit Sub inside the Try still runs the Finally, which restores the
                        ' application flags.
                        libroTemp.Close(SaveChanges:=False)
                        Exit Sub
                    End If
                End Using

                If hojasSeleccionadas.Count = 0 Then
                    libroTemp.Close(SaveChanges:=False) : Exit Sub
                End If

                app.ScreenUpdating = False
                Dim caerEnGrupo As Boolean = False
                Dim filaGrupoDestino As Integer = 0

                ' Any node other than a GRUPO_ node, or no selection, sends the sheets to the
                ' root.
                If nodoSeleccionado IsNot Nothing AndAlso nodoSeleccionado.Name.StartsWith("GRUPO_") Then
                    caerEnGrupo = True
                    filaGrupoDestino = Convert.ToInt32(nodoSeleccionado.Name.Replace("GRUPO_", ""))
                End If

                Dim contExito As Integer = 0
                ' Sheets are copied in the order they were selected, each one appended at the end
                ' because the reference is "". Each call's Finally turns ScreenUpdating back on.
                For Each nombreHoja In hojasSeleccionadas
                    ' Inyección posicional secuencial para el bulto completo
                    Dim toPaste As String = libroTemp.Name & "|" & nombreHoja
                    ' Only the sheets actually copied are counted.
                    If ProcesarInyeccionDeHojaInterLibros(toPaste, caerEnGrupo, filaGrupoDestino, "", False) Then contExito += 1
                Next

                ' The count covers only successful copies: if 3 sheets are selected and 1 fails,
                ' the message reports 2.
                libroTemp.Close(SaveChanges:=False)
                MessageBox.Show("Se han importado con éxito " & contExito & " hojas de cálculo al libro actual.", "MT Sheet Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                MessageBox.Show("Ocurrió un error al intentar abrir o leer el libro seleccionado: " & ex.Message, "Error de Importación", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If libroTemp IsNot Nothing Then
                    ' Errors from this close are ignored so they cannot hide the original error.
                    Try : libroTemp.Close(SaveChanges:=False) : Catch : End Try
                End If
            Finally
                app.ScreenUpdating = True
                app.DisplayAlerts = True
                RecargarHojasOnClic = True
            End Try
        End Using
    End Sub

    Private Sub ItemImportarEnRaiz_Click(sender As Object, e As EventArgs) Handles ItemImportarEnRaiz.Click
        EjecutarImportacionMasiva()
    End Sub

    Private Sub ItemImportarEnCarpeta_Click(sender As Object, e As EventArgs) Handles ItemImportarEnCarpeta.Click
        EjecutarImportacionMasiva()
    End Sub



    ' MiPanelControl_GotFocus(): Evento que se ejecuta cuando el panel recibe el foco, para que
    ' se apliquen los cambios de visibilidad de las pestañas de manera forzada.

    Private Sub MiPanelControl_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        ' Applies the saved tab-bar setting every time the panel gets focus.
        If My.Settings.MostrarBarraPestaEx = True Then
            ControlarVisibilidadPestañasEnTodasLasVentanas(True)
        Else
            ControlarVisibilidadPestañasEnTodasLasVentanas(False)
        End If
    End Sub

    Private Sub TreeView1_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        ' Double-clicking any node, group or sheet, calls RenombrarHoja.
        RenombrarHoja()
    End Sub


    Private Sub TreeView1_KeyDown(sender As Object, e As KeyEventArgs) Handles TreeView1.KeyDown
        Try
            ' Atajos de copiar y pegar
            If e.Control Then
                ' Ctrl+C on a node that is not a sheet returns without marking the key as handled.
                If e.KeyCode = Keys.C Then
                    If Me.TreeView1.SelectedNode IsNot Nothing AndAlso Me.TreeView1.SelectedNode.Name = "HOJA" Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        ItemCopiarHoja_Click(Nothing, EventArgs.Empty)
                    End If
                    Return
                ElseIf e.KeyCode = Keys.V Then
                    ' Ctrl+V is always consumed; with an empty clipboard, either paste handler
                    ' simply exits.
                    e.Handled = True
                    e.SuppressKeyPress = True
                    If Me.TreeView1.SelectedNode IsNot Nothing AndAlso Me.TreeView1.SelectedNode.Name.StartsWith("GRUPO_") Then
                        ItemPegarEnCarpeta_Click(Nothing, EventArgs.Empty)
                    Else
                        ItemPegarEnRaiz_Click(Nothing, EventArgs.Empty)
                    End If
                    Return
                End If
            Else
                ' Eliminación de hojas y renombrado de carpetas con teclado
                If e.KeyCode = Keys.Delete Then
                    If Me.TreeView1.SelectedNode IsNot Nothing AndAlso Me.TreeView1.SelectedNode.Name = "HOJA" Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        ItemEliminarHoja_Click(Nothing, EventArgs.Empty)
                    End If
                ElseIf e.KeyCode = Keys.F2 Then
                    If Me.TreeView1.SelectedNode IsNot Nothing AndAlso Me.TreeView1.SelectedNode.Name.StartsWith("GRUPO_") Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        ItemRenombrar_Click(Nothing, EventArgs.Empty)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Exceptions from any handler called above, such as a bad GRUPO_ suffix, are only
            ' logged here.
            Debug.WriteLine("Aviso controlado en la matriz avanzada KeyDown: " & ex.Message)
        End Try
    End Sub


End Class

Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.IO

Partial Public Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    Private Sub ItemMostrarGruposOcultos_Click(sender As Object, e As EventArgs) Handles ItemMostrarGruposOcultos.Click
        Using form As New FrmMostrarGruposOcultos()
            If form.ShowDialog() = DialogResult.OK Then
                ' The tree is reloaded only when the dialog returns OK.
                CargarHojasEnArbol("")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Copia la hoja seleccionada y la envía como adjunto mediante Outlook COM, protegida contra bloqueos por cuadros modales fantasma.
    ''' </summary>
    Public Sub CompartirHojaSeleccionadaPorCorreo()

        ' Sheet nodes are named "HOJA", and their text is the sheet name.
        If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Name <> "HOJA" Then
            MessageBox.Show("Por favor, seleccione una hoja de cálculo en el árbol para poder enviarla.", "MT Sheet Manager", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If libroActual Is Nothing Then Exit Sub

        Dim nombreHoja As String = TreeView1.SelectedNode.Text
        ' If the sheet no longer exists in the workbook, this returns without a message.
        If Not ExisteHojaFisica(nombreHoja) Then Exit Sub

        Dim app As Excel.Application = libroActual.Application
        Dim rutaArchivoTemporal As String = ""

        Try
            app.ScreenUpdating = False
            ' With alerts off, Excel shows no confirmation prompts, such as the one
            ' Worksheet.Delete raises below.
            app.DisplayAlerts = False

            ' Detenemos la recarga en cascada del Workbook para evitar cierres forzosos del objeto al aislar la hoja
            Funciones.RecargarHojasOnClic = False

            Dim hojaOriginal As Excel.Worksheet = libroActual.Sheets(nombreHoja)

            ' Copiamos dinámicamente la hoja en un libro temporal nuevo
            hojaOriginal.Copy()

            ' Worksheet.Copy with no Before or After creates a new workbook holding the copy and
            ' activates it. That is why ActiveWorkbook is the temporary book.
            Dim libroTemporal As Excel.Workbook = app.ActiveWorkbook

            ' Eliminamos la hoja técnica oculta para que no viaje en los adjuntos del usuario
            For Each h As Excel.Worksheet In libroTemporal.Worksheets
                If h.Name = NOMBRE_HOJA_CONFIG Then
                    h.Delete()
                    Exit For
                End If
            Next

            ' Definimos la ruta de guardado segura en la carpeta de archivos temporales del sistema
            Dim carpetaTemp As String = System.IO.Path.GetTempPath()
            ' Characters that Windows forbids in file names become "_". Example: sheet "A<B" is
            ' saved as "A_B.xlsx".
            Dim nombreArchivoSeguro As String = nombreHoja
            For Each caracter As Char In System.IO.Path.GetInvalidFileNameChars()
                nombreArchivoSeguro = nombreArchivoSeguro.Replace(caracter, "_"c)
            Next
            rutaArchivoTemporal = System.IO.Path.Combine(carpetaTemp, nombreArchivoSeguro & ".xlsx")

            ' The file name depends only on the name, so a second send reuses the path. The old
            ' file is removed first so SaveAs writes a fresh copy.
            If System.IO.File.Exists(rutaArchivoTemporal) Then System.IO.File.Delete(rutaArchivoTemporal)
            libroTemporal.SaveAs(rutaArchivoTemporal, Excel.XlFileFormat.xlOpenXMLWorkbook)
            ' The saved file stays in the temp folder after Close. Both mail paths depend on it,
            ' because the attachment and the manual-attach message point to that path.
            libroTemporal.Close(False)

            ' --- TRUCO PARA EVITAR EL CUELGUE DE LOS DIÁLOGOS MODALES ---

            Dim outlookApp As Object = CreateObject("Outlook.Application")

            Dim outlookEstaAbierto As Boolean = (System.Diagnostics.Process.GetProcessesByName("OUTLOOK").Length > 0)

            If outlookEstaAbierto Then
                Try
                    ' 0 is Outlook's olMailItem, a new e-mail message.
                    Dim mensajeCorreo As Object = outlookApp.CreateItem(0)
                    mensajeCorreo.Subject = "Envío de hoja de cálculo: " & nombreHoja
                    mensajeCorreo.Body = "Hola," & vbCrLf & vbCrLf & _
                                         "Se adjunta la hoja de cálculo '" & nombreHoja & "' extraída desde el libro original mediante MT Sheet Manager." & vbCrLf & vbCrLf & _
                                         "Saludos."

                    mensajeCorreo.Attachments.Add(rutaArchivoTemporal)

                    ' Mostramos el mensaje sin bloquear la ejecución
                    mensajeCorreo.Display()

                Catch ex As Exception
                    System.Diagnostics.Debug.WriteLine("Fallo en enlace COM seguro controlado: " & ex.Message)
                    ' A COM failure falls back to mailto with the same file already saved, so the
                    ' user can still attach it.
                    EnviarHojaPorMailto(nombreHoja, rutaArchivoTemporal)
                End Try
            Else
                ' Si Outlook no está abierto, saltamos directamente al desvío seguro inmediatamente.
                System.Diagnostics.Debug.WriteLine("MT Sheet Manager -> Outlook cerrado en RAM. Evitando cuelgue mediante desvío automático.")
                EnviarHojaPorMailto(nombreHoja, rutaArchivoTemporal)
            End If

        Catch ex As Exception
            MessageBox.Show("Error al intentar compartir la hoja por correo: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally runs on every exit path, so screen updating, alerts and tree reloading are
            ' always switched back on.
            If app IsNot Nothing Then
                app.ScreenUpdating = True
                app.DisplayAlerts = True
            End If
            ' Restauramos las recargas automáticas del TreeView
            Funciones.RecargarHojasOnClic = True
        End Try
    End Sub

    ''' <summary>
    ''' Activa un canal universal compatible con Windows 11 y 10 para enviar mensajes mediante mailto.
    ''' </summary>
    Private Sub EnviarHojaPorMailto(nombreHoja As String, rutaArchivo As String)
        Try
            ' Formateamos el asunto y cuerpo por defecto y codificamos los caracteres especiales para la URL
            Dim asuntoCodificado As String = Uri.EscapeDataString("Envío de hoja: " & nombreHoja)
            Dim cuerpoCodificado As String = Uri.EscapeDataString("Hola, adjunto la hoja de cálculo enviada desde MT Sheet Manager.")
            ' A mailto URL has no recipient here and cannot carry an attachment, so the message
            ' below gives the file path instead. EscapeDataString encodes spaces as %20 and "í" as
            ' %C3%AD.
            Dim mailtoUrl As String = "mailto:?subject=" & asuntoCodificado & "&body=" & cuerpoCodificado

            ' Abrimos el cliente de correo predeterminado del sistema sin probar vía COM
            Try : System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(mailtoUrl) With {.UseShellExecute = True}) : Catch : End Try

            ' Informamos al usuario de forma amigable mostrándole la ruta
            MessageBox.Show("Se ha abierto su cliente de correo predeterminado." & vbCrLf & vbCrLf & _
                            "Por motivos de seguridad de su sistema operativo, debe adjuntar el archivo manualmente arrastrándolo desde la siguiente ubicación temporal:" & vbCrLf & _
                            rutaArchivo, "MT Sheet Manager - Adjuntar Archivo", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' Any failure here is only written to the debug output, and the user sees no message.
            System.Diagnostics.Debug.WriteLine("Error en ejecución de mailto: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both menu items share this handler and send the selected sheet.
    ''' </summary>
    Private Sub ItemCompartirPorCorreo_Click(sender As Object, e As EventArgs) Handles ItemCompartirPorCorreo.Click, ItemCompartirPorCorreoHojaSuelta.Click
        CompartirHojaSeleccionadaPorCorreo()
    End Sub

    ''' <summary>
    ''' Exporta todas las hojas de un grupo a un libro temporal y las comparte como adjunto en Outlook.
    ''' </summary>
    Public Sub CompartirGrupoVisiblePorCorreo()

        If TreeView1.SelectedNode Is Nothing OrElse Not TreeView1.SelectedNode.Name.StartsWith("GRUPO_") Then
            MessageBox.Show("Por favor, seleccione una carpeta (grupo) en el árbol para poder enviar sus hojas.", "MT Sheet Manager", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If libroActual Is Nothing Then Exit Sub

        Dim nodoGrupo As Windows.Forms.TreeNode = TreeView1.SelectedNode
        Dim nombreGrupo As String = nodoGrupo.Text
        ' The node name is "GRUPO_" plus the group's row in ___ConfigTree. Example: "GRUPO_4"
        ' reads row 4.
        Dim idGrupo As Integer = Convert.ToInt32(nodoGrupo.Name.Replace("GRUPO_", ""))
        Dim app As Excel.Application = libroActual.Application

        Dim rutaArchivoTemporal As String = ""
        Dim hojasAdjuntas As New List(Of String)()

        Try
            app.ScreenUpdating = False
            app.DisplayAlerts = False

            ' Detenemos la recarga en cascada del Workbook para evitar cierres forzosos del objeto
            Funciones.RecargarHojasOnClic = False

            Dim hojaCfg As Excel.Worksheet = libroActual.Sheets(NOMBRE_HOJA_CONFIG)
            Dim columnaActual As Integer = 3
            Dim nombreHojaActual As String = hojaCfg.Cells(idGrupo, columnaActual).Value

            ' Recorremos las hojas registradas en la matriz técnica que sean visibles físicamente en Excel
            While Not String.IsNullOrEmpty(nombreHojaActual)
                If ExisteHojaFisica(nombreHojaActual) Then
                    Dim hojaFisica As Excel.Worksheet = libroActual.Sheets(nombreHojaActual)
                    If hojaFisica.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                        hojasAdjuntas.Add(nombreHojaActual)
                    End If
                End If
                columnaActual += 1
                nombreHojaActual = hojaCfg.Cells(idGrupo, columnaActual).Value
            End While

            If hojasAdjuntas.Count = 0 Then
                MessageBox.Show("El grupo '" & nombreGrupo & "' no contiene ninguna hoja visible para exportar en este momento.", "MT Sheet Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' This early exit still passes through Finally, so screen updating, alerts and
                ' reloading are turned back on.
                Exit Sub
            End If

            ' Copiamos todas las hojas filtradas en un nuevo libro dinámicamente
            libroActual.Sheets(hojasAdjuntas.ToArray()).Copy()
            Dim libroTemporal As Excel.Workbook = app.ActiveWorkbook

            ' Eliminamos la hoja técnica oculta para que no viaje en los adjuntos del usuario
            For Each h As Excel.Worksheet In libroTemporal.Worksheets
                If h.Name = NOMBRE_HOJA_CONFIG Then
                    h.Delete()
                    Exit For
                End If
            Next

            ' Definimos la ruta de guardado en la carpeta temporal del sistema
            Dim carpetaTemp As String = System.IO.Path.GetTempPath()
            ' Group names come from the tree, not from Excel. Example: "Norte/Sur" becomes
            ' "Norte_Sur.xlsx".
            Dim nombreArchivoSeguro As String = nombreGrupo
            For Each caracter As Char In System.IO.Path.GetInvalidFileNameChars()
                nombreArchivoSeguro = nombreArchivoSeguro.Replace(caracter, "_"c)
            Next
            rutaArchivoTemporal = System.IO.Path.Combine(carpetaTemp, nombreArchivoSeguro & ".xlsx")

            If System.IO.File.Exists(rutaArchivoTemporal) Then System.IO.File.Delete(rutaArchivoTemporal)
            libroTemporal.SaveAs(rutaArchivoTemporal, Excel.XlFileFormat.xlOpenXMLWorkbook)
            libroTemporal.Close(False)

            ' --- DETECCIÓN SEGURA PARA EVITAR CUELGUES MODALES ---
            Dim outlookApp As Object = CreateObject("Outlook.Application")

            Dim outlookEstaAbierto As Boolean = (System.Diagnostics.Process.GetProcessesByName("OUTLOOK").Length > 0)

            If outlookEstaAbierto Then
                Try
                    Dim mensajeCorreo As Object = outlookApp.CreateItem(0)
                    mensajeCorreo.Subject = "Envío de grupo de hojas: " & nombreGrupo
                    mensajeCorreo.Body = "Hola," & vbCrLf & vbCrLf & _
                                         "Se adjunta el libro con las hojas visibles pertenecientes al grupo '" & nombreGrupo & "' extraídas mediante MT Sheet Manager." & vbCrLf & vbCrLf & _
                                         "Hojas incluidas en este envío:" & vbCrLf & _
                                         String.Join(vbCrLf, hojasAdjuntas.Select(Function(s) " - " & s)) & vbCrLf & vbCrLf & _
                                         "Saludos."

                    mensajeCorreo.Attachments.Add(rutaArchivoTemporal)
                    mensajeCorreo.Display()

                Catch ex As Exception
                    System.Diagnostics.Debug.WriteLine("Fallo controlado en COM masivo: " & ex.Message)
                    EnviarGrupoPorMailto(nombreGrupo, rutaArchivoTemporal)
                End Try
            Else
                ' Si Outlook no está abierto, saltamos directamente al desvío seguro inmediatamente.
                System.Diagnostics.Debug.WriteLine("MT Sheet Manager -> Outlook inactivo. Desvío de grupo ejecutado con éxito.")
                EnviarGrupoPorMailto(nombreGrupo, rutaArchivoTemporal)
            End If

        Catch ex As Exception
            MessageBox.Show("Error al intentar compartir el grupo de hojas por correo: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If app IsNot Nothing Then
                app.ScreenUpdating = True
                app.DisplayAlerts = True
            End If
            ' Restauramos las recargas automáticas al terminar el proceso
            Funciones.RecargarHojasOnClic = True
        End Try
    End Sub

    ''' <summary>
    ''' Activa un canal universal compatible con Windows 11 y 10 para enviar mensajes mediante mailto de forma masiva.
    ''' </summary>
    Private Sub EnviarGrupoPorMailto(nombreGrupo As String, rutaArchivo As String)
        Try
            ' Formateamos el asunto y cuerpo por defecto y codificamos los caracteres especiales para la URL
            Dim asuntoCodificado As String = Uri.EscapeDataString("Envío de grupo: " & nombreGrupo)
            Dim cuerpoCodificado As String = Uri.EscapeDataString("Hola, adjunto el archivo con el lote de hojas visibles enviado desde MT Sheet Manager.")
            Dim mailtoUrl As String = "mailto:?subject=" & asuntoCodificado & "&body=" & cuerpoCodificado

            ' Abrimos el cliente de correo predeterminado del sistema sin probar vía COM
            Try : System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(mailtoUrl) With {.UseShellExecute = True}) : Catch : End Try

            ' Informamos al usuario de forma amigable mostrándole la ruta del archivo generado
            MessageBox.Show("Outlook de escritorio no está disponible, se ha abierto su cliente de correo predeterminado." & vbCrLf & vbCrLf & _
                            "Por razones de seguridad del sistema, debe adjuntar el archivo unificado manualmente desde:" & vbCrLf & _
                            rutaArchivo, "MT Sheet Manager - Adjuntar Grupo", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Error al lanzar mailto masivo: " & ex.Message)
        End Try
    End Sub

    Private Sub ItemCompartirGrupoDeHojasPorCorreo_Click(sender As Object, e As EventArgs) Handles ItemCompartirGrupoDeHojasPorCorreo.Click
        CompartirGrupoVisiblePorCorreo()
    End Sub

    ''' <summary>
    ''' Ordena las hojas de un grupo concreto tanto en Excel como en el TreeView y actualiza su matriz de configuración.
    ''' </summary>
    ''' <param name="ascendente">Define el sentido de la ordenación: True para ascendente, False para descendente.</param>
    Public Sub ReordenarHojasDelGrupoSeleccionado(ascendente As Boolean)
        If TreeView1.SelectedNode Is Nothing OrElse Not TreeView1.SelectedNode.Name.StartsWith("GRUPO_") Then Exit Sub
        If libroActual Is Nothing Then Exit Sub

        Dim nodoGrupo As TreeNode = TreeView1.SelectedNode
        Dim idGrupo As Integer = Convert.ToInt32(nodoGrupo.Name.Replace("GRUPO_", ""))
        Dim app As Excel.Application = libroActual.Application
        ' With zero or one sheet there is nothing to order. This check runs before any Excel state
        ' is changed.
        If nodoGrupo.Nodes.Count <= 1 Then Exit Sub

        Try
            app.ScreenUpdating = False
            app.DisplayAlerts = False
            ' ---> DETENER TEMPORALMENTE LA RECARGA
            Funciones.RecargarHojasOnClic = False

            ' RECOPILAR LOS NOMBRES ORIGINALES EN LA ESTRUCTURA DEL ÁRBOL EN UNA LISTA
            Dim listaNombres As New List(Of String)()
            For Each nodoHoja As TreeNode In nodoGrupo.Nodes
                listaNombres.Add(nodoHoja.Text)
            Next

            ' APLICAR LA ORDENACIÓN EN MEMORIA CON IGNORACIÓN DE MAYÚSCULAS/MINÚSCULAS
            If ascendente Then
                ' OrdinalIgnoreCase compares character codes, not culture rules. Example: "b",
                ' "A", "c" sort to A, b, c, and descending gives c, b, A. An accented capital such
                ' as "É" sorts after "Z".
                listaNombres.Sort(StringComparer.OrdinalIgnoreCase)
            Else
                listaNombres.Sort(StringComparer.OrdinalIgnoreCase)
                listaNombres.Reverse()
            End If

            ' FÍSICA DE HOJAS EN EXCEL: Reordenar los elementos SheetObject en la interfaz nativa de Excel
            Dim nombrePrimerHoja As String = listaNombres(0)
            If ExisteHojaFisica(nombrePrimerHoja) Then
                Dim hojaAnterior As Excel.Worksheet = libroActual.Sheets(nombrePrimerHoja)
                For i As Integer = 1 To listaNombres.Count - 1
                    Dim nombreActual As String = listaNombres(i)
                    If ExisteHojaFisica(nombreActual) Then
                        Dim hojaActual As Excel.Worksheet = libroActual.Sheets(nombreActual)
                        ' Each sheet is moved right after the previous name in the list, so the
                        ' chain is anchored on the first sheet, which stays where it is. Example:
                        ' C, A, B sorted to A, B, C leaves A in place, then puts B after A and C
                        ' after B.
                        hojaActual.Move(After:=libroActual.Sheets(listaNombres(i - 1)))
                    End If
                Next
            End If

            ' ACTUALIZACIÓN DE LA MATRIZ DE DATOS EN '___ConfigTree' (Fila del grupo -> columnas 3+)
            Dim hojaCfg As Excel.Worksheet = libroActual.Sheets(NOMBRE_HOJA_CONFIG)
            ' The sheet's current visibility is saved so it can be restored after the writes.
            Dim visibilidadOriginal As Excel.XlSheetVisibility = hojaCfg.Visible
            hojaCfg.Visible = Excel.XlSheetVisibility.xlSheetHidden

            ' End(xlToLeft) from the last column of the sheet lands on the last filled cell of the
            ' group's row, or on column 1 if the row is empty. The >= 3 check keeps columns 1 and
            ' 2 from being cleared. Example: names in C..F give 6, so C:F are cleared before
            ' rewriting.
            Dim ultimaColumnaDatos As Integer = hojaCfg.Cells(idGrupo, hojaCfg.Columns.Count).End(Excel.XlDirection.xlToLeft).Column
            If ultimaColumnaDatos >= 3 Then
                hojaCfg.Range(hojaCfg.Cells(idGrupo, 3), hojaCfg.Cells(idGrupo, ultimaColumnaDatos)).ClearContents()
            End If

            Dim columnaDestino As Integer = 3
            For Each nombreHoja In listaNombres
                ' The row is rewritten from column 3 in sorted order. This matches the layout that
                ' the group export reads.
                hojaCfg.Cells(idGrupo, columnaDestino).Value = "'" & nombreHoja
                columnaDestino += 1
            Next
            hojaCfg.Visible = visibilidadOriginal

            ' REORDENAR NODOS EN VIRTUAL EN EL ÁRBOL (TreeView1)
            TreeView1.BeginUpdate()

            Dim subnodosOriginales As New Dictionary(Of String, TreeNode)()
            For Each nodoHoja As TreeNode In nodoGrupo.Nodes
                ' Excel sheet names are unique regardless of case, so the lowercased text gives
                ' one key per node and matches the keys built from the sorted list.
                subnodosOriginales.Add(nodoHoja.Text.ToLower(), nodoHoja)
            Next

            ' The same TreeNode instances are added back in sorted order, so their properties and
            ' child nodes survive. A name with no matching node is skipped.
            nodoGrupo.Nodes.Clear()
            For Each nombreOrdenado In listaNombres
                Dim claveMinuscula As String = nombreOrdenado.ToLower()
                If subnodosOriginales.ContainsKey(claveMinuscula) Then
                    nodoGrupo.Nodes.Add(subnodosOriginales(claveMinuscula))
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Error al ordenar las hojas del grupo: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' EndUpdate is placed in Finally so the tree repaints even if an error occurs after
            ' BeginUpdate.
            TreeView1.EndUpdate()
            If app IsNot Nothing Then
                app.ScreenUpdating = True
                app.DisplayAlerts = True
            End If
            ' ---> REACTIVAR LA RECARGA
            Funciones.RecargarHojasOnClic = True
        End Try
    End Sub

    Private Sub ItemOrdenAscendente_Click(sender As Object, e As EventArgs) Handles ItemOrdenAscendente.Click
        ReordenarHojasDelGrupoSeleccionado(True)
    End Sub

    Private Sub ItemOrdenDescendente_Click(sender As Object, e As EventArgs) Handles ItemOrdenDescendente.Click
        ReordenarHojasDelGrupoSeleccionado(False)
    End Sub

End Class

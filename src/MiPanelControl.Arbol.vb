Imports System.Data.SqlClient
Imports System.Diagnostics.Eventing.Reader
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.VisualStudio.Tools.Applications.Runtime


Partial Public Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Rebuilds the tree from the "___ConfigTree" sheet. Each row there is one group: column 1
    ''' holds the name, column 2 the description, and columns 3 onward hold sheet names up to the
    ''' first empty cell. Column 100 set to "1" hides the group. Sheets listed in no row go directly
    ''' under the root.
    ''' </summary>
    Public Sub CargarHojasEnArbol(Optional ByVal nombreHojaASeleccionar As String = "")
        ' Guardar los grupos expandidos para restaurar la experiencia del usuario
        Dim gruposExpandidos As New List(Of String)
        If TreeView1.Nodes.Count > 0 Then
            Dim nodoRaizActual As TreeNode = TreeView1.Nodes(0)
            For Each nodoGrupo As TreeNode In nodoRaizActual.Nodes
                If nodoGrupo.Name.StartsWith("GRUPO_") AndAlso nodoGrupo.IsExpanded Then
                    ' Expanded groups are remembered by lowercased text rather than by node Name,
                    ' because the Name carries the row number. Two groups whose names differ only
                    ' in case are restored together.
                    gruposExpandidos.Add(nodoGrupo.Text.ToLower())
                End If
            Next
        End If

        EstablecerColoresParaTemaParaUI()
        TreeView1.BeginUpdate() ' Pausar dibujado de UI para actualizaciones masivas

        ' Borramos el árbol para repintar con lo que hay en la hoja
        TreeView1.Nodes.Clear()

        Try
            ' Returning here still runs the Finally block, so redrawing resumes and the tree is
            ' left empty, without even a root node.
            If libroActual Is Nothing Then Return
            Dim Wb As Excel.Workbook = libroActual

            ' Crear nodo raíz (Excel) - Recarga árbol en memoria de todas las hojas del libro activo
            Dim nodoRaiz As TreeNode = New TreeNode("Hojas y grupos de hojas", Indice_icono_grupos, Indice_icono_grupos)
            nodoRaiz.Name = "RAIZ_NODO"
            nodoRaiz.Tag = "RaizGruposHojas"
            TreeView1.Nodes.Add(nodoRaiz)

            ' 1) Cargar grupos desde hoja oculta
            hojasAsignadas.Clear()

            ' Cargar hojas de grupos desde hoja "___ConfigTree" oculta
            Dim ws As Microsoft.Office.Interop.Excel.Worksheet = Nothing
            ' Comprobar si existe la hoja de configuración, sino no hay árbol anterior que cargar.
            If ExisteHojaFisica(NOMBRE_HOJA_CONFIG) Then ws = Wb.Sheets(NOMBRE_HOJA_CONFIG)

            Dim nodoASeleccionar As TreeNode = Nothing
            If ws IsNot Nothing Then
                ' End(xlUp) from the last row finds the last filled cell in column A. If the
                ' column is empty it returns 1, and that empty row is then skipped.
                Dim ultimaFila As Integer = ws.Cells(ws.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

                For fila As Integer = 1 To ultimaFila
                    Dim nombreGrupo As String = ws.Cells(fila, 1).Value
                    If String.IsNullOrEmpty(nombreGrupo) Then Continue For

                    Dim esOculto As String = ws.Cells(fila, COLUMNA_CONTROL_VISIBILIDAD).Value
                    Dim esGrupoOculto As Boolean = (esOculto = "1")
                    Dim descripcionGrupo As String = ws.Cells(fila, 2).Value
                    If descripcionGrupo Is Nothing Then descripcionGrupo = ""

                    Dim nodoGrupo As TreeNode = New TreeNode(nombreGrupo, Indice_icono_grupocerrado, Indice_icono_grupocerrado)
                    ' The "GRUPO_" prefix is how every handler tells a group node apart. The row
                    ' number after it is not used to find the row again.
                    nodoGrupo.Name = "GRUPO_" & fila
                    nodoGrupo.Tag = descripcionGrupo

                    ' Los grupos ocultos no se añaden al árbol
                    If Not esGrupoOculto Then
                        nodoRaiz.Nodes.Add(nodoGrupo)
                    End If

                    ' Añadir la hoja o grupo de hojas si es fisica
                    Dim columnaHoja As Integer = 3 ' Columna de primera hoja a procesar
                    Dim nombreHoja As String = ws.Cells(fila, columnaHoja).Value

                    Dim coloresPestanas As New List(Of Object)
                    Dim hojasEvaluadas As New List(Of String)

                    ' The scan stops at the first empty cell, so any names after a gap in the row
                    ' are never read.
                    While Not String.IsNullOrEmpty(nombreHoja)

                        ' Si el nombre ya se ha procesado salimos
                        If hojasEvaluadas.Contains(nombreHoja.ToLower()) Then
                            Exit While
                        End If

                        ' Names of sheets that no longer exist are skipped, but the scan carries
                        ' on to the next column.
                        If ExisteHojaFisica(nombreHoja) Then
                            Dim currentSheet As Excel.Worksheet = Wb.Sheets(nombreHoja)

                            Dim esHojaAMostrar As Boolean = False

                            Dim currentIconIndex As Integer = Indice_icono_hoja
                            If currentSheet.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                                esHojaAMostrar = True
                            ElseIf currentSheet.Visible = Excel.XlSheetVisibility.xlSheetHidden AndAlso MostrarHojasOcultasEnArbol Then
                                esHojaAMostrar = True
                                currentIconIndex = Indice_icono_hoja_oculta
                            End If

                            If Not esGrupoOculto AndAlso esHojaAMostrar Then
                                Dim nodoHoja As TreeNode = New TreeNode(nombreHoja, currentIconIndex, currentIconIndex) ' Icono de hoja
                                nodoHoja.Tag = nombreHoja
                                nodoHoja.Name = "HOJA"
                                nodoGrupo.Nodes.Add(nodoHoja)

                                ' Al recargar el árbol, si el nodo HOJA al que nos queremos posicionar
                                ' estuviera dentro de un grupo oculto y no estuviera accesible, resultaría
                                ' en que el siguiente bucle de hojas estuviera vacío y perderíamos la referencia al nodo
                                ' por eso guardamos la referencia del nodo fuera del bucle
                                If Not String.IsNullOrEmpty(nombreHojaASeleccionar) AndAlso
                                    (nombreHoja.ToLower() = nombreHojaASeleccionar.ToLower()) Then
                                    nodoASeleccionar = nodoHoja
                                End If
                            End If

                            hojasEvaluadas.Add(nombreHoja.ToLower())

                            ' Colors are gathered from every existing sheet in the row, including
                            ' hidden sheets and sheets that get no node.
                            coloresPestanas.Add(currentSheet.Tab.Color)

                            ' Controlar hojas asignadas
                            If Not hojasAsignadas.Contains(nombreHoja.ToLower()) Then
                                hojasAsignadas.Add(nombreHoja.ToLower())
                            End If
                        End If

                        columnaHoja += 1
                        nombreHoja = ws.Cells(fila, columnaHoja).Value
                    End While

                    If Not esGrupoOculto AndAlso coloresPestanas.Count > 0 Then
                        ' hojas en esa fila
                        Dim primerColor As Object = coloresPestanas(0)
                        Dim todosLosColoresIguales As Boolean = True

                        ' Recorrer todos los colores en la lista
                        For Each colorActual As Object In coloresPestanas
                            ' Si algún color no es igual al primero, los colores no son todos iguales
                            If Not colorActual.Equals(primerColor) Then
                                todosLosColoresIguales = False
                                Exit For
                            End If
                        Next

                        ' Por defecto el color debe ser el original
                        Dim colorOriginalParaGrupo As Color = Color.Empty

                        ' Tab.Color returns False for a sheet with no tab color. The group takes a
                        ' color only when every sheet shares the same real color. For example, two
                        ' tabs with Tab.Color 255 give FromOle(255), which is pure red (R=255),
                        ' because OLE colors store red in the low byte. Mixed colors or no colors
                        ' leave Color.Empty, which is the default text color.
                        If todosLosColoresIguales AndAlso Not primerColor.Equals(False) Then
                            ' Todos los valores son iguales y no es un valor primitivo sino "False",
                            ' aplicar a grupo el color de primera hoja de la fila
                            Dim oleColor As Integer = Convert.ToInt32(primerColor)
                            colorOriginalParaGrupo = ColorTranslator.FromOle(oleColor)
                        End If

                        ' Assigns only when the color changes, to avoid touching a node that needs
                        ' no update.
                        If nodoGrupo.ForeColor <> colorOriginalParaGrupo Then
                            nodoGrupo.ForeColor = colorOriginalParaGrupo
                        End If
                    End If

                Next
            End If

            ' Seguidamente añadimos nodos en el root sin grupo para las hojas restantes que no estén asignadas
            For Each wsRestante As Excel.Worksheet In Wb.Worksheets
                Dim esHojaAMostrar As Boolean = False
                Dim currentIconIndex As Integer = Indice_icono_hoja

                ' Solo se añadirán al árbol las hojas visibles, o las ocultas si se especifica en opciones
                If wsRestante.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                    esHojaAMostrar = True
                ElseIf wsRestante.Visible = Excel.XlSheetVisibility.xlSheetHidden AndAlso MostrarHojasOcultasEnArbol Then
                    currentIconIndex = Indice_icono_hoja_oculta
                    esHojaAMostrar = True
                End If

                ' The configuration sheet is created very hidden. This check keeps it out of the
                ' tree even if it has been made visible.
                If wsRestante.Name = NOMBRE_HOJA_CONFIG Then
                    Continue For
                End If

                If esHojaAMostrar AndAlso Not hojasAsignadas.Contains(wsRestante.Name.ToLower()) Then
                    Dim nodoHoja As TreeNode = New TreeNode(wsRestante.Name, currentIconIndex, currentIconIndex)
                    nodoHoja.Tag = wsRestante.Name
                    nodoHoja.Name = "HOJA"
                    nodoRaiz.Nodes.Add(nodoHoja)

                    ' Al recargar el árbol, si el nodo HOJA al que nos queremos posicionar
                    ' no está en un grupo sino directamente en el nodo raiz (hoja suelta)
                    ' debemos establecer su referencia dentro del último bucle
                    If Not String.IsNullOrEmpty(nombreHojaASeleccionar) AndAlso
                        wsRestante.Name.ToLower() = nombreHojaASeleccionar.ToLower() Then
                        nodoASeleccionar = nodoHoja
                    End If
                End If
            Next wsRestante

            ' The root and groups are expanded before selecting, so that EnsureVisible can scroll
            ' to a node that sits inside a group.
            nodoRaiz.Expand() 'Mostramos la el nodo raíz

            ' Restaurar grupos expandidos
            For Each nodoGrupo As TreeNode In nodoRaiz.Nodes
                If nodoGrupo.Name.StartsWith("GRUPO_") Then
                    If gruposExpandidos.Contains(nodoGrupo.Text.ToLower()) Then
                        nodoGrupo.Expand()
                    End If
                End If
            Next

            ' Si hay un nodo a seleccionar, lo seleccionamos después de expandir todos los grupos
            ' para que sea visible
            If nodoASeleccionar IsNot Nothing Then
                ultimoNodoHojaSeleccionado = nodoASeleccionar
                TreeView1.SelectedNode = nodoASeleccionar
                nodoASeleccionar.EnsureVisible() ' Esto hace que sea visible
            End If

        Catch ex As Exception
            ' Errors are only logged, so the tree can be left partly built. EndUpdate still runs.
            Debug.WriteLine("Error al recargar el árbol de hojas en HD: " & ex.Message)
        Finally
            TreeView1.EndUpdate() ' Restaurar dibujado de UI para actualizaciones masivas
        End Try

    End Sub

    Public Function ObtenerLibroAsignado() As Excel.Workbook
        Return libroActual
    End Function

    Private Sub ConfigurarVisibilidadItemsMenu(ByVal visibilidad As Boolean, ByVal ParamArray items() As ToolStripItem)
        For Each item As ToolStripItem In items
            If item IsNot Nothing Then item.Visible = visibilidad
        Next
    End Sub

    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        ' Sheet nodes keep the sheet name in Tag, while group nodes keep their description there.
        ' For that reason, only nodes that are neither root nor group are treated as sheets.
        If e.Node.Name <> "RAIZ_NODO" And Not e.Node.Name.StartsWith("GRUPO_") Then
            Dim nombreHoja As String = e.Node.Tag.ToString

            ' Guardar nombre de la última hoja seleccionada
            ' usado para el posicionamiento delante o detrás
            ' y también para posicionar la hoja con el clic derecho tras añadir
            ' una hoja nueva al libro. La hoja añadida debe ser visible
            ' para que pueda ser seleccionada
            If ExisteHojaFisica(nombreHoja) Then
                Dim ws As Excel.Worksheet = libroActual.Sheets(nombreHoja)
                If ws.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                    ultimoNodoHojaSeleccionado = e.Node
                    UltimoNombreHojaVisibleSeleccionado = nombreHoja
                End If
            End If

        End If

        ' While Ctrl is held and a node is being dragged, the click is ignored entirely.
        If CtrlActivados Then
            ' Si continuamos bloqueamos la selección por control presionado
            If arrastrandoNodo = True Then Exit Sub
        End If

        ' Detectar clic derecho
        If e.Button = MouseButtons.Right Then
            ' Seleccionar el nodo bajo el clic
            TreeView1.SelectedNode = e.Node

            ' Clic derecho sobre grupo
            If e.Node IsNot Nothing AndAlso e.Node.Name.StartsWith("GRUPO_") Then
                ' Mostrar menú para grupos
                TreeView1.ContextMenuStrip = MenuCarpetas

                ' Configurar disponibilidad del item quitar descripción
                If e.Node.Tag = "" Then
                    MenuCarpetas.Items("ItemQuitarDescripcion").Enabled = False
                Else
                    MenuCarpetas.Items("ItemQuitarDescripcion").Enabled = True
                End If

                MenuCarpetas.Show(TreeView1, e.Location)
                ' Clic derecho sobre hoja
            ElseIf e.Node.Name = "HOJA" Then
                ' Solo se puede mostrar el árbol si el libro está disponible
                If libroActual Is Nothing Then Exit Sub

                Try
                    Dim nombreHoja As String = e.Node.Tag.ToString

                    Dim ws As Excel.Worksheet = libroActual.Sheets(nombreHoja)
                    ' Sheets inside a group and sheets at the root each have their own menu, with
                    ' parallel items. Both sets are picked here so that the configuration below is
                    ' shared.
                    Dim esHojaEnGrupo As Boolean = e.Node.Parent IsNot Nothing AndAlso e.Node.Parent.Name.StartsWith("GRUPO_")

                    ' Número de hojas es grande, optimizamos performance:
                    ' Obtener menú, items específicos y items comunes para configurar en bloque
                    Dim menuHoja As ContextMenuStrip
                    Dim itemHacerVisible As ToolStripItem
                    Dim itemOcultar As ToolStripItem
                    Dim itemsComunes As ToolStripItem()
                    If esHojaEnGrupo Then
                        ' Nodo de hoja ESTÁ en un grupo
                        menuHoja = MenuHojas
                        itemHacerVisible = ItemHacerVisibleHoja
                        itemOcultar = ItemOcultarHoja
                        itemsComunes = {ToolStripSeparator7, ItemRenombrarHoja, ItemDuplicarHoja, ToolStripSeparator9,
                             ItemEstablecerColorPestanaHoja, ItemQuitarColorPestanaHoja,
                             ItemImprimirHoja, ToolStripSeparator11,
                             ItemExportarHoja, ItemCompartirPorCorreo}
                    Else
                        ' Nodo de hoja NO ESTÁ en un grupo
                        menuHoja = MenuHojasSueltas
                        itemHacerVisible = ItemHacerVisibleHojaSuelta
                        itemOcultar = ItemOcultarHojaSuelta
                        itemsComunes = {ToolStripSeparator6, ItemRenombrarHojaSuelta, ItemDuplicarHojaSuelta, ToolStripSeparator10,
                             ItemEstablecerColorPestanaHojaSuelta, ItemQuitarColorPestanaHojaSuelta,
                             ItemImprimirHojaSuelta, ToolStripSeparator12,
                             ItemExportarHojaSuelta, ItemCompartirPorCorreoHojaSuelta}
                    End If

                    ' Si la hoja es visible, activar hoja, mostrar items adecuados y menú
                    If ws.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                        ' Revisar conjunto de items comunes cambiando texto de imprimir hoja (evaluando si es vacía)
                        Dim textoImprimirHoja As String = If(EstaHojaFisicaVacia(nombreHoja),
                                                          "Imprimir hoja (hoja vacía)...",
                                                          "Imprimir hoja...")
                        If esHojaEnGrupo Then
                            ItemImprimirHoja.Text = textoImprimirHoja
                        Else
                            ItemImprimirHojaSuelta.Text = textoImprimirHoja
                        End If

                        ' Revisar conjunto de items comunes activando/desactivando quitar color hoja
                        Dim sheetColor As Integer = CInt(ws.Tab.ColorIndex)
                        Dim tieneColor As Boolean = Not (sheetColor = Excel.XlColorIndex.xlColorIndexNone)
                        If esHojaEnGrupo Then
                            ItemQuitarColorPestanaHoja.Enabled = tieneColor
                        Else
                            ItemQuitarColorPestanaHojaSuelta.Enabled = tieneColor
                        End If

                        ' Mostrar items específicos de la hoja clicada y hoja actual
                        itemHacerVisible.Visible = False
                        itemOcultar.Visible = True
                        ConfigurarVisibilidadItemsMenu(True, itemsComunes)
                        TreeView1.ContextMenuStrip = menuHoja
                        menuHoja.Show(TreeView1, e.Location)
                    ElseIf ws.Visible = Excel.XlSheetVisibility.xlSheetHidden AndAlso MostrarHojasOcultasEnArbol Then
                        ' Si la hoja está oculta y la opción de mostrar hojas ocultas está activada...
                        ' Mostrar items específicos de la hoja clicada y ocultos los demás
                        itemHacerVisible.Visible = True
                        itemOcultar.Visible = False
                        ConfigurarVisibilidadItemsMenu(False, itemsComunes)
                        TreeView1.ContextMenuStrip = menuHoja
                        menuHoja.Show(TreeView1, e.Location)
                    End If
                Catch ex As Exception
                    Debug.WriteLine("Error al optimizar renderizado de menús de hojas: " & ex.Message)
                End Try

                ' Clic derecho sobre raiz
            ElseIf e.Node.Parent Is Nothing Then
                ' Mostrar menú raiz
                TreeView1.ContextMenuStrip = MenuRaiz
                MenuRaiz.Show(TreeView1, e.Location)
            Else
                ' En otros casos no mostrar ningún tipo de menú
                ' Limpiamos así también el ContextMenu
                TreeView1.ContextMenuStrip = Nothing
                Exit Sub
            End If
        Else
            ' Detectar clic izquierdo para activar hoja con un solo clic
            If e.Button = MouseButtons.Left AndAlso e.Node IsNot Nothing Then
                ' Solo procesar si es una hoja real
                If e.Node.Name = "HOJA" Then
                    Try
                        Dim nombreHoja As String = e.Node.Tag.ToString

                        If libroActual IsNot Nothing AndAlso ExisteHojaFisica(nombreHoja) Then
                            Dim ws As Excel.Worksheet = libroActual.Sheets(nombreHoja)
                            ' Optimizacon: comprobamos si no oculta antes de activar
                            If ws.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                                ' The flag is lowered around Activate so that the sheet-activation
                                ' handling triggered by this click does not reload the tree. It is
                                ' raised again after Activate returns, or in the Catch if it fails.
                                RecargarHojasOnClic = False

                                ' Activar la hoja
                                ws.Activate()

                                ' Restablecer bandera de recargar hojas cuando se hace clic
                                ' para que otro proceso no haga énfasis en actualizar hojas
                                ' al darse un evento de activación de hoja que conllevaría tener
                                ' que recargar el árbol (como el botón de reordernar hojas)
                                RecargarHojasOnClic = True
                            End If
                        End If
                    Catch ex As Exception
                        RecargarHojasOnClic = True
                        Debug.WriteLine("Error al activar hoja por clic: " & ex.Message)
                    End Try
                End If
            End If
        End If
    End Sub

    ' Establecer icono de grupo desplegado o no, dependiendo del estado del nodo (desplegado o comprimido)
    Private Sub TreeView1_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterExpand
        ' Swaps to the open-folder icon. Only group nodes change icon.
        If e.Node IsNot Nothing AndAlso e.Node.Name.StartsWith("GRUPO_") Then
            e.Node.ImageIndex = Indice_icono_grupoabierto
            e.Node.SelectedImageIndex = Indice_icono_grupoabierto
        End If
    End Sub

    Private Sub TreeView1_AfterCollapse(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCollapse
        If e.Node IsNot Nothing AndAlso e.Node.Name.StartsWith("GRUPO_") Then
            e.Node.ImageIndex = Indice_icono_grupocerrado
            e.Node.SelectedImageIndex = Indice_icono_grupocerrado
        End If
    End Sub

    Private Sub BtnCrearGrupo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCrearGrupo.Click
        If libroActual Is Nothing Then
            MessageBox.Show("No hay ningún libro activo para crear el grupo.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim nombreGrupo As String = ""

        Using frm As New FrmNuevoGrupo()
            If frm.ShowDialog() = DialogResult.OK Then
                If ExisteGrupo(frm.InputNuevoNombreGrupo) Then
                    MsgBox("Existe un grupo con el nombre especificado: " & frm.InputNuevoNombreGrupo & ", elija otro nombre.", vbInformation, "MT Sheet Manager")
                    Exit Sub
                End If
                nombreGrupo = frm.InputNuevoNombreGrupo
            Else
                Exit Sub
            End If
        End Using

        Try
            Dim ws = ObtenerOCrearHojaOculta(libroActual)
            ' Obtener última fila realmente usada con la columna 1 (nominación de grupos)
            Dim ultimaFila As Integer = ws.Cells(ws.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row
            ' Comprobar que si la hoja esta vacia en A1 o hay datos ponemos en A1
            ' si hay valores en columna A y no en A1 (aunque esto sería como una hoja corrupta) avanzamos fila
            Dim filaEscritura As Integer
            ' End(xlUp) returns 1 both when column A is empty and when only A1 is filled. Checking
            ' A1 tells the two cases apart.
            If ultimaFila = 1 AndAlso ws.Cells(1, 1).Value Is Nothing Then
                filaEscritura = 1
            Else
                filaEscritura = ultimaFila + 1
            End If
            ' Añade el nombre del grupo persistentemente en hoja de libro
            ws.Cells(filaEscritura, 1).Value = "'" & nombreGrupo.Trim()
            ' Ahora que tenemos añadido el grupo pasamos a recargar el árbol
            CargarHojasEnArbol()
        Catch ex As Exception
            MessageBox.Show("Error al guardar el nuevo grupo: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Obtiene o crea la hoja oculta para almacenar la configuración del árbol
    ''' </summary>
    ''' <param name="Wb"></param>
    ''' <returns></returns>
    Private Function ObtenerOCrearHojaOculta(ByVal Wb As Excel.Workbook) As Excel.Worksheet
        Dim configWs As Excel.Worksheet

        If ExisteHojaFisica(NOMBRE_HOJA_CONFIG) Then
            ' Si la hoja existe obtenerla
            configWs = Wb.Sheets(NOMBRE_HOJA_CONFIG)
            ' Comprobar la hoja está protegida por si el usuario la desprotegió
            ' desde la interfaz de Excel e intentamos modificar contenido
            configWs.Protect(SEC_HOJA_CONFIG, UserInterfaceOnly:=True, AllowFormattingCells:=False, AllowSorting:=False)
        Else
            ' Crear nueva hoja y ocultarla
            configWs = Wb.Sheets.Add()
            configWs.Name = NOMBRE_HOJA_CONFIG
            ' A very hidden sheet cannot be unhidden from the Excel interface, and the tree never
            ' lists it.
            configWs.Visible = Excel.XlSheetVisibility.xlSheetVeryHidden
            configWs.Protect(SEC_HOJA_CONFIG, UserInterfaceOnly:=True, AllowFormattingCells:=False, AllowSorting:=False)
        End If

        Return configWs
    End Function

    ''' <summary>
    ''' Asigna físicamente una hoja a un grupo en la hoja de configuración (y jerarquía)
    ''' </summary>
    ''' <param name="nombreHoja"></param>
    ''' <param name="nombreGrupoDestino"></param>
    ''' <remarks></remarks>
    Private Sub AsignarHojaAGrupoEnExcel(ByVal nombreHoja As String, ByVal nombreGrupoDestino As String)

        If libroActual Is Nothing Then Exit Sub

        Try
            Dim Wb As Excel.Workbook = libroActual
            Dim ws As Excel.Worksheet = ObtenerOCrearHojaOculta(Wb)

            ' Obtener última fila realmente usada
            Dim ultimaFila As Integer = ws.Cells(ws.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

            Dim colorOriginalPestanaHoja As Color = SystemColors.WindowText
            Dim colorPestanaCambiado As Boolean = False

            ' BORRADO FÍSICO del nombre en todos los grupos donde pueda existir
            For i As Integer = 1 To ultimaFila
                Dim col As Integer = 3
                Dim celda As Excel.Range = ws.Cells(i, col)

                Dim actualizar As Boolean = False
                Dim hojasActualizadas As New List(Of String)
                Dim hojasOriginales As New List(Of String)

                ' Stops at the first empty cell, the same way the tree is read, so names after a
                ' gap are not examined.
                While celda.Value IsNot Nothing
                    Dim nombreHojaEnCelda As String = celda.Value
                    hojasOriginales.Add(nombreHojaEnCelda)
                    If nombreHojaEnCelda.ToLower() <> nombreHoja.ToLower() Then
                        hojasActualizadas.Add(nombreHojaEnCelda)
                    Else
                        actualizar = True
                    End If
                    col += 1
                    celda = ws.Cells(i, col)
                End While

                If actualizar Then
                    'Reescribir los valores actualizados desde la primera columna de hoja
                    Dim firstSheetAddress As Excel.Range = ws.Cells(i, 3)
                    ' xlToLeft from the last column reaches the last filled cell even past a gap,
                    ' so clearing removes every leftover name before the compacted list is written
                    ' back from column 3.
                    Dim lastSheetAddress As Excel.Range = ws.Cells(i, ws.Columns.Count).End(Excel.XlDirection.xlToLeft)

                    Dim celdasAEliminar As Excel.Range = ws.Range(firstSheetAddress, lastSheetAddress)
                    celdasAEliminar.ClearContents()

                    For j As Integer = 0 To hojasActualizadas.Count - 1
                        ws.Cells(i, 3 + j).Value = "'" & hojasActualizadas(j)
                    Next
                    ' Solo hay un sitio donde estará en un grupo, lo reasignamos y salimos
                    Exit For
                End If
            Next

            ' AÑADIR al grupo destino
            If Not String.IsNullOrEmpty(nombreGrupoDestino) Then
                Dim filaGrupo As Integer = 0
                'Obtener número de fila del grupo
                For i As Integer = 1 To ultimaFila
                    ' This group match is exact and case-sensitive, unlike the tree's handling of
                    ' sheet names. If no row matches, nothing is appended.
                    If CStr(ws.Cells(i, 1).Value) = nombreGrupoDestino Then
                        filaGrupo = i
                        Exit For
                    End If
                Next

                If filaGrupo > 0 Then
                    Dim col As Integer = 3
                    ' Buscamos la primera columna vacía en la fila del grupo
                    While ws.Cells(filaGrupo, col).Value IsNot Nothing
                        col += 1
                    End While
                    ' Si la encontramos la aprovechamos para añadir la hoja
                    ws.Cells(filaGrupo, col).Value = "'" & nombreHoja
                End If

                ' The group color is read from the tree before it is reloaded, so it reflects the
                ' group's sheets before this move.
                If TreeView1.Nodes.Count > 0 Then
                    Dim nodoRaiz As TreeNode = TreeView1.Nodes(0)

                    For Each nodoGrupo As TreeNode In nodoRaiz.Nodes
                        If nodoGrupo.Name.StartsWith("GRUPO_") AndAlso nodoGrupo.Text = nombreGrupoDestino Then
                            ' Color.Empty means the group has no shared color. WindowText then
                            ' acts as a marker meaning "leave the tab color unchanged".
                            If nodoGrupo.ForeColor <> Color.Empty Then
                                colorOriginalPestanaHoja = nodoGrupo.ForeColor
                            Else
                                colorOriginalPestanaHoja = SystemColors.WindowText
                            End If
                            Exit For
                        End If
                    Next
                End If

            End If

            ' Reloads the tree with the moved sheet selected, then syncs the tab order while
            ' reloads on activation are suppressed.
            CargarHojasEnArbol(nombreHoja)

            RecargarHojasOnClic = False
            SincronizarOrdenDePestañasEnExcel("")
            RecargarHojasOnClic = True

            Dim hojaMovida As Excel.Worksheet = libroActual.Sheets(nombreHoja)
            ' Gives the moved sheet the group's shared tab color only when the group had one.
            If colorOriginalPestanaHoja <> SystemColors.WindowText Then
                hojaMovida.Tab.Color = ColorTranslator.ToOle(colorOriginalPestanaHoja)
            End If
            hojaMovida.Activate()

        Catch ex As Exception
            MessageBox.Show("Error al reasignar la hoja de grupo: " & ex.Message, "Error")
        End Try

    End Sub


End Class

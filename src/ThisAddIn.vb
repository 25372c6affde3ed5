Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Threading.Tasks
Partial Public Class ThisAddIn
    ''' <summary>
    ''' One task pane per Excel window, keyed by the window handle. Two windows on the same workbook
    ''' get separate panes, and a handle gets a pane only once per session.
    ''' </summary>
    Private panelesPorVentana As New Dictionary(Of Integer, CustomTaskPane)
        ''' <summary>
        ''' Maps the value of GetHashCode on a worksheet object to the name last seen for it. The
        ''' rename reconciler treats an equal key as the same sheet.
        ''' </summary>
        Private inventarioHojasRAM As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Assigned when the first pane is created. OnUpdate monitoring starts only after that.
    ''' </summary>
    Private WithEvents ExcelCommandBars As CommandBars
    Private WithEvents XlApp As Excel.Application


    Private Sub ThisAddIn_Startup() Handles Me.Startup
        XlApp = Application
        ' AÑADIMOS EVENTOS PARA LOS CAMBIOS EN EL LIBRO
        AddHandler Application.NewWorkbook, AddressOf Application_NewWorkbook
        AddHandler Application.WorkbookOpen, AddressOf Application_WorkbookOpen
        AddHandler Application.WindowActivate, AddressOf Application_WindowActivate
        AddHandler Application.WorkbookBeforeClose, AddressOf Application_WorkbookBeforeClose
        AddHandler Application.WorkbookNewSheet, AddressOf Application_WorkbookNewSheet
        AddHandler Application.SheetBeforeDelete, AddressOf Application_SheetBeforeDelete
        AddHandler Application.SheetDeactivate, AddressOf Application_SheetDeactivate
        AddHandler Application.SheetActivate, AddressOf Application_SheetActivate

        ' Identificador de la máquina (sin WMI, como en Mono, queda vacío) y conexión, antes del primer panel
        Try
            CodMaqStr = GetNSDrSys()
        Catch ex As Exception
            Debug.WriteLine("No se pudo leer el identificador de la máquina: " & ex.Message)
        End Try
        ConexionInternet = TieneInternet()

        'AGREGAR PANELES INICIALES SI SE ABRA EXCEL DIRECTAMENTE
        Dim wnInicial As Window = Application.ActiveWindow
        ' A window already on screen at startup gets its pane here. Later windows get theirs from
        ' the open and new-workbook handlers.
        If wnInicial IsNot Nothing Then
            CrearPanelParaVentana(wnInicial)
        End If
        ' AGREGAMOS LOS EVENTOS PARA DETECTAR NOMBRE DE HOJAS
        AddHandler XlApp.SheetSelectionChange, AddressOf XlApp_SheetSelectionChange
        AddHandler XlApp.SheetChange, AddressOf XlApp_SheetChange
        AddHandler XlApp.WorkbookBeforeClose, AddressOf Application_WorkbookBeforeClose
    End Sub
    ''' <summary>
    ''' Crea el panel para la ventana indicada si todavía no existe uno en la sesión.
    ''' </summary>
    Public Sub CrearPanelParaVentana(Wn As Window)

        Try
            If Wn IsNot Nothing Then
                ' Hwnd identifies the window. It is the key used by every pane lookup in this
                ' class.
                Dim idVentana As Integer = Wn.Hwnd

                ' Obtener los mismos controles que se ocultan (Válido total para la sesión actual)
                ExcelCommandBars = Application.CommandBars


                ' Verificamos si es realmente la primera vez que se crea este panel en la sesión
                If Not panelesPorVentana.ContainsKey(idVentana) Then
                    Dim nuevoPanel As New MiPanelControl()
                    ' UltimoPanelCreado is overwritten for each new window, so it refers only to the
                    ' last pane created.
                    UltimoPanelCreado = CustomTaskPanes.Add(nuevoPanel, "MT Sheet Manager", Wn)

                    ' Roles Principales de Anclaje (Posición Nativa XML de Office)
                    UltimoPanelCreado.DockPosition = My.Settings.TaskPaneDockPosition

                    ' Asignación de Geometría Objetivo por Lado de Anclaje
                    If UltimoPanelCreado.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating Then ' Modo Flotante (Independiente)
                        Try
                        Catch ex As Exception
                            Debug.WriteLine("No se pudo posicionar la barra de comandos flotante: " & ex.Message)
                        End Try
                        ' En flotante se restauran el ancho y el alto guardados
                        UltimoPanelCreado.Width = My.Settings.TaskPaneWidth
                        UltimoPanelCreado.Height = My.Settings.TaskPaneHeight

                    Else
                        ' En modo encajado: pegado a la izquierda (0) o a la derecha (2) se restaura el ancho;
                        ' arriba o abajo se restaura el alto
                        If UltimoPanelCreado.DockPosition = MsoCTPDockPosition.msoCTPDockPositionLeft OrElse UltimoPanelCreado.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight Then
                            ' A docked pane restores only the dimension it controls. Setting Width
                            ' on a pane docked top or bottom throws.
                            UltimoPanelCreado.Width = My.Settings.TaskPaneWidth
                        Else
                            UltimoPanelCreado.Height = My.Settings.TaskPaneHeight
                        End If
                    End If
                    AddHandler UltimoPanelCreado.DockPositionChanged, AddressOf Panel_GeometryChanged
                    AddHandler nuevoPanel.SizeChanged, AddressOf MiControl_SizeChanged
                    ' These handlers are attached before Visible is set. Restoring visibility
                    ' raises VisibleChanged before this pane is in panelesPorVentana, so that handler
                    ' cannot yet find it for this window.
                    AddHandler UltimoPanelCreado.VisibleChanged, AddressOf Panel_VisibleStateChange

                    '--- Restaurar la Visibilidad Desde el XML de Configuración de Usuario ---
                    UltimoPanelCreado.Visible = My.Settings.VisibleOnLoad

                    ' Pasamos el libro actual al panel y lo agregamos al diccionario
                    nuevoPanel.ActualizarDatos(Wn.Parent)
                    ' Registered only after setup finishes. The ContainsKey check above depends on
                    ' this entry to avoid a second pane for the same handle.
                    panelesPorVentana.Add(idVentana, UltimoPanelCreado)
                    ' Al cerrarse la ventana se destruye su panel: sale de la colección y del diccionario
                    Dim panelDeLaVentana = UltimoPanelCreado
                    AddHandler nuevoPanel.Disposed, Sub()
                                                       CustomTaskPanes.Remove(panelDeLaVentana)
                                                       panelesPorVentana.Remove(idVentana)
                                                   End Sub
                End If
            End If
        Catch ex As Exception
            ' On failure, the window is left without a pane and the error is only written to debug
            ' output.
            Debug.WriteLine("Error al crear y restaurar panel: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Busca si en el diccionario hay un control vinculando a la ventana que se está usando en el momento.
    ''' </summary>
    ''' <returns></returns>
    Public Function ObtenerPanelDeVentanaActiva() As CustomTaskPane
        ' Returns Nothing when there is no active window, when the window has no pane, or when the
        ' window can no longer be reached through COM.
        Try
            Dim ventanaActual As Window = Application.ActiveWindow
            If ventanaActual IsNot Nothing Then
                Dim idVentana As Integer = ventanaActual.Hwnd
                If panelesPorVentana.ContainsKey(idVentana) Then
                    Return panelesPorVentana(idVentana)
                End If
            End If
        Catch ex As COMException
            Debug.WriteLine("La ventana ya no es accesible en memoria.")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Vigila los cambios de la barra de Excel: renombrados, cantidad, color y movimiento de pestañas.
    ''' </summary>
    Private Sub ExcelCommandBars_OnUpdate() Handles ExcelCommandBars.OnUpdate
        Try
            Dim libro As Workbook = XlApp.ActiveWorkbook
            If libro Is Nothing Then Return
            If Not Funciones.CargaAppInicial Then
                Dim hoja As Worksheet = TryCast(libro.ActiveSheet, Worksheet)
                If hoja Is Nothing Then Return
                Dim conteoActual As Integer
                ' SheetActivate stores the new active sheet's name before this runs. Only a real
                ' rename of the active tab makes the names differ, and simply switching tabs does
                ' not.
                If hoja.Name <> NombreHojaActiva Then
                    ' La pestaña activa cambió de nombre: actualizamos la hoja de configuración
                    If ExisteHojaFisica(libro, NOMBRE_HOJA_CONFIG) Then
                        Dim hojaConfig As Worksheet = DirectCast(libro.Sheets(NOMBRE_HOJA_CONFIG), Worksheet)
                        Dim lastRow As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(XlDirection.xlUp).Row
                        hojaConfig.Unprotect(SEC_HOJA_CONFIG)
                        ' Config layout: column A bounds the rows, and sheet names start in column
                        ' 3 and run right until the first empty cell. Names are matched ignoring
                        ' case.
                        For fila = 1 To lastRow
                            Dim col As Integer = 3
                            Dim celda As Range = DirectCast(hojaConfig.Cells(fila, col), Range)
                            While celda.Value IsNot Nothing
                                If CStr(celda.Value).ToLower() = NombreHojaActiva.ToLower() Then
                                    celda.Value = "'" & hoja.Name
                                    ' Exit For also ends the row loop, so only the first matching
                                    ' cell in the sheet is renamed.
                                    Exit For
                                End If
                                col += 1
                                celda = DirectCast(hojaConfig.Cells(fila, col), Range)
                            End While
                        Next
                        ' UserInterfaceOnly keeps the sheet locked for the user while letting code
                        ' write to it.
                        hojaConfig.Protect(SEC_HOJA_CONFIG, UserInterfaceOnly:=True, AllowFormattingCells:=False, AllowSorting:=False)
                    End If
                    NombreHojaActiva = hoja.Name
                    PermitirEventos = True
                    MensajeOrigenEvento = "Se renombró la pestaña"
                End If
                conteoActual = ContarHojasValidasEnLibro(libro)
                If conteoActual <> ConteoHojasActivo Then
                    ConteoHojasActivo = conteoActual
                    PermitirEventos = True
                    MensajeOrigenEvento = "Se alteró la estructura o cantidad de pestañas"
                End If
                ' Tab.Color is compared as a boxed Object. With the initial Nothing in
                ' ColorTabActiva, the first pass always counts as a colour change.
                If Not hoja.Tab.Color.Equals(ColorTabActiva) Then
                    ColorTabActiva = hoja.Tab.Color
                    PermitirEventos = True
                    MensajeOrigenEvento = "Se cambió el color de la pestaña"
                End If
                ' Tabs seen for the first time also count as moved. The reorder step therefore
                ' runs whenever the position history is rebuilt.
                If DetectarSiSeMovioPestaña(libro) Then
                    PermitirEventos = True
                    ReordenarBaseDatosOcultaPorMovimientoFisico(libro)
                    MensajeOrigenEvento = "Movimiento de pestaña detectado: Activando PermitirEventos = True"
                End If
            End If
            ' A successful export forces a refresh even when nothing changed on the tabs.
            If Not PermitirEventos And Funciones.ExportacionExitosa Then PermitirEventos = True
            If PermitirEventos Then
                ActualizarPanelDeLibroEspecifico(libro)
                ' At most one panel reload per OnUpdate pass, and the request is cleared
                ' afterwards.
                PermitirEventos = False
            End If
            ' The snapshot is retaken on every pass, so each change is reported once only.
            ActualizarEstadoPestañasActuales()
        Catch ex As Exception
            Debug.WriteLine("Error en monitoreo OnUpdate: " & ex.Message)
        End Try
    End Sub
    Private Sub Application_WorkbookOpen(Wb As Workbook)
        ' The first window of the opened workbook gets the pane. When the workbook has no windows,
        ' the active window is used only if it belongs to it.
        If Wb.Windows.Count > 0 Then
            CrearPanelParaVentana(Wb.Windows(1))
        Else
            Dim wn As Window = Application.ActiveWindow
            If wn IsNot Nothing AndAlso wn.Parent Is Wb Then
                CrearPanelParaVentana(wn)
            End If
        End If
    End Sub

    Private Sub Application_NewWorkbook(Wb As Workbook)
        Dim Wn = Application.ActiveWindow
        If Wn IsNot Nothing AndAlso Wn.Parent Is Wb Then
            CrearPanelParaVentana(Wn)
        End If

    End Sub
    ''' <summary>
    ''' Se ejecuta al activar una ventana; sincroniza el botón de la cinta con la visibilidad de su panel
    ''' </summary>
    Private Sub Application_WindowActivate(Wb As Workbook, Wn As Window)
        ' Otro libro activo: se toma la foto de sus pestañas para que OnUpdate no lo confunda con un renombrado
        ActualizarEstadoPestañasActuales()
        ' The ribbon toggle reflects the pane of the window just activated. It is left unchanged
        ' for windows without a pane.
        Dim panelActual = ObtenerPanelDeVentanaActiva()
        If panelActual IsNot Nothing Then
            Globals.Ribbons.MiRibbon.btnMostrarOcultar.Checked = panelActual.Visible
        End If
    End Sub

    Private Sub Application_WorkbookBeforeClose(Wb As Workbook, ByRef Cancel As Boolean)
        Try
            ' Buscamos el panel del libro que se va a cerrar
            For Each kvp In panelesPorVentana
                Dim auxPanel = kvp.Value
                If auxPanel IsNot Nothing AndAlso auxPanel.Control IsNot Nothing Then

                    Dim contenedor As MiPanelControl = DirectCast(auxPanel.Control, MiPanelControl)

                    ' Verificamos por el objeto libro (Wb) lanzado por el evento de Excel
                    If contenedor.ObtenerLibroAsignado() Is Wb Then
                        ' Persistimos la bandera actual justo al descargar la ventana por X
                        Try
                            ' VisibleOnLoad is one global flag, so the workbook closed last
                            ' decides whether panes start visible.
                            My.Settings.VisibleOnLoad = auxPanel.Visible
                            My.Settings.Save()
                        Catch
                        End Try
                    End If
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("Error en BeforeClose: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Se ejecuta cuando el panel cambia de visibilidad (Se muestra u Oculta por alguna vía).
    ''' </summary>
    Private Sub Panel_VisibleStateChange(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim paneUsado = ObtenerPanelDeVentanaActiva()
            If paneUsado IsNot Nothing Then
                ' --- Desactivamos momentáneamente el reseteo instantáneo al recargar por clic en otra hoja ---
                Globals.ThisAddIn.Application.CommandBars("Worksheet Menu Bar").Enabled = True
                ' Sincronizamos estado firme del botón de cinta al cambiar el Checked
                Globals.Ribbons.MiRibbon.btnMostrarOcultar.Checked = paneUsado.Visible

                ' Persistimos en caliente la visibilidad apenas el usuario la altera
                My.Settings.VisibleOnLoad = paneUsado.Visible
                My.Settings.Save()
                ' The menu bar is forced on while settings are saved. Afterwards it is set from
                ' RecargarHojasOnClic.
                Globals.ThisAddIn.Application.CommandBars("Worksheet Menu Bar").Enabled = Funciones.RecargarHojasOnClic
            End If
        Catch ex As Exception
            Debug.WriteLine("Error en VisibleStateChange: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Se ejecuta si se hace duplicado de hojas o crear nueva hoja
    ''' </summary>
    Private Sub Application_WorkbookNewSheet(ByVal Wb As Workbook, ByVal Sh As Object)
        Dim nuevaHoja As Worksheet = TryCast(Sh, Worksheet)
        ' Una hoja de gráfico nueva no sale en el panel
        If nuevaHoja Is Nothing Then Return
        ' Assigning False removes the tab colour, so a duplicated sheet does not carry its
        ' source's colour into the tree.
        nuevaHoja.Tab.Color = False
        ' Sheets.Count here includes ___ConfigTree when it exists, while ContarHojasValidasEnLibro
        ' excludes it.
        ConteoHojasActivo = Wb.Sheets.Count
        PermitirEventos = True
        Dim UltimaHoja As Object = Wb.Sheets(Wb.Sheets.Count)
        ' New and duplicated sheets always end up after the current last sheet.
        nuevaHoja.Move(After:=UltimaHoja)
        MensajeOrigenEvento = "Se creó o duplicó una pestaña"
        ActualizarPanelDeLibroEspecifico(Wb)
    End Sub
    ''' <summary>
    ''' Antes de borrar una hoja sincroniza el orden de pestañas y, tras una breve espera,
    ''' la purga de la configuración y refresca el panel del libro.
    ''' </summary>
    Private Sub Application_SheetBeforeDelete(ByVal Sh As Object)
        Try

            If Sh IsNot Nothing AndAlso TypeOf Sh Is Worksheet Then


                Dim HojaEliminada As Worksheet = DirectCast(Sh, Worksheet)
                Dim libro As Workbook = DirectCast(HojaEliminada.Parent, Workbook)
                Dim nombreHoja As String = HojaEliminada.Name

                For Each kvp In panelesPorVentana
                    Dim paneUsado = kvp.Value
                    If paneUsado IsNot Nothing AndAlso paneUsado.Control IsNot Nothing Then
                        Dim contenedor As MiPanelControl = DirectCast(paneUsado.Control, MiPanelControl)

                        If contenedor.ObtenerLibroAsignado() Is libro Then
                            ' Tab order is synced into the deleted sheet's workbook pane while the
                            ' sheet is still present.
                            contenedor.SincronizarOrdenDePestañasEnExcel(nombreHoja)
                            Exit For
                        End If
                    End If

                Next

                ' While this event runs, the sheet still exists. Its name is captured now, and the
                ' purge is deferred for a short wait. The continuation runs on a thread-pool
                ' thread, not on Excel's UI thread.
                Task.Delay(150).ContinueWith(Sub()
                                                 Dim ctrlAsignado As System.Windows.Forms.Control = Nothing
                                                 For Each kvp In panelesPorVentana
                                                     Dim paneUsado = kvp.Value
                                                     If paneUsado IsNot Nothing AndAlso paneUsado.Control IsNot Nothing Then

                                                         ' Any pane whose handle exists will do, even one
                                                         ' from another workbook. It only serves as the
                                                         ' target for marshalling the purge back to the UI
                                                         ' thread.
                                                         If paneUsado.Control.IsHandleCreated Then
                                                             ctrlAsignado = paneUsado.Control
                                                             Exit For ' Encontramos un control compatible y abierto, salimos del ciclo
                                                         End If
                                                     End If
                                                 Next
                                                 ' When no pane has a handle, the purge runs directly
                                                 ' on the pool thread, and the panel is not refreshed
                                                 ' afterwards.
                                                 If ctrlAsignado Is Nothing Then
                                                     For Each kvp In panelesPorVentana
                                                         Dim paneUsado = kvp.Value
                                                         If paneUsado IsNot Nothing AndAlso paneUsado.Control IsNot Nothing Then

                                                             Dim contenedor As MiPanelControl = DirectCast(paneUsado.Control, MiPanelControl)
                                                             If contenedor.ObtenerLibroAsignado() Is libro Then
                                                                 contenedor.PurgarHojaEliminadaDeConfiguracion(nombreHoja)
                                                                 Exit For
                                                             End If
                                                         End If
                                                     Next
                                                 Else


                                                     ctrlAsignado.BeginInvoke(Sub()

                                                                                  For Each kvp In panelesPorVentana
                                                                                      Dim paneUsado = kvp.Value
                                                                                      If paneUsado IsNot Nothing AndAlso paneUsado.Control IsNot Nothing Then
                                                                                          Dim contenedor As MiPanelControl = DirectCast(paneUsado.Control, MiPanelControl)
                                                                                          If contenedor.ObtenerLibroAsignado() Is libro Then
                                                                                              contenedor.PurgarHojaEliminadaDeConfiguracion(nombreHoja)
                                                                                              Exit For
                                                                                          End If
                                                                                      End If
                                                                                  Next

                                                                                  ActualizarPanelDeLibroEspecifico(libro)
                                                                              End Sub)
                                                 End If
                                             End Sub)

            End If
        Catch ex As Exception

            Debug.WriteLine("Error en BeforeDelete unificado: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Se ejecuta cuando se deja de trabajar en una hoja
    ''' </summary>
    Private Sub Application_SheetDeactivate(ByVal Sh As Object)
        ' The workbook of the sheet being left is reloaded only when RecargarHojasOnClic is set.
        ActualizarDesdeObjetoHoja(Sh)
    End Sub
    ''' <summary>
    ''' Se ejecuta cuando una hoja pasa a ser la activa
    ''' </summary>
    Private Sub Application_SheetActivate(ByVal Sh As Object)

        Dim hoja As Worksheet = TryCast(Sh, Worksheet)
        If hoja IsNot Nothing Then
            ' Snapshot for OnUpdate. Taken here, it keeps a tab switch from being read as a
            ' rename.
            NombreHojaActiva = hoja.Name
            ColorTabActiva = hoja.Tab.Color
            If Funciones.RecargarHojasOnClic Then PermitirEventos = True

            MensajeOrigenEvento = "Cambio de pestaña activa"
        End If


    End Sub

    ''' <summary>
    ''' Si se le da CLIC a otra Hoja, se actualiza el panel del libro de la hoja que se deja
    ''' </summary>
    Private Sub ActualizarDesdeObjetoHoja(ByVal Sh As Object)
        Try


            If Sh IsNot Nothing Then

                If TypeOf Sh Is Worksheet Then
                    Dim hojaActual As Worksheet = DirectCast(Sh, Worksheet)


                    ' The config sheet never triggers a panel reload.
                    If hojaActual.Name = NOMBRE_HOJA_CONFIG Then Return
                    Dim libro As Workbook = DirectCast(hojaActual.Parent, Workbook)
                    If Funciones.RecargarHojasOnClic Then ActualizarPanelDeLibroEspecifico(libro)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine("Error al procesar cambio de hoja: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Función que obtiene el libro sobre la cual existe cambios para actualizar el panel que corresponde a este libro, así se evita actualizar paneles 
    ''' que no tienen nada que ver con el cambio actual, reduce con mucho esto el consumo generalizado de RAM  si se tienen varias ventanas abiertas de Excel
    ''' </summary>
    ''' <param name="Wb"></param>
    Private Sub ActualizarPanelDeLibroEspecifico(Wb As Workbook)
        ' Renames are reconciled into the config sheet before the tree is redrawn, so the tree
        ' shows current names.
        Try
            If Wb IsNot Nothing Then

                ' Ejecutamos el Reconciliador Físico de Nombres antes de dibujar el TreeView
                DetectarYReconciliarRenombradosDesdeBarraExcel(Wb)

                For Each kvp In panelesPorVentana
                    Dim panelActual As CustomTaskPane = kvp.Value
                    If panelActual IsNot Nothing AndAlso panelActual.Control IsNot Nothing Then
                        Dim contenedor As MiPanelControl = DirectCast(panelActual.Control, MiPanelControl)

                        ' Filtramos para actualizar solo el panel que pertenece a la ventana cambiada
                        If contenedor.ObtenerLibroAsignado() Is Wb Then
                            Dim hojaSeleccionada As Worksheet = Nothing
                            Dim NombreHojaActivaAproximada As String = ""
                            Try
                                ' A chart sheet as the active sheet makes the cast fail, and the
                                ' tree is then loaded with no active name.
                                hojaSeleccionada = DirectCast(Wb.ActiveSheet, Worksheet)

                                If hojaSeleccionada IsNot Nothing Then
                                    NombreHojaActivaAproximada = hojaSeleccionada.Name
                                End If
                            Catch
                                NombreHojaActivaAproximada = ""
                            End Try

                            contenedor.CargarHojasEnArbol(NombreHojaActivaAproximada)
                            ' --- Restaurar el Botón de Mostrar u Ocultar ---
                            If Application.ActiveWindow IsNot Nothing Then
                                ' The ribbon button follows the pane only when that pane belongs
                                ' to the active window.
                                If kvp.Key = Application.ActiveWindow.Hwnd Then
                                    Globals.Ribbons.MiRibbon.btnMostrarOcultar.Checked = panelActual.Visible
                                End If
                            End If
                            ' Detenemos el bucle ya que encontramos al controlador de este libro
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Debug.WriteLine("Error crítico en ActualizarPanelDeLibroEspecifico: " & ex.Message)
        End Try
    End Sub

    Private Sub Panel_GeometryChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' sender is only cast. SalvarGeometriaPanel saves the active window's pane, not the
        ' argument.
        SalvarGeometriaPanel(DirectCast(sender, CustomTaskPane))
    End Sub
    ''' <summary>
    ''' Subrutina puente. Evalúa la visibilidad y escribe las coordenadas o geometría en My.Settings
    ''' </summary>
    Private Sub SalvarGeometriaPanel(panel As CustomTaskPane)
        Try
            ' Recuperamos siempre nuestro panel desde el motor centralizado
            Dim PanelRecuperado As CustomTaskPane = ObtenerPanelDeVentanaActiva()

            If PanelRecuperado IsNot Nothing Then
                ' Salvaguarda condicional: Solo guarda si está visible y sus dimensiones son válidas
                If PanelRecuperado.Visible AndAlso PanelRecuperado.Width > 50 Then
                    ' Geometry is stored once for all windows, and the last pane saved wins.
                    My.Settings.TaskPaneDockPosition = PanelRecuperado.DockPosition
                    My.Settings.TaskPaneWidth = PanelRecuperado.Width
                    My.Settings.TaskPaneHeight = PanelRecuperado.Height
                    My.Settings.Save()
                End If
            End If

        Catch ex As Exception
            Debug.WriteLine("Error al guardar geometría del panel: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Manejador de evento vinculado al cambio físico de tamaño de la interfaz para capturar ajustes del cursor.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MiControl_SizeChanged(sender As Object, e As EventArgs)
        Try

            Dim control As MiPanelControl = DirectCast(sender, MiPanelControl)
            If control Is Nothing Then Return


            ' Resizes before ActualizarDatos has assigned a workbook are ignored, and this
            ' includes the ones raised during pane creation.
            Dim libro As Workbook = control.ObtenerLibroAsignado()

            If libro IsNot Nothing Then
                For Each kvp In panelesPorVentana
                    Dim panelActual As CustomTaskPane = kvp.Value
                    If panelActual IsNot Nothing AndAlso panelActual.Control Is control Then

                        SalvarGeometriaPanel(panelActual)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Debug.WriteLine("Error controlado en SizeChanged multi-ventana: " & ex.Message)


        End Try
    End Sub


    ''' <summary>
    ''' Obtiene el número de serie del disco físico que contiene la unidad del sistema,
    ''' usado para la activación del producto
    ''' </summary>
    ''' <returns></returns>
    Public Function GetNSDrSys() As String
        ' Walks from each disk drive to its partitions, and from each partition to its logical
        ' disks. The serial kept is that of the disk holding the system drive. Members are
        ' late-bound.
        Dim wmi = GetObject("winmgmts:\\.\root\cimv2")
        Dim oDisks = wmi.ExecQuery("SELECT * FROM Win32_DiskDrive")
        Dim oDevice, oPartition, oPartitions, oDisk, oDisks2
        Dim deviceId, query As String
        ' The first two characters of the Program Files path give the system drive letter. For
        ' example, C:\Program Files gives C:.
        Dim sysdrive = Registry.GetValue(
            "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion",
            "ProgramFilesDir", "").Substring(0, 2)
        Dim strsr = ""
        For Each oDevice In oDisks
            ' A WMI object path needs each backslash doubled. For example, \\.\PHYSICALDRIVE0
            ' becomes \\\\.\\PHYSICALDRIVE0.
            deviceId = Replace(oDevice.DeviceID, "\", "\\")
            query = "ASSOCIATORS OF {" &
            "Win32_DiskDrive.DeviceID=" &
            Chr(34) & deviceId & Chr(34) & "} WHERE " &
            "AssocClass = Win32_DiskDriveToDiskPartition"

            oPartitions = wmi.ExecQuery(query)
            For Each oPartition In oPartitions
                query = "ASSOCIATORS OF {Win32_DiskPartition.DeviceID=" &
                Chr(34) & oPartition.DeviceID & Chr(34) & "} WHERE " &
                "AssocClass = Win32_LogicalDiskToPartition"

                oDisks2 = wmi.ExecQuery(query)
                For Each oDisk In oDisks2
                    ' There is no early exit, so the last matching disk wins. An empty string is
                    ' returned when none matches.
                    If oDisk.DeviceID = sysdrive Then strsr = oDevice.SerialNumber
                Next
            Next
        Next
        Return strsr
    End Function

    Public Function TieneInternet() As Boolean
        Try
            ' Any exception, such as a failed name lookup, is reported as no connection.
            Return My.Computer.Network.Ping(My.Settings.ServidorConexionInternet)
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Esta función se usa para alivianar las tareas de propagar los cambios de visibilidad en los paneles 
    ''' abiertos actualmente, esto lo hace siguiendo la misma arquitectura moderna con panelesPorVentana y controles inyectados a través de eventos nativos aislados, 
    ''' asegurando la memoria RAM estable de las ventanas activas y eliminando la parada total de la interfaz de usuario (UI). 
    ''' </summary>
    ''' <param name="activarprueba"></param>
    Public Sub OcultarBotonEnTodosLosPanelesActivos(activarprueba As Integer)
        Try
            ' Recorremos de forma directa nuestra variable global inyectada por eventos nativos
            For Each kvp In panelesPorVentana
                Dim panelActual = kvp.Value
                If panelActual IsNot Nothing AndAlso panelActual.Control IsNot Nothing Then

                    ' Extraemos el control interno nativo del panel
                    Dim control As MiPanelControl = DirectCast(panelActual.Control, MiPanelControl)

                    ' Encapsulamos la ejecución de cada hilo visual de forma asíncrona (BeginInvoke)
                    ' esto evita que el Excel se congele o arroje el error 80010108 dictado al modificar controles visuales 
                    ' en subprocesos secundarios o en segundo plano (como los torrentes de watchers de Excel)
                    control.BeginInvoke(Sub()
                                            Try
                                                control.EstablecerVisibilidadBotonObjetivo(activarprueba)
                                            Catch
                                                ' Si el control estaba siendo eliminado en paralelo por el usuario, 
                                                ' la excepción queda segura y silenciosa.
                                            End Try
                                        End Sub)
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("Error al propagar la visibilidad: " & ex.Message)
        End Try
    End Sub


    Private Sub XlApp_SheetSelectionChange(Sh As Object, Target As Range)
        ' Selecting or editing cells drops any refresh not yet run by OnUpdate, so ordinary
        ' editing does not reload the tree.
        PermitirEventos = False
    End Sub

    Private Sub XlApp_SheetChange(Sh As Object, Target As Range)
        MensajeOrigenEvento = "Se Edito una celda"
        PermitirEventos = False

    End Sub
    Private Sub RegistrarMotivoDeActualizacion(Razon As String)
        Debug.WriteLine("Actualizado por: " & Razon)
    End Sub

    Private Sub DetectarYReconciliarRenombradosDesdeBarraExcel(Wb As Workbook)
        If Wb Is Nothing Then Return
        Try
            Dim hojaConfig As Worksheet = Nothing
            If ExisteHojaFisica(Wb, NOMBRE_HOJA_CONFIG) Then
                hojaConfig = DirectCast(Wb.Sheets(NOMBRE_HOJA_CONFIG), Worksheet)
            Else
                Return
            End If

            If hojaConfig IsNot Nothing Then
                Dim lastRow As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(XlDirection.xlUp).Row
                Dim cambioDetectado As Boolean = False
                ' Recorremos todas las hojas de Excel en el libro
                For Each hoja As Worksheet In Wb.Worksheets
                    ' Saltamos la hoja de configuración
                    If hoja.Name = NOMBRE_HOJA_CONFIG Then Continue For
                    ' --- SEGURO NATIVO DE RAM ANTES DE RECURRIR AL INVENTARIO ---
                    Dim claveObjetoEnRAM As Integer = hoja.GetHashCode()
                    Dim nombreActual As String = hoja.Name
                    ' The first time a sheet is seen, it is only recorded. A rename is recognised
                    ' only on a later pass, when the stored name differs from the current one,
                    ' ignoring case.
                    If inventarioHojasRAM.ContainsKey(claveObjetoEnRAM) Then
                        Dim nombreGuardadoEnInventario As String = inventarioHojasRAM(claveObjetoEnRAM)

                        ' Comparación física real: ¿Esta hoja conserva el nombre que veníamos siguiendo?
                        If nombreGuardadoEnInventario.ToLower() <> nombreActual.ToLower() Then

                            ' Events are switched off so that writing to the config sheet does not
                            ' re-enter the SheetChange and OnUpdate logic. They are switched back
                            ' on here and in the Catch block.
                            Application.EnableEvents = False
                            hojaConfig.Unprotect(SEC_HOJA_CONFIG)
                            cambioDetectado = False
                            ' Actualizamos físicamente la hoja oculta para que que cuadre con la hoja
                            For fila = 1 To lastRow
                                ' Buscamos columna por columna la coincidencia
                                Dim col As Integer = 3
                                While hojaConfig.Cells(fila, col).Value IsNot Nothing
                                    If CStr(hojaConfig.Cells(fila, col).Value).ToLower() = nombreGuardadoEnInventario.ToLower() Then
                                        hojaConfig.Cells(fila, col).Value = "'" & nombreActual
                                        cambioDetectado = True
                                        Exit While
                                    End If
                                    col += 1
                                End While

                                ' Only the first matching cell of each renamed sheet is rewritten.
                                If cambioDetectado Then Exit For
                            Next


                            hojaConfig.Protect(SEC_HOJA_CONFIG, UserInterfaceOnly:=True, AllowFormattingCells:=False, AllowSorting:=False)


                            ' The inventory takes the new name even when no config cell matched.
                            ' The same rename is not retried.
                            inventarioHojasRAM(claveObjetoEnRAM) = nombreActual
                            Application.EnableEvents = True
                        End If
                    Else
                        ' Si la hoja aún no está en el inventario de RAM, la registramos
                        inventarioHojasRAM.Add(claveObjetoEnRAM, nombreActual)

                    End If
                Next
            End If
        Catch ex As Exception
            Application.EnableEvents = True
            Debug.WriteLine("Error en reconciliador por inventario de objetos: " & ex.Message)
        End Try

    End Sub
    'Variables locales a esta sesión
    Private NombreHojaActiva As String = ""
    Private ConteoHojasActivo As Integer = 0
    Private ColorTabActiva As Object = Nothing
    ''' <summary>
    ''' Starting True makes the first OnUpdate pass reload the panel.
    ''' </summary>
    Private PermitirEventos As Boolean = True
    Private MensajeOrigenEvento As String
    ' 👇 Metodo para asegurar estado actual en tiempo de ejecución sin activar eventos
    Private Sub ActualizarEstadoPestañasActuales()

        Try
            ' Solo tomamos la fotografía del estado actual sin disparar actualizaciones
            ' porque el WorkbookOpen o NewWorkbook se encargarán de la reconstrucción completa de la pestaña
            If XlApp.ActiveWorkbook IsNot Nothing Then
                ConteoHojasActivo = ContarHojasValidasEnLibro(XlApp.ActiveWorkbook)

                If XlApp.ActiveSheet IsNot Nothing Then
                    ' With a chart sheet active, the cast gives Nothing and the next line throws.
                    ' The count is still updated, but the name and colour keep their old values.
                    Dim hojaActiva As Worksheet = TryCast(XlApp.ActiveSheet, Worksheet)
                    NombreHojaActiva = hojaActiva.Name

                    ' El color se guarda como Object
                    ColorTabActiva = hojaActiva.Tab.Color
                End If
            End If
        Catch
            ' Ignora bloqueos accidentales al dejar el proceso en blanco
        End Try

    End Sub
    Private Function ExisteHojaFisica(libroActualExcel As Workbook, nombreHoja As String) As Boolean

        ' Sin libro no puede existir la hoja

        If libroActualExcel Is Nothing Then Return False

        ' Names are trimmed and compared ignoring case. Other checks in this class compare against
        ' "___ConfigTree" exactly.
        For Each hoja As Worksheet In libroActualExcel.Worksheets

            ' Quitamos espacios por error de usuario
            Dim nombreReal As String = hoja.Name.Trim()

            ' Comparamos estrictamente sin importar mayúsculas o minúsculas

            If nombreReal.Equals(nombreHoja.Trim, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If

        Next
        Return False
    End Function
    ''' <summary>
    ''' History of each sheet's tab position, keyed by lowercase name. It is a single dictionary for
    ''' all workbooks, not one per workbook. Example with tabs A, B, C at 1, 2, 3: dragging C to the
    ''' front gives C=1, A=2, B=3, so the function returns True. Renaming B to D adds a fourth key
    ''' while only three tabs are counted, so the history is cleared and False is returned. The next
    ''' pass then sees every tab as new and returns True.
    ''' </summary>
    Private _historialIndicesExcel As New Dictionary(Of String, Integer)
    Private ReadOnly frmActivacion As New FrmActivacion()
    ''' <summary>
    ''' Compara el orden actual contra el registro de índices nativos de las hojas, de esta forma ya no importa los renombrados de
    ''' cualquier hoja de excel, se basa estrictamente en si alguna pestaña cambió de posición,
    ''' sin contar la hoja de base ___ConfigTree.
    ''' </summary>
    ''' <param name="Wb"></param>
    ''' <returns></returns>
    Private Function DetectarSiSeMovioPestaña(Wb As Workbook) As Boolean
        If Wb Is Nothing Then Return False
        Try
            Dim movimientoDetectadoFisicamente As Boolean = False
            Dim contadorPestañasActuales As Integer = 0
            For Each wsActual As Worksheet In Wb.Worksheets
                ' Saltamos la hoja de base de datos técnica oculta por completo
                If wsActual.Name = NOMBRE_HOJA_CONFIG Then Continue For
                contadorPestañasActuales += 1
                Dim clave As String = wsActual.Name.ToLower()
                ' Index counts every sheet, including ___ConfigTree. Moving the config sheet
                ' therefore shifts the indexes of the tabs after it.
                Dim indiceNativoExcel As Integer = wsActual.Index
                If _historialIndicesExcel.ContainsKey(clave) Then
                    ' Si en nuestro registro el índice no ha cambiado, la pestaña no se ha movido espacialmente
                    If _historialIndicesExcel(clave) <> indiceNativoExcel Then
                        movimientoDetectadoFisicamente = True
                    End If

                    _historialIndicesExcel(clave) = indiceNativoExcel
                Else
                    ' Se ubico un alguna hoja nueva
                    _historialIndicesExcel.Add(clave, indiceNativoExcel)
                    movimientoDetectadoFisicamente = True
                End If
            Next
            ' When the stored key count differs from the counted tabs, the history no longer
            ' describes this workbook. This happens after a rename, a delete or a switch to
            ' another workbook. The history is then cleared and no move is reported for this pass.
            If _historialIndicesExcel.Count <> contadorPestañasActuales Then

                _historialIndicesExcel.Clear()
                Return False
            End If
            Return movimientoDetectadoFisicamente
        Catch ex As Exception

            Debug.WriteLine("Error en validador por índice nativo: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Every config row with more than one name is rewritten in current tab order. Names with no
    ''' tab sort last, with key 999. OrderBy is stable, so they keep their relative order.
    ''' </summary>
    Private Sub ReordenarBaseDatosOcultaPorMovimientoFisico(Wb As Workbook)
        Try
            If ExisteHojaFisica(Wb, NOMBRE_HOJA_CONFIG) Then

                Dim hojaConfig As Worksheet = DirectCast(Wb.Sheets(NOMBRE_HOJA_CONFIG), Worksheet)
                hojaConfig.Unprotect(SEC_HOJA_CONFIG)
                Dim lastRow As Integer = hojaConfig.Cells(hojaConfig.Rows.Count, 1).End(XlDirection.xlUp).Row

                Dim indicesActuales As New Dictionary(Of String, Integer)
                For Each wsActual As Worksheet In Wb.Worksheets
                    ' Saltamos la hoja de base de datos técnica oculta por completo
                    If wsActual.Name = NOMBRE_HOJA_CONFIG Then Continue For

                    ' Add would throw on a duplicate key. Excel sheet names are unique ignoring
                    ' case, so the lowercased keys do not collide.
                    indicesActuales.Add(wsActual.Name.ToLower(), wsActual.Index)
                Next
                Application.EnableEvents = False
                For i = 1 To lastRow
                    Dim nodosFila As New List(Of String)
                    Dim c = 3

                    ' Compilamos el arreglo horizontal desplazado de nombres de hojas

                    While hojaConfig.Cells(i, c).Value IsNot Nothing
                        nodosFila.Add(hojaConfig.Cells(i, c).Value)
                        c += 1
                    End While
                    'Reodenamos los nombres de las hojas escanaeados para mantener ordenado en orden de las pestañas la hoja ___configTree
                    If nodosFila.Count > 1 Then
                        Dim nodosOrdenados = nodosFila.OrderBy(Function(h)
                                                                   If indicesActuales.ContainsKey(h.ToLower()) Then
                                                                       Return indicesActuales(h.ToLower())
                                                                   End If
                                                                   Return 999
                                                               End Function).ToList()


                        c = 3


                        For Each hijo In nodosOrdenados
                            hojaConfig.Cells(i, c).Value = "'" & hijo
                            c += 1
                        Next
                    End If
                Next
                hojaConfig.Protect(SEC_HOJA_CONFIG, UserInterfaceOnly:=True, AllowFormattingCells:=False, AllowSorting:=False)
            End If
        Catch ex As Exception
            Debug.WriteLine("Error en reordenador aislado: " & ex.Message)
        Finally

            ' Finally turns events back on even when the config sheet is absent or a write fails.
            Application.EnableEvents = True
        End Try
    End Sub
    ''' <summary>
    ''' Chart sheets and a sheet named exactly ___ConfigTree are left out of the count.
    ''' </summary>
    Private Function ContarHojasValidasEnLibro(Wb As Workbook) As Integer
        Dim contador As Integer = 0
        If Wb IsNot Nothing Then


            For Each hoja As Worksheet In Wb.Worksheets


                ' Excluye la hoja oculta
                If hoja.Name <> NOMBRE_HOJA_CONFIG Then
                    contador += 1
                End If
            Next

        End If
        Return contador
    End Function
    ''' <summary>
    ''' Propaga el estado de visibilidad de hojas ocultas a todos los paneles abiertos
    ''' panelesPorVentana dictionary, siguiendo  el mismo patrón de tus callbacks de BeginInvoke
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SincronizarEstadoHojasOcultasEnTodosLosPaneles(mostrarOcultas As Boolean)
        Try
            ' Recorremos de forma directa nuestra variable Dictionary sin necesidad de abrir ventanas por cada hoja
            For Each kvp In panelesPorVentana
                Dim panelActual = kvp.Value

                If panelActual IsNot Nothing AndAlso panelActual.Control IsNot Nothing Then

                    Dim contenedor As MiPanelControl = DirectCast(panelActual.Control, MiPanelControl)

                    ' Encapsulamos la ejecución en BeginInvoke para refrescar de forma segura el TreeView
                    ' de cada panel sin saturar el hilo principal de la interfaz gráfica
                    If contenedor.IsHandleCreated Then
                        contenedor.BeginInvoke(Sub()
                                                   Try
                                                       Dim hojaTextoSeleccionada As String = ""


                                                       ' The selection is kept only if its sheet still
                                                       ' exists and is visible. Otherwise the last visible
                                                       ' sheet the control remembers is reselected.
                                                       If contenedor.TreeView1.SelectedNode IsNot Nothing AndAlso contenedor.TreeView1.SelectedNode.Name = "HOJA" Then
                                                           Dim textoNodo As String = contenedor.TreeView1.SelectedNode.Text

                                                           ' LA ULTIMA VALIDACION Antes del redibujo forzado
                                                           ' Solo conservamos el texto de la hoja seleccionada si sigue visible;
                                                           ' de lo contrario, pasará vacío
                                                           If contenedor.ExisteHojaFisica(textoNodo) Then
                                                               Dim objHoja As Worksheet = DirectCast(contenedor.libroActual.Sheets(textoNodo), Worksheet)
                                                               If objHoja.Visible = XlSheetVisibility.xlSheetVisible Then
                                                                   hojaTextoSeleccionada = textoNodo
                                                               End If
                                                           End If
                                                       End If
                                                       If String.IsNullOrEmpty(hojaTextoSeleccionada) Then
                                                           hojaTextoSeleccionada = contenedor.UltimoNombreHojaVisibleSeleccionado
                                                       End If
                                                       contenedor.MostrarHojasOcultasEnArbol = mostrarOcultas
                                                       contenedor.CargarHojasEnArbol(hojaTextoSeleccionada)

                                                       If Not String.IsNullOrEmpty(hojaTextoSeleccionada) Then
                                                           contenedor.ActualizarReferenciaUltimoNodoPorTexto(hojaTextoSeleccionada)
                                                       End If
                                                   Catch
                                                   End Try
                                               End Sub)
                    Else
                        Try
                            contenedor.MostrarHojasOcultasEnArbol = mostrarOcultas
                        Catch
                        End Try
                    End If

                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("Error al propagar la sincronización de hojas ocultas via panelesPorVentana: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Propaga el estado de resalte a todos los paneles abiertos
    ''' panelesPorVentana dictionary, siguiendo  el mismo patrón de tus callbacks de BeginInvoke
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SincronizarResalteEnTodosLosPaneles(OpcionResalteParaNombresHojasStr As String)
        Try
            ' Recorremos de forma directa nuestra variable Dictionary sin necesidad de abrir ventanas por cada hoja
            For Each kvp In panelesPorVentana
                Dim panelActual = kvp.Value

                If panelActual IsNot Nothing AndAlso panelActual.Control IsNot Nothing Then

                    Dim contenedor As MiPanelControl = DirectCast(panelActual.Control, MiPanelControl)

                    ' Encapsulamos la ejecución en BeginInvoke para refrescar de forma segura el TreeView
                    ' de cada panel sin saturar el hilo principal de la interfaz gráfica
                    If contenedor.IsHandleCreated Then
                        contenedor.BeginInvoke(Sub()
                                                   Try
                                                       Dim hojaTextoSeleccionada As String = ""


                                                       If contenedor.TreeView1.SelectedNode IsNot Nothing AndAlso contenedor.TreeView1.SelectedNode.Name = "HOJA" Then
                                                           Dim textoNodo As String = contenedor.TreeView1.SelectedNode.Text

                                                           If contenedor.ExisteHojaFisica(textoNodo) Then
                                                               Dim objHoja As Worksheet = DirectCast(contenedor.libroActual.Sheets(textoNodo), Worksheet)
                                                               If objHoja.Visible = XlSheetVisibility.xlSheetVisible Then
                                                                   hojaTextoSeleccionada = textoNodo
                                                               End If
                                                           End If
                                                       End If
                                                       If String.IsNullOrEmpty(hojaTextoSeleccionada) Then
                                                           ' Recuperamos el último nodo conocido aprovechando la propiedad 
                                                           ' ya configurada en el control
                                                           hojaTextoSeleccionada = contenedor.UltimoNombreHojaVisibleSeleccionado
                                                       End If
                                                       contenedor.OpcionResalteParaNombresHojas = OpcionResalteParaNombresHojasStr
                                                       contenedor.CargarHojasEnArbol(hojaTextoSeleccionada)
                                                       If Not String.IsNullOrEmpty(hojaTextoSeleccionada) Then
                                                           contenedor.ActualizarReferenciaUltimoNodoPorTexto(hojaTextoSeleccionada)
                                                       End If
                                                   Catch
                                                   End Try
                                               End Sub)
                    Else
                        Try
                            contenedor.OpcionResalteParaNombresHojas = OpcionResalteParaNombresHojasStr
                        Catch
                        End Try
                    End If

                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("Error al propagar la sincronización de resalte via panelesPorVentana: " & ex.Message)
        End Try
    End Sub


    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
        ' Nota: Note que Outlook ya no provoca el evento Shutdown. Consulte https://go.microsoft.com/fwlink/?LinkId=506785
        ' para obtener más información.
    End Sub

End Class

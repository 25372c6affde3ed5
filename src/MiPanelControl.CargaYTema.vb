' Sets up and themes an Excel task-pane control that lists workbook sheets in a tree. On load, it
' reads saved settings and license globals to decide which buttons are shown, enabled and
' highlighted, and it assigns their tooltips. The paint handlers compare ObtenerTemaOffice with
' UltimoTemaOfficeEstablecido. When the Office theme has changed, they draw a border, swap button
' icons and colors, and refresh tree icons. The theme refresh is then recorded so it runs once per
' theme change. ActualizarDatos swaps the current workbook and rebuilds the tree from its active
' sheet name.
Imports System.Drawing.Text.PrivateFontCollection
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms.VisualStyles

Imports System.Drawing.Imaging
Imports System.Diagnostics



Partial Public Class MiPanelControl
    Inherits UserControl

    Dim hojasAsignadas As New List(Of String)
    Dim arrastrandoNodo As Boolean = False
    Public UltimoNombreHojaVisibleSeleccionado As String = ""
    Dim esPrimeraAperturaMenu As Boolean = True
    Dim FrmAyuda As New FrmAyuda()
    Public MostrarHojasOcultasEnArbol As Boolean = False
    Dim _splitterRestauradoAlArranque As Boolean = False
    Dim _ultimoAnchoContenedorProcesado As Integer = 0
    ''' <summary>
    ''' Holds the theme name last applied by SplitContainer1_Paint. Comparing it with
    ''' ObtenerTemaOffice on each paint limits the full recolor to paints that follow a theme
    ''' change.
    ''' </summary>
    Dim UltimoTemaOfficeEstablecido As String = ""
    Dim ColorLetraDefNodoBackPerso As Color = Color.FromArgb(50, 49, 48)
    ''' <summary>
    ''' One ToolTip instance is shared by the load code and ActualizarIconosColoresHome. A later
    ''' SetToolTip on the same button replaces the text given at load.
    ''' </summary>
    Dim tooltipCentral As New ToolTip()

    Public Sub New()
        InitializeComponent()
        ' Together these styles buffer all painting in WM_PAINT to cut flicker. Because
        ' ResizeRedraw is off, a resize does not invalidate the whole control.
        Me.DoubleBuffered = True
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, False)
        Me.UpdateStyles()
    End Sub

    Private Sub MiPanelControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Panel2 gets its handler here rather than through Handles. It draws only a border and
        ' never records the theme, so it keeps drawing on Panel2 paints until
        ' SplitContainer1_Paint stores the new theme.
        AddHandler SplitContainer1.Panel2.Paint, AddressOf SplitContainer1Panel2_Paint

        'Cargar el valor en variable
        If My.Settings.DlgOpcionesResaltadoDef = "" Then
            ' When no highlight option has been saved, option "1" is used.
            OpcionResalteParaNombresHojas = "1"
        Else
            OpcionResalteParaNombresHojas = My.Settings.DlgOpcionesResaltadoDef
        End If

        ' Applies the saved sheet-tab bar setting to every Excel window.
        Dim ShowSheetTabs As Boolean = My.Settings.MostrarBarraPestaEx
        If ShowSheetTabs = True Then
            'mostrar
            ControlarVisibilidadPestañasEnTodasLasVentanas(True)
        Else
            'ocultar
            ControlarVisibilidadPestañasEnTodasLasVentanas(False)
        End If

        ' Read before any tree refresh, because ProcesarNodosRecursivos uses it to decide whether
        ' hidden sheets get the hidden-sheet icon.
        MostrarHojasOcultasEnArbol = My.Settings.MostrarHojasOcultas

        ' Hidden first, so only license type "3" with an internet connection ends up showing it.
        ' In that case BtnActivar is hidden; without a connection BtnActivar keeps its designer
        ' visibility.
        BtnTransferirLic.Visible = False

        'De acuerdo al tipo de licencia determinar 
        If VersionEntregaAPP = "3" Then
            'mostrar el botonde transferencia SI hay conexión a internet
            If ConexionInternet = True Then
                BtnTransferirLic.Visible = True
                BtnActivar.Visible = False
            End If
        ElseIf VersionEntregaAPP = "2" Then
            'Ocultar el botón TRANSFERIR
            BtnTransferirLic.Visible = False
            'Desplazar a la derecha el botón ACTIVAR LICENCIA donde estaba el botón TRANSFERIR
            Dim R As Integer
            ' R is the button's right edge, so the button stays right-aligned if the new text
            ' changes its width. For example, Left 100 and Width 80 give R 180; a new width of 60
            ' moves Left to 120.
            R = BtnActivar.Left + BtnActivar.Width
            BtnActivar.Text = DiasREstantes
            BtnActivar.Refresh()
            BtnActivar.Left = R - BtnActivar.Width
            BtnActivar.Visible = True
        ElseIf VersionEntregaAPP = "-1" Then
            'Ocultar el botón TRANSFERIR
            BtnTransferirLic.Visible = False
            BtnActivar.Visible = True
        End If

        'si faltas 1 DIA o menos para que la prueba, el boton naranja, va RESALTADO en amarillo

        If DiasREstantes <= 1 Then
            ' Applies to every license type. The yellow ForeColor also acts as a marker that
            ' ActualizarIconosColoresHome checks so it keeps this highlight.
            BtnActivar.BackColor = Color.FromArgb(224, 64, 6) ' naranja
            BtnActivar.ForeColor = Color.Yellow
        End If

        'Si ha EXPIRADO la PRUEBA, entonces disponer que ya la prueba no se puede iniciar
        If PermitirPeriodoPrueba = True Then
            ' The trial button's visibility follows PermitirPeriodoPrueba alone.
            BtnIniciarPrueba.Visible = True
        Else
            BtnIniciarPrueba.Visible = False
        End If

        'SI Está EXPIRADO COMPLETAMENTE el uso de la aplicación
        'Habilitar o deshabilitar los objetos de la UI del Ctrl de usuario
        BtnCrearGrupo.Enabled = CtrlActivados
        ' When CtrlActivados is False, the three context menus, group creation and drag-and-drop
        ' onto the tree are disabled together.
        MenuCarpetas.Enabled = CtrlActivados
        MenuHojas.Enabled = CtrlActivados
        MenuHojasSueltas.Enabled = CtrlActivados
        TreeView1.AllowDrop = CtrlActivados

        'Agregar a cada botón de comando del form sus respectivos TIPS.
        tooltipCentral.SetToolTip(Me.BtnTransferirLic, "Transferir licencia a otra computadora")
        tooltipCentral.SetToolTip(Me.BtnActivar, "Active su licencian de uso")
        tooltipCentral.SetToolTip(Me.BtnAcercaDe, "Acerca de MT Sheet Manager")
        tooltipCentral.SetToolTip(Me.BtnAyuda, "Conozca mucho más acerca de este complemento")
        tooltipCentral.SetToolTip(Me.BtnCrearGrupo, "Crear un nuevo grupo de hojas")
        tooltipCentral.SetToolTip(Me.BtnCrearHoja, "Crear una nueva hoja")
        tooltipCentral.SetToolTip(Me.BtnIniciarPrueba, "Inicie una prueba completa de 15 días")

        ' Cleared only after every load step above has run.
        CargaAppInicial = False
    End Sub
    Private Sub SplitContainer1_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer1.Paint

        ' This refresh runs only while the theme differs from UltimoTemaOfficeEstablecido, which
        ' is recorded here once the refresh is done, whichever panel paints first.
        If ObtenerTemaOffice() <> UltimoTemaOfficeEstablecido Then
            ' Called before the border and icon steps, which branch on TipoTemaOffice.
            EstablecerColoresParaTemaParaUI()
            SuspendLayout()
            If TipoTemaOffice = "Gris Oscuro" Then
                ' The border follows e.ClipRectangle, so a partial repaint outlines only the
                ' invalidated region. A theme name matching none of the four branches draws no
                ' border.
                ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, Color.FromArgb(82, 82, 82), ButtonBorderStyle.Solid)
            ElseIf TipoTemaOffice = "Negro" Or TipoTemaOffice = "Configuración del Sistema (Negro)" Then
                ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, Color.FromArgb(56, 56, 56), ButtonBorderStyle.Solid)
            ElseIf TipoTemaOffice = "Multicolor" Then
                ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, Color.FromArgb(212, 212, 212), ButtonBorderStyle.Solid)
            ElseIf TipoTemaOffice = "Blanco" Or TipoTemaOffice = "Configuración del Sistema (Blanco)" Then
                ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, Color.FromArgb(240, 240, 240), ButtonBorderStyle.Solid)
            End If
            ' The home icons are set first, then the transfer icon, then the tree icons.
            ' ActualizarIconosTransfer re-reads the theme and sets BtnTransferirLic.Image again
            ' under the same Str_transf_disponible rule.
            ActualizarIconosColoresHome()
            ActualizarIconosTransfer()
            ActualizarIconosEnArbolSegunTema()
            ResumeLayout(False)
            ' Layout is suspended across all the icon and color changes, then performed once here
            ' instead of after each change.
            PerformLayout()
            'Determinar que se ha actualizado el tema.
            UltimoTemaOfficeEstablecido = ObtenerTemaOffice()
        End If

    End Sub
    ''' <summary>
    ''' Mirrors the border part of SplitContainer1_Paint without updating icons or recording the
    ''' theme.
    ''' </summary>
    Private Sub SplitContainer1Panel2_Paint(sender As Object, e As PaintEventArgs)
        If ObtenerTemaOffice() <> UltimoTemaOfficeEstablecido Then
            SuspendLayout()
            If TipoTemaOffice = "Gris Oscuro" Then
                ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, Color.FromArgb(82, 82, 82), ButtonBorderStyle.Solid)
            ElseIf TipoTemaOffice = "Negro" Or TipoTemaOffice = "Configuración del Sistema (Negro)" Then
                ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, Color.FromArgb(56, 56, 56), ButtonBorderStyle.Solid)
            ElseIf TipoTemaOffice = "Multicolor" Then
                ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, Color.FromArgb(212, 212, 212), ButtonBorderStyle.Solid)
            ElseIf TipoTemaOffice = "Blanco" Or TipoTemaOffice = "Configuración del Sistema (Blanco)" Then
                ' The light themes use 232 here but 240 in SplitContainer1_Paint, so the two borders differ
                ' slightly.
                ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, Color.FromArgb(232, 232, 232), ButtonBorderStyle.Solid)
            End If
            ResumeLayout(False)
            PerformLayout()
        End If

    End Sub

    ''' <summary>
    ''' Dark themes get white icons and white text; Multicolor and the light themes get green icons
    ''' and dark gray text. ColorLetraDefTreeview is then applied to the tree and the buttons. An
    ''' unmatched theme leaves the previous icons and text color in place.
    ''' </summary>
    Public Sub ActualizarIconosColoresHome()
        SuspendLayout()

        If TipoTemaOffice = "Gris Oscuro" Then
            BtnAyuda.Image = My.Resources.icono_ayuda_blanco
            BtnAcercaDe.Image = My.Resources.icono_acerca_blanco
            BtnTransferirLic.Image = My.Resources.icono_transfer_blanco
            BtnActivar.Image = My.Resources.icono_activar_blanco
            BtnCrearGrupo.Image = My.Resources.icono_nuevogrupo_blanco
            BtnCrearHoja.Image = My.Resources.icono_hoja_blanco
            ColorLetraDefTreeview = Color.White
        ElseIf TipoTemaOffice = "Negro" Or TipoTemaOffice = "Configuración del Sistema (Negro)" Then
            BtnAyuda.Image = My.Resources.icono_ayuda_blanco
            BtnAcercaDe.Image = My.Resources.icono_acerca_blanco
            BtnTransferirLic.Image = My.Resources.icono_transfer_blanco
            BtnActivar.Image = My.Resources.icono_activar_blanco
            BtnCrearGrupo.Image = My.Resources.icono_nuevogrupo_blanco
            BtnCrearHoja.Image = My.Resources.icono_hoja_blanco
            ColorLetraDefTreeview = Color.White
        ElseIf TipoTemaOffice = "Multicolor" Then
            BtnAyuda.Image = My.Resources.icono_ayuda_verde
            BtnAcercaDe.Image = My.Resources.icono_acerca_verde
            BtnTransferirLic.Image = My.Resources.icono_transfer_verde
            BtnActivar.Image = My.Resources.icono_activar_verde
            BtnCrearGrupo.Image = My.Resources.icono_nuevogrupo_verde
            BtnCrearHoja.Image = My.Resources.icono_hoja_verde
            ColorLetraDefTreeview = Color.FromArgb(50, 49, 48)
        ElseIf TipoTemaOffice = "Blanco" Or TipoTemaOffice = "Configuración del Sistema (Blanco)" Then
            BtnAyuda.Image = My.Resources.icono_ayuda_verde
            BtnAcercaDe.Image = My.Resources.icono_acerca_verde
            BtnTransferirLic.Image = My.Resources.icono_transfer_verde
            BtnActivar.Image = My.Resources.icono_activar_verde
            BtnCrearGrupo.Image = My.Resources.icono_nuevogrupo_verde
            BtnCrearHoja.Image = My.Resources.icono_hoja_verde
            ColorLetraDefTreeview = Color.FromArgb(50, 49, 48)
        End If

        ' Checked after the theme branch so the update icon replaces whichever about icon the
        ' theme chose.
        If ExisteActualizacion Then
            BtnAcercaDe.Image = My.Resources.icono_actualizar_naranja
        End If

        ' A pending transfer likewise overrides the themed transfer icon and replaces its tooltip
        ' text.
        If Str_transf_disponible = "1" Then
            BtnTransferirLic.Image = My.Resources.icono_transfer_verde_claro
            tooltipCentral.SetToolTip(Me.BtnTransferirLic, "Deshacer marcado de transferencia de licencia")
        End If

        'Establecer colores del control
        Me.BackColor = PanelColorBack2
        TableLayoutPanel1.BackColor = PanelColorBack2
        SplitContainer1.Panel1.BackColor = PanelColorBack
        TreeView1.BackColor = PanelColorBack
        TreeView1.ForeColor = ColorLetraDefTreeview
        TreeView1.LineColor = Color.DarkGray
        BtnCrearGrupo.ForeColor = ColorLetraDefTreeview
        BtnCrearHoja.ForeColor = ColorLetraDefTreeview
        ' Leaves the yellow trial-warning text from load untouched; every other ForeColor follows
        ' the theme.
        If BtnActivar.ForeColor <> Color.Yellow Then
            BtnActivar.ForeColor = ColorLetraDefTreeview
        End If
        lblDescripcion.ForeColor = ColorLetraDefTreeview

        ResumeLayout(False)
        PerformLayout()

    End Sub
    ''' <summary>
    ''' Refreshes TipoTemaOffice itself, so it can run on its own when the transfer flag changes. If
    ''' the flag is "1", the light-green icon wins regardless of theme.
    ''' </summary>
    Public Sub ActualizarIconosTransfer()
        SuspendLayout()
        TipoTemaOffice = ObtenerTemaOffice()
        If Str_transf_disponible = "1" Then
            BtnTransferirLic.Image = My.Resources.icono_transfer_verde_claro
        Else
            If TipoTemaOffice = "Gris Oscuro" Then
                BtnTransferirLic.Image = My.Resources.icono_transfer_blanco
            ElseIf TipoTemaOffice = "Negro" Or TipoTemaOffice = "Configuración del Sistema (Negro)" Then
                BtnTransferirLic.Image = My.Resources.icono_transfer_blanco
            ElseIf TipoTemaOffice = "Multicolor" Then
                BtnTransferirLic.Image = My.Resources.icono_transfer_verde
            ElseIf TipoTemaOffice = "Blanco" Or TipoTemaOffice = "Configuración del Sistema (Blanco)" Then
                BtnTransferirLic.Image = My.Resources.icono_transfer_verde
            End If
        End If
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Public Sub ActualizarIconosEnArbolSegunTema()
        ' An empty tree has nothing to re-icon.
        If TreeView1.Nodes.Count = 0 Then Exit Sub

        Try
            ' Obtener el nodo raíz (siempre el primer nodo en la colección)
            Dim NodoRaiz As TreeNode = TreeView1.Nodes(0)

            ' The root gets the group icon first. The recursive pass below starts at the same
            ' top-level collection, so a root whose name starts with "GRUPO_" is re-iconed by
            ' expansion state.
            NodoRaiz.ImageIndex = Funciones.Indice_icono_grupos
            NodoRaiz.SelectedImageIndex = Funciones.Indice_icono_grupos

            ProcesarNodosRecursivos(TreeView1.Nodes)

        Catch ex As Exception
            ' Errors only reach the debug output. Nodes processed before the failure keep their
            ' new icons, and later ones keep their old icons.
            Debug.WriteLine("Error al iniciar el recorrido recursivo: " & ex.Message)
        End Try

    End Sub
    Private Sub ProcesarNodosRecursivos(coleccionNodos As TreeNodeCollection)
        For Each NodoActual As TreeNode In coleccionNodos

            ' Group nodes are recognized by the "GRUPO_" name prefix, and their icon reflects
            ' whether they are expanded or collapsed.
            If NodoActual.Name.StartsWith("GRUPO_") = True Then
                If NodoActual.IsExpanded = True Then
                    NodoActual.ImageIndex = Funciones.Indice_icono_grupoabierto
                    NodoActual.SelectedImageIndex = Funciones.Indice_icono_grupoabierto
                Else
                    NodoActual.ImageIndex = Funciones.Indice_icono_grupocerrado
                    NodoActual.SelectedImageIndex = Funciones.Indice_icono_grupocerrado
                End If
            ElseIf NodoActual.Name = "HOJA" AndAlso ExisteHojaFisica(NodoActual.Tag.ToString()) Then
                ' The Tag is the key into libroActual.Sheets. A node whose sheet was renamed or
                ' deleted keeps its icon.
                Dim hojaNodo As Worksheet = libroActual.Sheets(NodoActual.Tag)
                ' Visible sheets get the sheet icon. Hidden sheets get the hidden icon only when
                ' MostrarHojasOcultasEnArbol is True. Very hidden sheets match neither branch and
                ' keep their current icon.
                If hojaNodo.Visible = XlSheetVisibility.xlSheetVisible Then
                    NodoActual.ImageIndex = Funciones.Indice_icono_hoja
                    NodoActual.SelectedImageIndex = Funciones.Indice_icono_hoja
                ElseIf hojaNodo.Visible = XlSheetVisibility.xlSheetHidden Then
                    If MostrarHojasOcultasEnArbol = True Then
                        NodoActual.ImageIndex = Funciones.Indice_icono_hoja_oculta
                        NodoActual.SelectedImageIndex = Funciones.Indice_icono_hoja_oculta
                    End If
                End If
            End If

            ' Procesar recursivamente si el nodo tiene hijos (Carpetas o Hojas)
            If NodoActual.Nodes.Count > 0 Then
                ' Depth-first: each node's children are processed before its next sibling, so
                ' groups nested at any depth are covered.
                ProcesarNodosRecursivos(NodoActual.Nodes)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Stores the workbook in libroActual for the other methods, then rebuilds the tree selecting
    ''' the active sheet's name.
    ''' </summary>
    Public Sub ActualizarDatos(ByVal xlWorkbook As Workbook)
        'Para aplicar license key o mostrar capa superpuesta cuando se pase a otro libro
        libroActual = xlWorkbook ' Esto ya funciona pasado dese thisadd in qye es el evetno inciical donde se pasa el libro. proceso en formulario de licencia.

        If libroActual IsNot Nothing Then
            Try
                Dim nombreHojaActiva As String

                ' Any exception while reading the active sheet falls to the Catch, which still
                ' rebuilds the tree.
                Dim hojaActiva As Worksheet = libroActual.ActiveSheet

                If hojaActiva IsNot Nothing Then
                    nombreHojaActiva = hojaActiva.Name
                Else
                    nombreHojaActiva = ""
                End If

                ' Llama al método que tiene la lógica completa
                CargarHojasEnArbol(nombreHojaActiva)

            Catch ex As Exception
                ' The tree is still loaded after a failure; the empty name only means no active
                ' sheet is passed in.
                CargarHojasEnArbol("") ' Cargar con nombre de hoja vacío para recuperarse
            End Try

        Else ' xlWorkbook Is Nothing
            ' With no workbook, the tree is emptied so no stale sheets remain, and an error
            ' message is shown.
            TreeView1.Nodes.Clear()
            MessageBox.Show("No hay ningún libro abierto.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub


End Class

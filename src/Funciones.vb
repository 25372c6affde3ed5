Imports System.IO
Imports Microsoft.Win32
Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Drawing
Module Funciones
    ' Nombre de App
    Public Const APP_NAME_STR = "MT Sheet Manager"
    'nombre de la hoja oculta de configuración del usuario
    Public Const NOMBRE_HOJA_CONFIG As String = "___ConfigTree"
    'Clave de desbloqueo de la hoja de configuración oculta
    Public Const SEC_HOJA_CONFIG As String = "%~?qeC.c?jWJT5H}"
    'Columna oculta que controla el estado de visibilidad de las hojas
    Public Const COLUMNA_CONTROL_VISIBILIDAD As Integer = 100

    Public CargaAppInicial As Boolean
    Public ConexionInternet As Boolean
    Public VersionEntregaAPP As String = "-1"
    Public CtrlActivados As Boolean

    ' Version del APP y Versión Core
    Public VersionAPP As String = Assembly.GetExecutingAssembly().GetName().Version.ToString()

    Public VersionCore As String = "1.5"

    'Ruta inicial para obtener información de la APP
    Public ReadOnly Property RutaCoreData As String
        Get
            Return My.Settings.ServidorLicencias & VersionCore & "/"
        End Get
    End Property
    Public GrupoTieneHojasVisibles As Boolean = False
    Public GrupoTieneHojasOcultas As Boolean = False
    'Almacena el identificador de la máquina en la que se usará el APP
    Public CodMaqStr As String = ""
    'Almacena si está bien terminado el proceso de activación de la APP en base al código de activación ingresado por el usuario
    Public RequerirActivacion As String = ""
    ' Almacena la versión de la APP en el servidor 
    Public VersionAppServidor As String = ""
    'Almacena si la APP está bien actualizada. Si traer la URL en donde el usuario puede descargar la versión actualizada
    Public MensajeActualizacion As String = ""
    Public UrlHome As String = ""
    Public UrlRutaArchivoActualizado As String = ""
    Public UrlCompra As String = ""
    Public UrlVersionActual As String = ""
    Public UrlNoticiasBlog As String = ""
    Public UrlPublicidad As String = ""
    Public UrlImagenPublicidad As String = ""
    Public StrDesarrolladoPor As String = ""
    Public StrCorreoAplicacion As String = ""
    Public ExisteActualizacion As Boolean = False
    Public PermitirPeriodoPrueba As Boolean = True
    Public DiasREstantes As Double
    Public Str_id_activacion As String = ""
    Public Str_id_producto As String = "00000-00000-00000-00000-00000" 'peseudo null value
    Public Str_transf_disponible As String = "0"

    Public RecargarHojasOnClic As Boolean = True
    Public ExportacionExitosa As Boolean = False

    'Color de los RadioButton deshabilitados
    Private ReadOnly DlgRadioButtonColorDisable As Color = Color.FromArgb(220, 220, 220)


    ' Extrae el texto contenido entre las etiquetas [LWord] y [/LWord]
    Function Valfdb(LVal As String, LWord As String) As String
        Dim TxtRes As String = String.Empty
        Dim TF1 = LVal.IndexOf("[" & LWord & "]")
        Dim TF2 = LVal.IndexOf("[/" & LWord & "]")
        Dim Tsub = TF2 - TF1


        If TF1 > 2 And TF2 > TF1 Then
            TxtRes = LVal.Substring(TF1 + 3, Tsub - 3)
        End If

        If Not String.IsNullOrEmpty(TxtRes) Then
            Return TxtRes
        Else
            Return String.Empty
        End If

    End Function
    'Web Request
    Function WRequest(ByVal URL As String) As String
        Dim Responsetext As String = ""
        Dim urlE As String = URL & "&cdxau=YOUR_API_KEY"
        Try
            Dim myHttpWebRequest As HttpWebRequest = CType(WebRequest.Create(urlE), HttpWebRequest)
            myHttpWebRequest.Accept = "*/*"
            myHttpWebRequest.AllowAutoRedirect = True
            myHttpWebRequest.UserAgent = "http_requester/0.1"
            myHttpWebRequest.Timeout = 60000
            myHttpWebRequest.Method = "GET"
            Dim myHttpWebResponse As HttpWebResponse = CType(myHttpWebRequest.GetResponse(), HttpWebResponse)
            If myHttpWebResponse.StatusCode = HttpStatusCode.OK Then
                Dim receiveStream As New StreamReader(myHttpWebResponse.GetResponseStream)
                Responsetext = receiveStream.ReadToEnd()
            End If
            myHttpWebResponse.Close()
        Catch e As WebException
            Responsetext = e.Message
        End Try
        Return Responsetext
    End Function
    'Compracíón de Versiones
    ''' <summary>
    ''' Indica si la versión B es mayor que la versión A
    ''' </summary>
    ''' <param name="VersionA">Versión de referencia</param>
    ''' <param name="VersionB">Versión a comparar</param>
    ''' <returns>True si VersionB es mayor que VersionA</returns>
    Public Function EsVersionBMayorQueVersionA(VersionA As String, VersionB As String) As Boolean
        Try
            Dim verA As Version = New Version(VersionA)
            Dim verB As Version = New Version(VersionB)
            If verB > verA Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Debug.WriteLine("Error al comparar las versiones: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Devuelve la versión provisionada del servicio
    ''' </summary>
    ''' <param name="VersionActivada">Versión del servicio activada (Versión Base)</param>
    ''' <returns>Versión Base +1</returns>
    Public Function ObtenerVersionProvisionada(VersionActivada As String) As String
        Dim versionMain As Version = New Version(VersionActivada)


        Dim major As Integer = versionMain.Major
        Dim minor As Integer = versionMain.Minor
        Dim build As Integer = If(versionMain.Build < 0, 0, versionMain.Build)
        Dim revision As Integer = If(versionMain.Revision < 0, 0, versionMain.Revision)

        'Amentamos en 1 la versión de la APP para permitir actualizaciones temporales
        major += 1
        Dim provisionVersion As New Version(major, minor, build, revision)

        Dim provisionVersionString As String = provisionVersion.ToString()
        Return provisionVersionString
    End Function

    '-----------------------------------------------------------------------------------------------------------------------
    'USO DE COLORES DE TEMA PARA UI
    Public TipoTemaOffice As String
    Public DlgBackColor As Color
    Public DlgForeColor As Color
    Public ColorBordeGroupBox As Color
    Public DlgRadioButtonColor As Color
    Public ColorFondoElementoPersonalizado As Color
    Public PanelColorBack As Color
    Public PanelColorBack2 As Color
    Public Indice_icono_grupos, Indice_icono_grupoabierto, Indice_icono_grupocerrado, Indice_icono_hoja, Indice_icono_hoja_oculta As Integer 'Ubiación de los iconos en el ImageList del control
    Public ColorToolStripDropDownBackground As Color
    Public ColorMenuBorder As Color
    Public ColorMenuBorderInt As Integer
    Public ColorMenuItemSelected As Color
    Public ColorMenuItemBorder As Color
    Public ColorImageMarginGradient As Color
    Public ColorForeColorText As Color
    Public ColorMenuItemSeparator As Color
    'Cambiar colores para la UI de Formularios sobre los cuales no tenemos el ccontrol
    ''' <summary>
    ''' Establece las variables de color para la UI en dependencia del tema de Office.
    ''' </summary>
    Public Sub EstablecerColoresParaTemaParaUI()
        'Establecer tipo de Tema Office
        Funciones.TipoTemaOffice = Funciones.ObtenerTemaOffice()
        'Establecer color que acentúa ciertos elementos visuales del UI independientemente del fondo
        ColorFondoElementoPersonalizado = Color.FromArgb(red:=16, green:=124, blue:=65)
        If Funciones.TipoTemaOffice = "Gris Oscuro" Then

            Funciones.PanelColorBack = Color.FromArgb(red:=102, green:=102, blue:=102)
            PanelColorBack2 = Color.FromArgb(red:=77, green:=77, blue:=77) 'Color de Fondo 2 de Panel

            Funciones.DlgBackColor = Color.FromArgb(red:=82, green:=82, blue:=82)
            Funciones.DlgForeColor = Color.FromArgb(red:=255, green:=255, blue:=255)

            Funciones.ColorBordeGroupBox = Color.FromArgb(red:=107, green:=107, blue:=107)
            Funciones.DlgRadioButtonColor = Color.FromArgb(red:=154, green:=226, blue:=186)

            'Indices de los iconos de la lista de imágenes
            Funciones.Indice_icono_grupos = 4
            Funciones.Indice_icono_grupoabierto = 5
            Funciones.Indice_icono_grupocerrado = 6
            Funciones.Indice_icono_hoja = 7
            Funciones.Indice_icono_hoja_oculta = 8

            'Color de fondo del ContextMenuStrip
            Funciones.ColorToolStripDropDownBackground = Color.FromArgb(red:=189, green:=189, blue:=189)
            Funciones.ColorMenuBorder = Color.FromArgb(red:=61, green:=61, blue:=61)
            Funciones.ColorMenuBorderInt = CInt(Funciones.ColorMenuBorder.R) Or (CInt(Funciones.ColorMenuBorder.G) << 8) Or (CInt(Funciones.ColorMenuBorder.B) << 16)
            Funciones.ColorMenuItemSelected = Color.FromArgb(red:=209, green:=209, blue:=209)
            Funciones.ColorMenuItemBorder = Color.FromArgb(red:=209, green:=209, blue:=209)
            Funciones.ColorMenuItemSeparator = Color.FromArgb(red:=133, green:=133, blue:=133)
            Funciones.ColorImageMarginGradient = Color.FromArgb(red:=189, green:=189, blue:=189)
            Funciones.ColorForeColorText = Color.FromArgb(red:=36, green:=36, blue:=36)

        ElseIf Funciones.TipoTemaOffice = "Negro" Or Funciones.TipoTemaOffice = "Configuración del Sistema (Negro)" Then

            Funciones.PanelColorBack = Color.FromArgb(red:=38, green:=38, blue:=38)
            PanelColorBack2 = Color.FromArgb(red:=36, green:=39, blue:=43) 'Color de Fondo 2 de Panel

            Funciones.DlgBackColor = Color.FromArgb(36, 39, 43)
            Funciones.DlgForeColor = Color.FromArgb(red:=255, green:=255, blue:=255)

            Funciones.ColorBordeGroupBox = Color.FromArgb(red:=56, green:=56, blue:=56)
            Funciones.DlgRadioButtonColor = Color.FromArgb(red:=154, green:=226, blue:=186)

            'Indices de los iconos de la lista de imágenes
            Funciones.Indice_icono_grupos = 4
            Funciones.Indice_icono_grupoabierto = 5
            Funciones.Indice_icono_grupocerrado = 6
            Funciones.Indice_icono_hoja = 7
            Funciones.Indice_icono_hoja_oculta = 8

            'Color de fondo del ContextMenuStrip
            Funciones.ColorToolStripDropDownBackground = Color.FromArgb(red:=32, green:=32, blue:=32)
            Funciones.ColorMenuBorder = Color.FromArgb(red:=173, green:=173, blue:=173)
            Funciones.ColorMenuBorderInt = CInt(Funciones.ColorMenuBorder.R) Or (CInt(Funciones.ColorMenuBorder.G) << 8) Or (CInt(Funciones.ColorMenuBorder.B) << 16)
            Funciones.ColorMenuItemSelected = Color.FromArgb(red:=55, green:=55, blue:=55)
            Funciones.ColorMenuItemBorder = Color.FromArgb(red:=55, green:=55, blue:=55)
            Funciones.ColorMenuItemSeparator = Color.FromArgb(red:=102, green:=102, blue:=102)
            Funciones.ColorImageMarginGradient = Color.FromArgb(red:=32, green:=32, blue:=32)
            Funciones.ColorForeColorText = Color.FromArgb(red:=240, green:=240, blue:=240)

        ElseIf Funciones.TipoTemaOffice = "Multicolor" Then

            Funciones.PanelColorBack = Color.FromArgb(red:=240, green:=240, blue:=240)
            PanelColorBack2 = Color.FromArgb(red:=230, green:=230, blue:=230) 'Color de Fondo 2 de Panel

            Funciones.DlgBackColor = Color.FromArgb(red:=255, green:=255, blue:=255)
            Funciones.DlgForeColor = SystemColors.WindowText

            Funciones.ColorBordeGroupBox = Color.FromArgb(red:=220, green:=220, blue:=220)
            Funciones.DlgRadioButtonColor = Color.FromArgb(red:=16, green:=124, blue:=65)


            'Indices de los iconos de la lista de imágenes
            Funciones.Indice_icono_grupos = 0
            Funciones.Indice_icono_grupoabierto = 1
            Funciones.Indice_icono_grupocerrado = 2
            Funciones.Indice_icono_hoja = 3
            Funciones.Indice_icono_hoja_oculta = 8

            'Color de fondo del ContextMenuStrip
            Funciones.ColorToolStripDropDownBackground = Color.FromArgb(red:=255, green:=255, blue:=255)
            Funciones.ColorMenuBorder = Color.FromArgb(red:=138, green:=138, blue:=138)
            Funciones.ColorMenuBorderInt = CInt(Funciones.ColorMenuBorder.R) Or (CInt(Funciones.ColorMenuBorder.G) << 8) Or (CInt(Funciones.ColorMenuBorder.B) << 16)
            Funciones.ColorMenuItemSelected = Color.FromArgb(red:=245, green:=245, blue:=245)
            Funciones.ColorMenuItemBorder = Color.FromArgb(red:=245, green:=245, blue:=245)
            Funciones.ColorMenuItemSeparator = Color.FromArgb(red:=209, green:=209, blue:=209)
            Funciones.ColorImageMarginGradient = Color.FromArgb(red:=255, green:=255, blue:=255)
            Funciones.ColorForeColorText = SystemColors.WindowText

        ElseIf Funciones.TipoTemaOffice = "Blanco" Or Funciones.TipoTemaOffice = "Configuración del Sistema (Blanco)" Then

            Funciones.PanelColorBack = Color.FromArgb(red:=255, green:=255, blue:=255)
            PanelColorBack2 = Color.FromArgb(red:=245, green:=245, blue:=245) 'Color de Fondo 2 de Panel

            Funciones.DlgBackColor = Color.FromArgb(red:=255, green:=255, blue:=255)
            Funciones.DlgForeColor = SystemColors.WindowText

            Funciones.ColorBordeGroupBox = Color.FromArgb(red:=220, green:=220, blue:=220)
            Funciones.DlgRadioButtonColor = Color.FromArgb(red:=16, green:=124, blue:=65)

            'Indices de los iconos de la lista de imágenes
            Funciones.Indice_icono_grupos = 0
            Funciones.Indice_icono_grupoabierto = 1
            Funciones.Indice_icono_grupocerrado = 2
            Funciones.Indice_icono_hoja = 3
            Funciones.Indice_icono_hoja_oculta = 8

            'Color de fondo del ContextMenuStrip
            Funciones.ColorToolStripDropDownBackground = Color.FromArgb(red:=255, green:=255, blue:=255)
            Funciones.ColorMenuBorder = Color.FromArgb(red:=138, green:=138, blue:=138)
            Funciones.ColorMenuBorderInt = CInt(Funciones.ColorMenuBorder.R) Or (CInt(Funciones.ColorMenuBorder.G) << 8) Or (CInt(Funciones.ColorMenuBorder.B) << 16)
            Funciones.ColorMenuItemSelected = Color.FromArgb(red:=245, green:=245, blue:=245)
            Funciones.ColorMenuItemBorder = Color.FromArgb(red:=245, green:=245, blue:=245)
            Funciones.ColorMenuItemSeparator = Color.FromArgb(red:=209, green:=209, blue:=209)
            Funciones.ColorImageMarginGradient = Color.FromArgb(red:=255, green:=255, blue:=255)
            Funciones.ColorForeColorText = SystemColors.WindowText
        End If
    End Sub

    ''' <summary>
    ''' Obtiene el tipo de tema que el usuario tiene activo actualmente en Office (Multicolor, Gris Oscuro, Blanco o Negro).
    ''' </summary>
    ''' <returns>Tipo de tema Office (string)</returns>
    Public Function ObtenerTemaOffice() As String
        ' Ruta del Registro donde se almacena el tema en Office 2019/365 básico
        Dim ruta As String = "Software\Microsoft\Office\16.0\Common"
        Dim nombreClave As String = "UI Theme"

        Try
            ' Abrir el Registro de Windows como solo lectura
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(ruta)
                If key IsNot Nothing AndAlso key.GetValue(nombreClave) IsNot Nothing Then
                    ' Convertir el valor a entero
                    Dim valorTema As Integer = Convert.ToInt32(key.GetValue(nombreClave))

                    'Determinar qué tema está seleccionado
                    Select Case valorTema
                        ' El modo Multicolor (Default) puede guardarse como 0 ó como 7.
                        Case 0, 7
                            Return "Multicolor"
                        Case 3
                            Return "Gris Oscuro"
                        Case 4
                            Return "Negro"
                        Case 5
                            Return "Blanco"
                        Case 6
                            ' Si el usuario ha elegido "Sistema", consultar el registro del sistema 
                            ' y de allí verificamos si su Aplicación de Windows 10 debe usar el tema 
                            ' blanco o el negro.
                            Return ObtenerTemaPorDefectoDelSistema()
                        Case Else
                            Return "Desconocido"
                    End Select
                Else
                    ' Si no hay información es que no ha guardado ningún tema en el registro
                    '  hasta este momento, por lo que estaría utilizando el Multicolor por 
                    '  defecto de la instalación.
                    Return "Multicolor"
                End If
            End Using
        Catch ex As Exception
            ' En caso de errores de permisos o acceso al registro, lo administramos
            Return "Error al leer el registro: " & ex.Message
        End Try
    End Function

    Private Function ObtenerTemaPorDefectoDelSistema() As String
        ' Como recurso final, puede regresar un tema por defecto si no puede detectarse el
        ' tema exclusivo de Office existente.
        Try
            Dim rutaWin As String = "Software\Microsoft\Windows\CurrentVersion\Themes\Personalize"
            Using keyWin As RegistryKey = Registry.CurrentUser.OpenSubKey(rutaWin)
                If keyWin IsNot Nothing AndAlso keyWin.GetValue("AppsUseLightTheme") IsNot Nothing Then
                    Dim valorWin As Integer = Convert.ToInt32(keyWin.GetValue("AppsUseLightTheme"))
                    Return If(valorWin = 1, "Configuración del Sistema (Blanco)", "Configuración del Sistema (Negro)")
                End If
            End Using
        Catch
            ' Ignorar si hay errores
        End Try

        Return "Configuración del Sistema" ' Si no puede determinarse   
    End Function

    ''' <summary>
    ''' Pintar borde del GroupBox de acuerdo al Tema Office
    ''' </summary>
    ''' <param name="sender">Objeto GroupBox</param>
    ''' <param name="e"></param>
    Public Sub PintarGroupBoxColorTema(sender As Object, e As PaintEventArgs)
        Dim gb As GroupBox = DirectCast(sender, GroupBox)
        If gb Is Nothing Then Return

        Try
            Dim colorBorde As Color = Funciones.ColorBordeGroupBox
            Dim sizeText As Size = TextRenderer.MeasureText(gb.Text, gb.Font)
            Dim rect As New Rectangle(0, sizeText.Height \ 2, gb.Width - 1, gb.Height - sizeText.Height \ 2 - 1)

            e.Graphics.Clear(gb.BackColor)

            ' Dibujar borde
            Using p As New Pen(colorBorde, 1)
                e.Graphics.DrawRectangle(p, rect)
            End Using

            ' Dibujar el texto interrumpiendo el borde
            If Not String.IsNullOrEmpty(gb.Text) Then
                Dim bgTextRect As New Rectangle(8, 0, sizeText.Width, sizeText.Height)
                Using bgBrush As New SolidBrush(gb.BackColor)
                    e.Graphics.FillRectangle(bgBrush, bgTextRect)
                End Using
                Using b As New SolidBrush(gb.ForeColor)
                    e.Graphics.DrawString(gb.Text, gb.Font, b, 8, 0)
                End Using
            End If
        Catch ex As Exception
            Debug.WriteLine("Error al pintar el borde del GroupBox: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pintar RadioButton de acuerdo al Tema de Office (Color de Check)
    ''' </summary>
    ''' <param name="sender">Objeto RadioButton</param>
    ''' <param name="e"></param>
    Public Sub PintarRbColorTema(sender As Object, e As PaintEventArgs)
        Dim rb As RadioButton = DirectCast(sender, RadioButton)
        If rb Is Nothing Then Return

        Try
            ' Configurar parámetros de renderizado de alta definición
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

            ' Limpiar el área con el color de fondo del control padre/botón
            e.Graphics.Clear(rb.BackColor)

            Dim radioSize As Integer = 14 ' Tamaño del círculo visual
            Dim marginLeft As Integer = 2 ' Margen izquierdo interno
            Dim circleY As Integer = (rb.Height \ 2) - (radioSize \ 2)
            Dim colorActivo As Color = Funciones.DlgRadioButtonColor

            If rb.Checked Then
                ' --- ESTADO MARCADO (CHECKED) ---
                ' 1. Dibujar el aro exterior a color
                Using brushRim As New SolidBrush(colorActivo)
                    e.Graphics.FillEllipse(brushRim, marginLeft, circleY, radioSize, radioSize)
                End Using

                ' 2. Dibujar el punto central blanco para contraste (acabado premium de Office)
                Dim innerSize As Integer = 6
                Dim innerOffset As Integer = (radioSize - innerSize) \ 2
                Using brushInner As New SolidBrush(Color.White)
                    e.Graphics.FillEllipse(brushInner, marginLeft + innerOffset, circleY + innerOffset, innerSize, innerSize)
                End Using
            Else
                ' --- ESTADO DESMARCADO (UNCHECKED) ---
                ' Conservar el color original del tema si está activo; usar gris neutral si está deshabilitado
                If rb.Enabled Then
                    Using pen As New Pen(colorActivo, 1.5F)
                        e.Graphics.DrawEllipse(pen, marginLeft, circleY, radioSize, radioSize)
                    End Using
                Else
                    Using penDisable As New Pen(DlgRadioButtonColorDisable, 1.5F)
                        e.Graphics.DrawEllipse(penDisable, marginLeft, circleY, radioSize, radioSize)
                    End Using
                End If
            End If

            ' --- RENDERIZADO DE TEXTO CON MARGEN SEGURO Y ANTIALIASING LCD ---
            Dim textoRect As New Rectangle(marginLeft + radioSize + 6, 2, rb.Width - (radioSize + 10), rb.Height - 4)
            Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak

            If rb.Enabled Then
                TextRenderer.DrawText(e.Graphics, rb.Text, rb.Font, textoRect, rb.ForeColor, flags)
            Else
                TextRenderer.DrawText(e.Graphics, rb.Text, rb.Font, textoRect, DlgRadioButtonColorDisable, flags)
            End If

        Catch ex As Exception
            Debug.WriteLine("Error en renderizado HD de RadioButton: " & ex.Message)
        End Try
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    Public Sub ListBoxesPersonalizados_DrawItem(sender As Object, e As DrawItemEventArgs)
        If e.Index < 0 Then Return

        Dim currentList As ListBox = DirectCast(sender, ListBox)
        Dim currentItemText As String = currentList.Items(e.Index).ToString()

        Try
            ' 1. Obtener las propiedades dinámicas del control de origen (Aislamiento total)
            Dim dynamicHighlightColor As Color = Funciones.ColorFondoElementoPersonalizado
            Dim dynamicBackColor As Color = currentList.BackColor
            Dim dynamicForeColor As Color = currentList.ForeColor
            Dim dynamicFont As Font = currentList.Font

            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

            ' 2. Recuadro del elemento bajo evaluación del bucle (e.Bounds)
            Dim itemBounds As Rectangle = e.Bounds
            Dim textForeColor As Color = dynamicForeColor

            ' ¿El ítem actual está seleccionado?
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                ' Usar el color dinámico extraído del Theme Manager específico del control
                Dim highlightBounds As New Rectangle(itemBounds.X, itemBounds.Y, itemBounds.Width, itemBounds.Height - 1)
                Using highlightBrush As New SolidBrush(dynamicHighlightColor)
                    e.Graphics.FillRectangle(highlightBrush, highlightBounds)
                End Using
                textForeColor = Color.White
            Else
                ' Usar el color de fondo base particular de este control (Resguarda los inputdialogs)
                Using backBrush As New SolidBrush(dynamicBackColor)
                    e.Graphics.FillRectangle(backBrush, itemBounds)
                End Using
            End If

            ' 3. Medición y centrado vertical matemático preciso (Anchura íntegra)
            Dim textSize As Size = TextRenderer.MeasureText(e.Graphics, currentItemText, dynamicFont, New Size(itemBounds.Width, itemBounds.Height), TextFormatFlags.Default)

            Dim textX As Integer = itemBounds.X + 6
            Dim textY As Integer = itemBounds.Y + (itemBounds.Height - textSize.Height) \ 2

            Dim textLayoutRect As New Rectangle(textX, textY, itemBounds.Width - 10, textSize.Height)
            Dim formatFlags As TextFormatFlags = TextFormatFlags.NoPrefix

            TextRenderer.DrawText(e.Graphics, currentItemText, dynamicFont, textLayoutRect, textForeColor, formatFlags)

        Catch ex As Exception
            Debug.WriteLine("Error al pintar celda del ListBox unificado: " & ex.Message)
        End Try
    End Sub

    Public Class RenderizadorMenu
        Inherits ToolStripProfessionalRenderer

        Public Sub New()
            MyBase.New(New TablaColoresMenus()) ' Usar la tabla de colores personalizada al construir el renderizador
        End Sub

        ' Formatear texto del menú
        Protected Overrides Sub OnRenderItemText(e As ToolStripItemTextRenderEventArgs)
            e.Item.ForeColor = Funciones.ColorForeColorText      ' Color del texto del menú
            MyBase.OnRenderItemText(e)
        End Sub

        ' Flechas en línea recta para los submenús
        Protected Overrides Sub OnRenderArrow(e As ToolStripArrowRenderEventArgs)
            ' Validación de seguridad
            If e.Item Is Nothing Then Exit Sub

            Dim arrowColor As Color = ColorMenuItemSeparator ' Color por defecto
            If e.Item.Selected Then arrowColor = ColorForeColorText
            If Not e.Item.Enabled Then arrowColor = ColorToolStripDropDownBackground

            ' Configuración de renderizado sin suavizado
            With e.Graphics
                .SmoothingMode = Drawing2D.SmoothingMode.None
                Using arrowBrush As New SolidBrush(arrowColor)
                    If e.Direction = ArrowDirection.Right Then
                        ' Dibuja un triángulo sólido exacto apuntando a la derecha
                        Dim centerX As Integer = e.ArrowRectangle.Left + (e.ArrowRectangle.Width \ 2)
                        Dim centerY As Integer = e.ArrowRectangle.Top + (e.ArrowRectangle.Height \ 2)

                        Dim arrowPoints() As Point = {
                    New Point(centerX - 2, centerY - 4),
                    New Point(centerX - 2, centerY + 4),
                    New Point(centerX + 2, centerY)
                }
                        .FillPolygon(arrowBrush, arrowPoints)
                    Else
                        MyBase.OnRenderArrow(e)
                    End If
                End Using
            End With
        End Sub

        ' Color de fondo de los ítems del menú principal
        Protected Overrides Sub OnRenderMenuItemBackground(e As ToolStripItemRenderEventArgs)
            If e.Item Is Nothing Then Return

            If Not e.Item.Enabled Then
                Dim g As Graphics = e.Graphics
                g.SmoothingMode = Drawing2D.SmoothingMode.None
                Dim itemRect As New Rectangle(0, 0, e.Item.Width, e.Item.Height)
                Using fillBrush As New SolidBrush(Funciones.ColorToolStripDropDownBackground)
                    g.FillRectangle(fillBrush, itemRect)
                End Using
            Else
                MyBase.OnRenderMenuItemBackground(e)
            End If
        End Sub
    End Class

    Public Class TablaColoresMenus
        Inherits ProfessionalColorTable

        ' Color de fondo del panel principal del menú
        Public Overrides ReadOnly Property ToolStripDropDownBackground As Color
            Get
                Return Funciones.ColorToolStripDropDownBackground
            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorDark As Color
            Get
                Return Funciones.ColorMenuItemSeparator
            End Get
        End Property

        ' Color del borde del menú
        Public Overrides ReadOnly Property MenuBorder As Color
            Get
                Return Funciones.ColorMenuBorder
            End Get
        End Property

        ' Color de fondo del elemento seleccionado
        Public Overrides ReadOnly Property MenuItemSelected As Color
            Get
                Return Funciones.ColorMenuItemSelected
            End Get
        End Property

        ' Color del borde del elemento seleccionado
        Public Overrides ReadOnly Property MenuItemBorder As Color
            Get
                Return Funciones.ColorMenuItemBorder
            End Get
        End Property

        ' Colores del margen izquierdo de los ítems del menú (Padding izq)
        Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
            Get
                Return Funciones.ColorImageMarginGradient
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
            Get
                Return Funciones.ColorImageMarginGradient
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
            Get
                Return Funciones.ColorImageMarginGradient
            End Get
        End Property

    End Class

End Module

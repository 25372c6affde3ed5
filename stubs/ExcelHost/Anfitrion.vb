' Ejemplo de anfitrión: hace el papel de Excel y nada más. Crea el sustituto de Excel, abre los .xlsx de
' la línea de órdenes (si no, un libro nuevo), muestra una ventana por cada ventana de libro con sus
' pestañas, el botón de la cinta y el panel del complemento anclado según DockPosition; crea ThisAddIn,
' le entrega Application, la cinta y Globals y dispara Startup. Arranca el sustituto del servidor de
' licencias y apunta a él el ajuste del complemento. No contiene lógica del complemento ni toca la licencia.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools
Imports ExcelAddIn1

Public Class Anfitrion
    Private Shared _servidor As ServidorLicencias

    Public ReadOnly Property Excel As New Excel.Application
    Public ReadOnly Property Complemento As New ThisAddIn
    Public ReadOnly Property Cinta As New MiRibbon
    Public ReadOnly Property Ventanas As New Dictionary(Of Excel.Window, VentanaLibro)
    Private WithEvents reloj As New Timer With {.Interval = 250}

    ''' <summary>El servidor de licencias sustituto, uno por proceso.</summary>
    Public Shared ReadOnly Property Servidor As ServidorLicencias
        Get
            If _servidor Is Nothing Then
                _servidor = New ServidorLicencias()
                ExcelAddIn1.My.Settings.ServidorLicencias = _servidor.Direccion
            End If
            Return _servidor
        End Get
    End Property

    ''' <summary>Arranca Excel con el complemento y los libros indicados, como hace Excel al abrirse.</summary>
    Public Shared Function Arrancar(ParamArray archivos As String()) As Anfitrion
        Servidor.ToString()
        Dim host As New Anfitrion
        Dim xl = host.Excel
        If archivos.Length = 0 Then xl.Workbooks.Add() Else xl.Workbooks.Open(IO.Path.GetFullPath(archivos(0)))
        host.Complemento.Application = xl
        Globals.ThisAddIn = host.Complemento
        Globals.Ribbons.MiRibbon = host.Cinta
        ' Como Excel, el panel se muestra, oculta o ancla en cuanto el complemento lo pide
        AddHandler host.Complemento.CustomTaskPanes.PanelAgregado, Sub(p)
                                                                      AddHandler p.VisibleChanged, Sub() host.Sincronizar()
                                                                      AddHandler p.DockPositionChanged, Sub() host.Sincronizar()
                                                                      host.Sincronizar()
                                                                  End Sub
        host.Complemento.DispararStartup()
        For Each archivo In archivos.Skip(1)
            xl.Workbooks.Open(IO.Path.GetFullPath(archivo))
        Next
        host.Sincronizar()
        host.reloj.Start()
        Return host
    End Function

    ''' <summary>Pone las ventanas al día con Excel: crea las que faltan, cierra las de libros cerrados y refresca el resto.</summary>
    Public Sub Sincronizar()
        Dim vivas As New List(Of Excel.Window)
        For Each wn As Excel.Window In Excel.Windows
            vivas.Add(wn)
            If wn.Visible AndAlso Not Ventanas.ContainsKey(wn) Then
                Dim v As New VentanaLibro(Me, wn)
                Ventanas.Add(wn, v)
                v.Show()
            End If
        Next
        For Each wn In Ventanas.Keys.ToList()
            If Not vivas.Contains(wn) OrElse Not wn.Visible Then
                Ventanas(wn).CerrarSinPreguntar()
                Ventanas.Remove(wn)
            Else
                Ventanas(wn).Refrescar()
            End If
        Next
    End Sub

    ''' <summary>Los paneles del complemento que pertenecen a una ventana.</summary>
    Public Function PanelesDe(wn As Excel.Window) As List(Of CustomTaskPane)
        Return Complemento.CustomTaskPanes.Where(Function(p) p.Window Is wn).ToList()
    End Function

    ''' <summary>Cierra Excel: cada libro dispara WorkbookBeforeClose y al final el complemento recibe Shutdown.</summary>
    Public Sub Cerrar()
        reloj.Stop()
        For Each wb In Excel.Workbooks.Cast(Of Excel.Workbook).ToList()
            wb.Close(False)
        Next
        Sincronizar()
        Complemento.DispararShutdown()
    End Sub

    Private Sub reloj_Tick(sender As Object, e As EventArgs) Handles reloj.Tick
        Sincronizar()
    End Sub
End Class

''' <summary>Una ventana de libro: la cinta arriba, la hoja en el centro, las pestañas abajo y el panel anclado.</summary>
Public Class VentanaLibro
    Inherits Form

    Private ReadOnly host As Anfitrion
    Public ReadOnly Property Ventana As Excel.Window
    Public ReadOnly Property BotonCinta As New CheckBox With {.Appearance = Appearance.Button, .Text = "Mostrar/Ocultar panel", .AutoSize = True}
    Public ReadOnly Property Pestanas As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 28, .WrapContents = False}
    Private ReadOnly hoja As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .BackColor = Color.White}
    Private ReadOnly divisor As New Splitter
    Private flotante As Form
    Private cerrando As Boolean
    Private firma As String

    Public Sub New(host As Anfitrion, wn As Excel.Window)
        Me.host = host
        Ventana = wn
        Size = New Size(1000, 650)
        Dim cinta As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
        cinta.Controls.Add(BotonCinta)
        AddHandler BotonCinta.Click, Sub() host.Cinta.btnMostrarOcultar.PerformClick()
        Controls.Add(hoja)
        Controls.Add(divisor)
        Controls.Add(Pestanas)
        Controls.Add(cinta)
        Refrescar()
    End Sub

    Public Sub Refrescar()
        Dim wb As Excel.Workbook = Ventana.Parent
        Text = Ventana.Caption & " - Excel"
        BotonCinta.Checked = host.Cinta.btnMostrarOcultar.Checked
        Pestanas.Visible = Ventana.DisplayWorkbookTabs
        Dim activa As Excel.Worksheet = TryCast(wb.ActiveSheet, Excel.Worksheet)
        hoja.Text = If(activa Is Nothing, "", activa.Name)
        Dim nuevaFirma As String = String.Join("|", wb.Sheets.Cast(Of Excel.Worksheet).Select(Function(s) s.Name & ":" & CStr(s.Visible) & ":" & CStr(s.Tab.Color) & ":" & CStr(s Is activa)))
        If nuevaFirma <> firma Then
            firma = nuevaFirma
            Pestanas.Controls.Clear()
            For Each s As Excel.Worksheet In wb.Sheets
                If s.Visible <> Excel.XlSheetVisibility.xlSheetVisible Then Continue For
                Dim pestana As New Button With {.Text = s.Name, .AutoSize = True, .FlatStyle = FlatStyle.Flat}
                If Not TypeOf s.Tab.Color Is Boolean Then pestana.BackColor = ColorTranslator.FromOle(CInt(s.Tab.Color))
                If s Is activa Then pestana.Font = New Font(pestana.Font, FontStyle.Bold)
                Dim destino = s
                AddHandler pestana.Click, Sub() destino.Activate()
                Pestanas.Controls.Add(pestana)
            Next
        End If
        For Each panel In host.PanelesDe(Ventana)
            Colocar(panel)
        Next
    End Sub

    ''' <summary>Ancla el control del panel según su DockPosition, o lo pone en una ventana flotante.</summary>
    Private Sub Colocar(panel As CustomTaskPane)
        Dim c = panel.Control
        If panel.DockPosition = MsoCTPDockPosition.msoCTPDockPositionFloating Then
            If flotante Is Nothing Then
                flotante = New Form With {.Text = panel.Title, .FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False, .ClientSize = c.Size}
                AddHandler flotante.FormClosing, Sub(s, e)
                                                     If cerrando Then Return
                                                     e.Cancel = True
                                                     panel.Visible = False
                                                 End Sub
                c.Dock = DockStyle.Fill
                flotante.Controls.Add(c)
                flotante.Show(Me)
            End If
            flotante.Visible = panel.Visible
            divisor.Visible = False
            Return
        End If
        If flotante IsNot Nothing Then
            flotante.Controls.Remove(c)
            cerrando = True
            flotante.Close()
            cerrando = False
            flotante = Nothing
        End If
        Dim lado = LadoDeAnclaje(panel.DockPosition)
        If c.Parent IsNot Me Then
            Controls.Add(c)
            Controls.SetChildIndex(c, Controls.GetChildIndex(divisor) + 1)
        End If
        c.Dock = lado
        divisor.Dock = lado
        c.Visible = panel.Visible
        divisor.Visible = panel.Visible
    End Sub

    Private Shared Function LadoDeAnclaje(posicion As MsoCTPDockPosition) As DockStyle
        Select Case posicion
            Case MsoCTPDockPosition.msoCTPDockPositionLeft : Return DockStyle.Left
            Case MsoCTPDockPosition.msoCTPDockPositionTop : Return DockStyle.Top
            Case MsoCTPDockPosition.msoCTPDockPositionBottom : Return DockStyle.Bottom
            Case Else : Return DockStyle.Right
        End Select
    End Function

    Protected Overrides Sub OnActivated(e As EventArgs)
        MyBase.OnActivated(e)
        If host.Excel.ActiveWindow IsNot Ventana Then Ventana.Activate()
    End Sub

    ''' <summary>Cerrar la ventana cierra su libro, como en Excel; Cancel en WorkbookBeforeClose lo impide.</summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If cerrando Then Return
        Dim wb As Excel.Workbook = Ventana.Parent
        wb.Close(False)
        e.Cancel = host.Excel.Workbooks.Cast(Of Excel.Workbook).Contains(wb)
        If e.Cancel Then Return
        host.Ventanas.Remove(Ventana)
        If host.Ventanas.Count = 0 Then host.Cerrar() : Application.ExitThread()
    End Sub

    Friend Sub CerrarSinPreguntar()
        cerrando = True
        Close()
    End Sub
End Class

Module Programa
    Sub Main(args As String())
        Application.EnableVisualStyles()
        Anfitrion.Arrancar(args)
        Application.Run()
    End Sub
End Module

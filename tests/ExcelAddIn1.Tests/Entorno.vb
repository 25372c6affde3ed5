Imports System.Reflection
Imports ClosedXML.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports ExcelHost

<Assembly: Global.Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Prepara cada prueba: ajustes en una carpeta temporal, libros .xlsx hechos en la prueba y el complemento
''' arrancado con el mismo cableado que el ejemplo de anfitrión.
''' </summary>
Public Module Entorno
    Public ReadOnly Carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "pruebas-complemento-" & Process.GetCurrentProcess().Id)

    Sub New()
        IO.Directory.CreateDirectory(Carpeta)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", IO.Path.Combine(Carpeta, "datos"))
        ' Ajustes por defecto en cada ejecución, aunque algo los haya leído antes de llegar aquí
        ExcelAddIn1.My.Settings.Reset()
        ' El cuadro de archivo de Mono empieza en la última carpeta guardada en ~/.mono/mwf_config; si ya no existe,
        ' empieza en Desktop://, donde escribir una ruta completa lo cuelga: que empiece en la carpeta de las pruebas
        GetType(Form).Assembly.GetType("System.Windows.Forms.MWFConfig").GetMethod("SetValue", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, {"FileDialog", "LastFolder", Carpeta})
    End Sub

    ' Asegura el entorno (carpeta y ajustes) antes de que una prueba lea un ajuste
    Public Sub Preparar()
    End Sub

    ''' <summary>Escribe un .xlsx con las hojas dadas y, si hay filas, una ___ConfigTree muy oculta con ellas.</summary>
    Public Function CrearLibro(nombre As String, hojas As String(), ParamArray filasConfig As String()()) As String
        Dim ruta = IO.Path.Combine(Carpeta, nombre & ".xlsx")
        Using wb As New XLWorkbook()
            For Each h In hojas
                wb.Worksheets.Add(h)
            Next
            If filasConfig.Length > 0 Then
                Dim ws = wb.Worksheets.Add("___ConfigTree")
                ws.Visibility = XLWorksheetVisibility.VeryHidden
                For f = 0 To filasConfig.Length - 1
                    For c = 0 To filasConfig(f).Length - 1
                        If filasConfig(f)(c) <> "" Then ws.Cell(f + 1, c + 1).Value = filasConfig(f)(c)
                    Next
                Next
            End If
            wb.SaveAs(ruta)
        End Using
        Return ruta
    End Function

    ''' <summary>Arranca Excel con el complemento. licenciado simula el estado que deja una activación.</summary>
    Public Function Arrancar(licenciado As Boolean, ParamArray libros As String()) As Anfitrion
        ExcelAddIn1.Funciones.CtrlActivados = licenciado
        ExcelAddIn1.Funciones.VersionEntregaAPP = If(licenciado, "3", "-1")
        Dim host = Anfitrion.Arrancar(libros)
        ' Como un usuario, que no actúa hasta que Excel termina de arrancar (OnUpdate y recargas pendientes)
        Esperar(Function() False, 0.5)
        Return host
    End Function

    ''' <summary>El panel de la ventana n (base 0) del anfitrión.</summary>
    Public Function Panel(host As Anfitrion, Optional n As Integer = 0) As ExcelAddIn1.MiPanelControl
        Dim wn As Excel.Window = host.Excel.Windows(n + 1)
        Return DirectCast(host.PanelesDe(wn).Single().Control, ExcelAddIn1.MiPanelControl)
    End Function

    ''' <summary>Procesa mensajes hasta que se cumple la condición o pasan los segundos.</summary>
    Public Function Esperar(condicion As Func(Of Boolean), Optional segundos As Double = 5) As Boolean
        Dim limite = DateTime.Now.AddSeconds(segundos)
        Do
            Application.DoEvents()
            If condicion() Then Return True
            Threading.Thread.Sleep(20)
        Loop While DateTime.Now < limite
        Return False
    End Function

    ''' <summary>Nombres de las pestañas del libro, en orden.</summary>
    Public Function Pestanas(wb As Excel.Workbook) As String()
        Return wb.Sheets.Cast(Of Excel.Worksheet).Select(Function(s) s.Name).ToArray()
    End Function

    ''' <summary>La fila de ___ConfigTree como lista de textos, hasta la primera celda vacía desde la columna 3.</summary>
    Public Function FilasConfig(wb As Excel.Workbook) As List(Of String())
        Dim filas As New List(Of String())
        Dim ws As Excel.Worksheet = wb.Sheets("___ConfigTree")
        Dim f = 1
        While ws.Cells(f, 1).Value IsNot Nothing
            Dim fila As New List(Of String) From {CStr(ws.Cells(f, 1).Value), CStr(ws.Cells(f, 2).Value)}
            Dim c = 3
            While ws.Cells(f, c).Value IsNot Nothing
                fila.Add(CStr(ws.Cells(f, c).Value))
                c += 1
            End While
            filas.Add(fila.ToArray())
            f += 1
        End While
        Return filas
    End Function

    ''' <summary>El nodo del árbol por su ruta de textos, como "Trimestre\Enero".</summary>
    Public Function Nodo(p As ExcelAddIn1.MiPanelControl, ruta As String) As TreeNode
        Dim nodos = p.TreeView1.Nodes(0).Nodes
        Dim hallado As TreeNode = Nothing
        For Each parte In ruta.Split("\"c)
            hallado = nodos.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = parte)
            If hallado Is Nothing Then Return Nothing
            nodos = hallado.Nodes
        Next
        Return hallado
    End Function

    ''' <summary>Lanza un evento protegido del árbol (OnNodeMouseClick, OnKeyDown, OnDragDrop...) como el ratón o el teclado.</summary>
    Public Sub Lanzar(arbol As TreeView, metodo As String, args As EventArgs)
        arbol.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(arbol, {args})
    End Sub

    ''' <summary>Clic sobre el nodo de la ruta ("" la raíz) como lo da el ratón.</summary>
    Public Sub Clic(p As ExcelAddIn1.MiPanelControl, ruta As String, boton As MouseButtons)
        Dim n = If(ruta = "", p.TreeView1.Nodes(0), Nodo(p, ruta))
        Lanzar(p.TreeView1, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(n, boton, 1, n.Bounds.X + 2, n.Bounds.Y + 2))
    End Sub

    ''' <summary>Los textos de los hijos de un nodo (o de la raíz).</summary>
    Public Function Hijos(p As ExcelAddIn1.MiPanelControl, Optional ruta As String = "") As String()
        Dim n = If(ruta = "", p.TreeView1.Nodes(0), Nodo(p, ruta))
        Return n.Nodes.Cast(Of TreeNode).Select(Function(x) x.Text).ToArray()
    End Function
End Module

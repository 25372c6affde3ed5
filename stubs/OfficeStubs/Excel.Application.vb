' Sustituto de Excel.Application (Microsoft.Office.Interop.Excel): la aplicación en memoria con sus
' eventos, ventanas (Windows, Window) y cuadros de diálogo (Dialogs, Dialog). Cada cambio de hojas
' termina avisando una vez a CommandBars.OnUpdate.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        Public Event NewWorkbook(Wb As Workbook)
        Public Event WorkbookOpen(Wb As Workbook)
        Public Event WindowActivate(Wb As Workbook, Wn As Window)
        Public Event WorkbookBeforeClose(Wb As Workbook, ByRef Cancel As Boolean)
        Public Event WorkbookNewSheet(Wb As Workbook, Sh As Object)
        Public Event SheetBeforeDelete(Sh As Object)
        Public Event SheetDeactivate(Sh As Object)
        Public Event SheetActivate(Sh As Object)
        Public Event SheetSelectionChange(Sh As Object, Target As Range)
        Public Event SheetChange(Sh As Object, Target As Range)

        Public Property EnableEvents As Boolean = True
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars
        Public ReadOnly Property Workbooks As Workbooks
        Public ReadOnly Property Windows As Windows
        Public ReadOnly Property Dialogs As Dialogs

        Friend ReadOnly Libros As New List(Of Workbook)
        Friend ReadOnly Ventanas As New List(Of Window)
        Friend ContadorLibros As Integer
        ' Ventanas visibles por orden de activación: la última es la más reciente
        Private ReadOnly recientes As New List(Of Window)
        Private activa As Window
        Private profundidad As Integer
        Private cambioPendiente As Boolean

        ''' <summary>
        ''' Creating this object starts no Excel process and keeps everything in memory, unlike the
        ''' interop Application, whose New launches Excel.
        ''' </summary>
        Public Sub New()
            Workbooks = New Workbooks(Me)
            Windows = New Windows(Function() Ventanas)
            Dialogs = New Dialogs(Me)
        End Sub

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return activa
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return activa?.Parent
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWorkbook?.ActiveSheet
            End Get
        End Property

        ' Agrupa un cambio y lo que hagan los manejadores de sus eventos: OnUpdate se lanza una sola vez al terminar
        Friend Sub Operacion(trabajo As Action)
            profundidad += 1
            Try
                trabajo()
            Finally
                profundidad -= 1
                If profundidad = 0 AndAlso cambioPendiente Then
                    cambioPendiente = False
                    CommandBars.LanzarOnUpdate()
                End If
            End Try
        End Sub

        Friend Sub MarcarCambio()
            cambioPendiente = True
        End Sub

        ' Como en Excel, una excepción de un manejador no vuelve al código que provocó el evento
        Private Sub Lanzar(evento As Action)
            If Not EnableEvents Then Return
            Try
                evento()
            Catch ex As Exception
                System.Diagnostics.Debug.WriteLine("Excepción en un manejador de evento de Excel: " & ex.Message)
            End Try
        End Sub

        Friend Sub EvNuevoLibro(wb As Workbook)
            Lanzar(Sub() RaiseEvent NewWorkbook(wb))
        End Sub
        Friend Sub EvLibroAbierto(wb As Workbook)
            Lanzar(Sub() RaiseEvent WorkbookOpen(wb))
        End Sub
        Friend Function EvAntesDeCerrar(wb As Workbook) As Boolean
            Dim cancelar As Boolean
            Lanzar(Sub() RaiseEvent WorkbookBeforeClose(wb, cancelar))
            Return cancelar
        End Function
        Friend Sub EvNuevaHoja(wb As Workbook, sh As Worksheet)
            Lanzar(Sub() RaiseEvent WorkbookNewSheet(wb, sh))
        End Sub
        Friend Sub EvAntesDeBorrar(sh As Worksheet)
            Lanzar(Sub() RaiseEvent SheetBeforeDelete(sh))
        End Sub
        Friend Sub EvDesactivar(sh As Worksheet)
            Lanzar(Sub() RaiseEvent SheetDeactivate(sh))
        End Sub
        Friend Sub EvActivar(sh As Worksheet)
            Lanzar(Sub() RaiseEvent SheetActivate(sh))
        End Sub
        Friend Sub EvCambioCeldas(sh As Worksheet, rango As Range)
            Lanzar(Sub() RaiseEvent SheetChange(sh, rango))
        End Sub

        ' Hace activa la ventana; "antes" corre ya activa y antes de WindowActivate (NewWorkbook, WorkbookOpen)
        Friend Sub ActivarVentana(wn As Window, Optional antes As Action = Nothing)
            recientes.Remove(wn)
            recientes.Add(wn)
            Dim cambia = wn IsNot activa
            activa = wn
            If cambia Then MarcarCambio()
            antes?.Invoke()
            If cambia Then Lanzar(Sub() RaiseEvent WindowActivate(wn.Parent, wn))
        End Sub

        ' Al cerrar u ocultar la ventana activa pasa a ser activa la visible usada más recientemente
        Friend Sub QuitarVentana(wn As Window, cerrar As Boolean)
            If cerrar Then Ventanas.Remove(wn)
            recientes.Remove(wn)
            If wn IsNot activa Then Return
            activa = Nothing
            MarcarCambio()
            Dim siguiente = recientes.LastOrDefault(Function(w) w.Visible)
            If siguiente IsNot Nothing Then ActivarVentana(siguiente)
        End Sub
    End Class

    Public Class Windows
        Implements IEnumerable
        Private ReadOnly origen As Func(Of IEnumerable(Of Window))

        Friend Sub New(origen As Func(Of IEnumerable(Of Window)))
            Me.origen = origen
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return origen().Count()
            End Get
        End Property

        ' Índice desde 1 o título de la ventana
        Default Public ReadOnly Property Item(Index As Object) As Window
            Get
                Dim lista = origen().ToList()
                Dim wn = If(TypeOf Index Is String, lista.FirstOrDefault(Function(w) String.Equals(w.Caption, CStr(Index), StringComparison.OrdinalIgnoreCase)), lista.ElementAtOrDefault(CInt(Index) - 1))
                If wn Is Nothing Then Throw ErrorIndice()
                Return wn
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return origen().ToList().GetEnumerator()
        End Function
    End Class

    Public Class Window
        Private Shared ultimoHwnd As Integer = 65536
        Private esVisible As Boolean = True
        Private pestanas As Boolean = True

        ''' <summary>
        ''' This is a made-up number from a shared counter that starts at 65536 and rises by 2 for
        ''' each window, whereas in Excel Hwnd is the real handle of the window.
        ''' </summary>
        Public ReadOnly Property Hwnd As Integer
        Public ReadOnly Property Parent As Workbook

        Friend Sub New(libro As Workbook)
            Parent = libro
            ultimoHwnd += 2
            Hwnd = ultimoHwnd
        End Sub

        ''' <summary>
        ''' Here Caption is read-only and always equals the workbook name, whereas in Excel it can
        ''' be set and can differ, such as with a ":2" suffix when a workbook has a second window.
        ''' </summary>
        Public ReadOnly Property Caption As String
            Get
                Return Parent.Name
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return esVisible
            End Get
            Set(value As Boolean)
                Dim app = Parent.Application
                app.Operacion(Sub()
                                  If value = esVisible Then Return
                                  esVisible = value
                                  app.MarcarCambio()
                                  If Not value Then
                                      app.QuitarVentana(Me, False)
                                  ElseIf app.ActiveWindow Is Nothing Then
                                      app.ActivarVentana(Me)
                                  End If
                              End Sub)
            End Set
        End Property

        Public Property DisplayWorkbookTabs As Boolean
            Get
                Return pestanas
            End Get
            Set(value As Boolean)
                Parent.Application.Operacion(Sub()
                                                 If value = pestanas Then Return
                                                 pestanas = value
                                                 Parent.Application.MarcarCambio()
                                             End Sub)
            End Set
        End Property

        Public Sub Activate()
            Parent.Application.Operacion(Sub() Parent.Application.ActivarVentana(Me))
        End Sub
    End Class

    Public Class Dialogs
        Private ReadOnly app As Application

        Friend Sub New(app As Application)
            Me.app = app
        End Sub

        Default Public ReadOnly Property Item(Index As XlBuiltInDialog) As Dialog
            Get
                Return New Dialog(app, Index)
            End Get
        End Property
    End Class

    Public Class Dialog
        Private ReadOnly app As Application
        Private ReadOnly tipo As XlBuiltInDialog

        Friend Sub New(app As Application, tipo As XlBuiltInDialog)
            Me.app = app
            Me.tipo = tipo
        End Sub

        ' Guardar como: pide la ruta y guarda el libro activo. Imprimir: ventana que nombra lo que se imprimiría
        Public Function Show() As Boolean
            Dim wb = app.ActiveWorkbook
            If wb Is Nothing Then Throw ErrorExcel("No hay ningún libro activo.")
            ' Only Print gets its own form, and every other XlBuiltInDialog value falls through to
            ' the Save As path below; in Excel each built-in dialog shows its own dialog, and Show
            ' takes optional arguments that this one lacks.
            If tipo = XlBuiltInDialog.xlDialogPrint Then
                Using f As New FormImprimir(wb)
                    Return f.ShowDialog() = DialogResult.OK
                End Using
            End If
            Using d As New SaveFileDialog With {.Title = "Guardar como", .Filter = "Libro de Excel (*.xlsx)|*.xlsx",
                                                .DefaultExt = "xlsx", .FileName = IO.Path.GetFileNameWithoutExtension(wb.Name)}
                If wb.Path <> "" Then d.InitialDirectory = wb.Path
                If d.ShowDialog() <> DialogResult.OK Then Return False
                wb.SaveAs(d.FileName, XlFileFormat.xlOpenXMLWorkbook)
                Return True
            End Using
        End Function
    End Class

    ' Ventana del cuadro Imprimir: libro y hojas seleccionadas; no imprime nada
    Friend Class FormImprimir
        Inherits Form

        Public Sub New(wb As Workbook)
            Text = "Imprimir"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            ClientSize = New Size(380, 150)
            Dim hojas = If(wb.Seleccion.Count > 0, wb.Seleccion, New List(Of Worksheet) From {CType(wb.ActiveSheet, Worksheet)})
            Dim aceptar As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Location = New Point(204, 112), .Size = New Size(80, 26)}
            Dim cancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel, .Location = New Point(290, 112), .Size = New Size(80, 26)}
            Controls.Add(New Label With {.Location = New Point(12, 12), .Size = New Size(356, 90),
                         .Text = "Libro: " & wb.Name & vbCrLf & "Hojas que se imprimirían: " & String.Join(", ", hojas.Select(Function(h) h.Name))})
            Controls.Add(aceptar)
            Controls.Add(cancelar)
            AcceptButton = aceptar
            CancelButton = cancelar
        End Sub
    End Class

    Friend Module Utilidades
        Friend Function Vacio(o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is System.Reflection.Missing
        End Function

        ' Error 1004 de Excel
        Friend Function ErrorExcel(mensaje As String) As COMException
            Return New COMException(mensaje, &H800A03EC)
        End Function

        Friend Function ErrorIndice() As COMException
            Return New COMException("Índice fuera del intervalo.", &H8002000B)
        End Function
    End Module
End Namespace

' Sustituto de Workbooks, Workbook y Sheets de Excel (Microsoft.Office.Interop.Excel): libros en memoria
' que se abren y se guardan como .xlsx reales con ClosedXML (nombres y orden de hojas, valores,
' visibilidad incluida la muy oculta y colores de pestaña).
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel
    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly app As Application

        Friend Sub New(app As Application)
            Me.app = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return app.Libros.Count
            End Get
        End Property

        ' Índice desde 1 o nombre del libro sin distinguir mayúsculas
        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                Dim wb = If(TypeOf Index Is String, app.Libros.FirstOrDefault(Function(w) String.Equals(w.Name, CStr(Index), StringComparison.OrdinalIgnoreCase)), app.Libros.ElementAtOrDefault(CInt(Index) - 1))
                If wb Is Nothing Then Throw ErrorIndice()
                Return wb
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return app.Libros.ToList().GetEnumerator()
        End Function

        ' Libro nuevo "LibroN" con una hoja "Hoja1" y una ventana; queda activo y lanza NewWorkbook
        Public Function Add() As Workbook
            ' Each new workbook here gets exactly one sheet, whatever the SheetsInNewWorkbook
            ' setting is, whereas Excel creates the number of sheets that setting asks for.
            app.ContadorLibros += 1
            Dim wb As New Workbook(app, "Libro" & app.ContadorLibros)
            wb.Hojas.Add(New Worksheet(wb, wb.NombreNuevo()))
            wb.Activa = wb.Hojas(0)
            wb.Seleccion.Add(wb.Activa)
            Return Registrar(wb, False)
        End Function

        ' Abre un .xlsx (o activa el libro si ya está abierto); queda activo y lanza WorkbookOpen
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            ' UpdateLinks and ReadOnly are accepted and ignored in this stub, whereas Excel opens
            ' the file read-only when ReadOnly is True.
            Dim ruta = IO.Path.GetFullPath(Filename)
            Dim abierto = app.Libros.FirstOrDefault(Function(w) String.Equals(w.FullName, ruta, StringComparison.OrdinalIgnoreCase))
            If abierto IsNot Nothing Then
                abierto.Activate()
                Return abierto
            End If
            If Not IO.File.Exists(ruta) Then Throw ErrorExcel("No se encuentra el archivo '" & ruta & "'.")
            ' Files are read only through ClosedXML, so formats that Excel opens but ClosedXML
            ' cannot read, such as .xls or .csv, fail here instead of opening.
            Return Registrar(ArchivoXlsx.Leer(app, ruta), True)
        End Function

        Friend Function Registrar(wb As Workbook, abierto As Boolean) As Workbook
            app.Operacion(Sub()
                              app.Libros.Add(wb)
                              Dim wn As New Window(wb)
                              app.Ventanas.Add(wn)
                              app.ActivarVentana(wn, Sub() If abierto Then app.EvLibroAbierto(wb) Else app.EvNuevoLibro(wb))
                          End Sub)
            Return wb
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Application As Application
        Public ReadOnly Property Sheets As Sheets
        ' Este sustituto no tiene hojas de gráfico: las hojas de cálculo son todas las hojas
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Sheets
            End Get
        End Property
        Public ReadOnly Property Windows As Windows
        Friend ReadOnly Hojas As New List(Of Worksheet)
        Friend ReadOnly Seleccion As New List(Of Worksheet)
        Friend Activa As Worksheet
        Friend ContadorHojas As Integer
        Private nombre As String
        Private ruta As String = ""

        Friend Sub New(app As Application, nombre As String)
            Application = app
            Me.nombre = nombre
            Sheets = New Sheets(Me, Nothing)
            Windows = New Windows(Function() app.Ventanas.Where(Function(w) w.Parent Is Me))
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return nombre
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return If(ruta = "", nombre, ruta)
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return If(ruta = "", "", IO.Path.GetDirectoryName(ruta))
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return Activa
            End Get
        End Property

        Public Sub Activate()
            Application.Operacion(Sub() Application.ActivarVentana(Windows(1)))
        End Sub

        ' Lanza WorkbookBeforeClose (respeta Cancel) y quita el libro y sus ventanas
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            Application.Operacion(Sub()
                                      If Not Application.Libros.Contains(Me) OrElse Application.EvAntesDeCerrar(Me) Then Return
                                      ' If SaveChanges is omitted, the workbook simply closes
                                      ' without saving, where Excel would prompt the user. If it
                                      ' is True and the workbook has no file path, nothing is
                                      ' written, where Excel would ask for a file name.
                                      If Not Vacio(SaveChanges) AndAlso CBool(SaveChanges) AndAlso ruta <> "" Then ArchivoXlsx.Guardar(Me, ruta)
                                      Application.Libros.Remove(Me)
                                      For Each wn In Application.Ventanas.Where(Function(w) w.Parent Is Me).ToList()
                                          Application.QuitarVentana(wn, True)
                                      Next
                                  End Sub)
        End Sub

        ' Escribe el .xlsx; el libro pasa a llamarse como el archivo
        Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing)
            ' FileFormat is ignored: the file is always written as .xlsx by ClosedXML, whatever
            ' extension or format is requested, unlike Excel, which writes the requested format.
            Dim destino = IO.Path.GetFullPath(CStr(Filename))
            If IO.Path.GetExtension(destino) = "" Then destino &= ".xlsx"
            ArchivoXlsx.Guardar(Me, destino)
            Application.Operacion(Sub()
                                      ruta = destino
                                      nombre = IO.Path.GetFileName(destino)
                                      Application.MarcarCambio()
                                  End Sub)
        End Sub

        Friend Sub FijarRuta(destino As String)
            ruta = destino
            nombre = IO.Path.GetFileName(destino)
        End Sub

        Friend Function Buscar(nombreHoja As String) As Worksheet
            Return Hojas.FirstOrDefault(Function(h) String.Equals(h.Name, nombreHoja, StringComparison.OrdinalIgnoreCase))
        End Function

        ' "HojaN" con el siguiente N libre del contador del libro
        Friend Function NombreNuevo() As String
            Do
                ContadorHojas += 1
                If Buscar("Hoja" & ContadorHojas) Is Nothing Then Return "Hoja" & ContadorHojas
            Loop
        End Function

        ' Para un libro abierto o copiado: el mayor N de sus hojas "HojaN"
        Friend Function MayorNumeroDeHoja() As Integer
            Dim n As Integer
            Return Hojas.Select(Function(h) If(h.Name.StartsWith("Hoja", StringComparison.OrdinalIgnoreCase) AndAlso Integer.TryParse(h.Name.Substring(4), n), n, 0)).DefaultIfEmpty(0).Max()
        End Function

        ' El nombre de la copia: el mismo si está libre, si no "Nombre (2)", "Nombre (3)"...
        Friend Function NombreCopia(original As String) As String
            If Buscar(original) Is Nothing Then Return original
            Dim k = 2
            Do
                Dim sufijo = " (" & k & ")"
                Dim candidato = original.Substring(0, Math.Min(original.Length, 31 - sufijo.Length)) & sufijo
                If Buscar(candidato) Is Nothing Then Return candidato
                k += 1
            Loop
        End Function

        Friend Sub ValidarNombre(nuevo As String, propia As Worksheet)
            If String.IsNullOrEmpty(nuevo) OrElse nuevo.Length > 31 OrElse nuevo.IndexOfAny("\/?*[]:".ToCharArray()) >= 0 Then
                Throw ErrorExcel("El nombre de hoja '" & nuevo & "' no es válido: debe tener entre 1 y 31 caracteres y no contener \ / ? * [ ] :")
            End If
            Dim otra = Buscar(nuevo)
            If otra IsNot Nothing AndAlso otra IsNot propia Then Throw ErrorExcel("Ya existe una hoja con el nombre '" & nuevo & "'.")
        End Sub

        Friend Function Visibles() As Integer
            Return Hojas.Where(Function(h) h.Visible = XlSheetVisibility.xlSheetVisible).Count()
        End Function

        ' La siguiente hoja visible a la derecha; si no hay, la primera visible a la izquierda
        Friend Function SiguienteVisible(h As Worksheet) As Worksheet
            Dim i = Hojas.IndexOf(h)
            Return Hojas.Skip(i + 1).Concat(Hojas.Take(i).Reverse()).FirstOrDefault(Function(x) x.Visible = XlSheetVisibility.xlSheetVisible)
        End Function

        ' Copia las hojas (en el orden del libro) delante o detrás de otra hoja, o sin ninguna de las dos a un libro nuevo
        Friend Shared Sub CopiarHojas(origen As List(Of Worksheet), Before As Object, After As Object)
            Dim app = origen(0).Parent.Application
            Dim ordenadas = origen.OrderBy(Function(h) h.Index).ToList()
            app.Operacion(Sub()
                              If Vacio(Before) AndAlso Vacio(After) Then
                                  app.ContadorLibros += 1
                                  Dim wb As New Workbook(app, "Libro" & app.ContadorLibros)
                                  For Each h In ordenadas
                                      wb.Hojas.Add(h.Clonar(wb, h.Name))
                                  Next
                                  wb.ContadorHojas = wb.MayorNumeroDeHoja()
                                  wb.Activa = If(wb.Hojas.FirstOrDefault(Function(x) x.Visible = XlSheetVisibility.xlSheetVisible), wb.Hojas(0))
                                  wb.Seleccion.Add(wb.Activa)
                                  app.Workbooks.Registrar(wb, False)
                                  Return
                              End If
                              Dim ancla = CType(If(Vacio(Before), After, Before), Worksheet)
                              Dim destino = ancla.Parent
                              Dim pos = destino.Hojas.IndexOf(ancla) + If(Vacio(Before), 1, 0)
                              Dim copias As New List(Of Worksheet)
                              For Each h In ordenadas
                                  Dim copia = h.Clonar(destino, destino.NombreCopia(h.Name))
                                  destino.Hojas.Insert(pos + copias.Count, copia)
                                  copias.Add(copia)
                              Next
                              app.MarcarCambio()
                              If app.ActiveWorkbook IsNot destino Then destino.Activate()
                              ' Como en Excel, la copia de una hoja oculta queda oculta y no pasa a ser la activa
                              If copias(0).Visible = XlSheetVisibility.xlSheetVisible Then copias(0).Activar()
                          End Sub)
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly libro As Workbook
        ' Nothing: todas las hojas del libro; si no, las elegidas con Sheets(array)
        Private ReadOnly grupo As List(Of Worksheet)

        Friend Sub New(libro As Workbook, grupo As List(Of Worksheet))
            Me.libro = libro
            Me.grupo = grupo
        End Sub

        Private ReadOnly Property Lista As List(Of Worksheet)
            Get
                Return If(grupo, libro.Hojas)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property

        ' Índice desde 1, nombre sin distinguir mayúsculas, o un array de nombres o índices
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is Array Then
                    Return New Sheets(libro, CType(Index, Array).Cast(Of Object)().Select(Function(i) CType(Item(i), Worksheet)).ToList())
                End If
                Dim h = If(TypeOf Index Is String, Lista.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase)), Lista.ElementAtOrDefault(CInt(Index) - 1))
                If h Is Nothing Then Throw ErrorIndice()
                Return h
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.ToList().GetEnumerator()
        End Function

        ' Hoja nueva "HojaN" delante de la activa (o de Before, o detrás de After); queda activa y lanza WorkbookNewSheet
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing) As Object
            Dim nueva As Worksheet = Nothing
            libro.Application.Operacion(Sub()
                                            Dim pos = If(Not Vacio(Before), libro.Hojas.IndexOf(CType(Before, Worksheet)),
                                                      If(Not Vacio(After), libro.Hojas.IndexOf(CType(After, Worksheet)) + 1, libro.Hojas.IndexOf(libro.Activa)))
                                            nueva = New Worksheet(libro, libro.NombreNuevo())
                                            libro.Hojas.Insert(Math.Max(pos, 0), nueva)
                                            libro.Application.MarcarCambio()
                                            nueva.Activar()
                                            libro.Application.EvNuevaHoja(libro, nueva)
                                        End Sub)
            Return nueva
        End Function

        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            Workbook.CopiarHojas(Lista, Before, After)
        End Sub
    End Class

    ' Lectura y escritura de .xlsx con ClosedXML
    Friend Module ArchivoXlsx
        Friend Function Leer(app As Application, ruta As String) As Workbook
            Dim wb As New Workbook(app, "")
            wb.FijarRuta(ruta)
            Using x As New XLWorkbook(ruta)
                For Each xs In x.Worksheets.OrderBy(Function(s) s.Position)
                    Dim h As New Worksheet(wb, xs.Name)
                    h.FijarVisibilidad(If(xs.Visibility = XLWorksheetVisibility.VeryHidden, XlSheetVisibility.xlSheetVeryHidden,
                                       If(xs.Visibility = XLWorksheetVisibility.Hidden, XlSheetVisibility.xlSheetHidden, XlSheetVisibility.xlSheetVisible)))
                    If xs.TabColor IsNot Nothing AndAlso xs.TabColor.HasValue Then
                        Dim c = If(xs.TabColor.ColorType = XLColorType.Theme, x.Theme.ResolveThemeColor(xs.TabColor.ThemeColor).Color, xs.TabColor.Color)
                        h.Tab.ColorOle = c.R Or (CInt(c.G) << 8) Or (CInt(c.B) << 16)
                    End If
                    ' Only cell values are loaded; formulas, number formats and styles are
                    ' dropped, so saving the workbook later writes back values alone, unlike
                    ' Excel, which keeps them.
                    For Each celda In xs.CellsUsed()
                        Dim v = celda.Value
                        Dim valor As Object = Nothing
                        ' Cells holding an error value such as #N/A match no case and are read
                        ' back as empty, whereas Excel's Value returns an error code for them.
                        Select Case v.Type
                            Case XLDataType.Text : valor = v.GetText()
                            Case XLDataType.Number : valor = v.GetNumber()
                            Case XLDataType.Boolean : valor = v.GetBoolean()
                            Case XLDataType.DateTime : valor = v.GetDateTime()
                            Case XLDataType.TimeSpan : valor = v.GetTimeSpan().TotalDays
                        End Select
                        If valor IsNot Nothing AndAlso Not valor.Equals("") Then h.Celdas(Worksheet.Clave(celda.Address.RowNumber, celda.Address.ColumnNumber)) = valor
                    Next
                    wb.Hojas.Add(h)
                    If xs.TabActive AndAlso h.Visible = XlSheetVisibility.xlSheetVisible Then wb.Activa = h
                Next
            End Using
            wb.ContadorHojas = wb.MayorNumeroDeHoja()
            If wb.Activa Is Nothing Then wb.Activa = If(wb.Hojas.FirstOrDefault(Function(h) h.Visible = XlSheetVisibility.xlSheetVisible), wb.Hojas(0))
            wb.Seleccion.Add(wb.Activa)
            Return wb
        End Function

        Friend Sub Guardar(wb As Workbook, ruta As String)
            Using x As New XLWorkbook()
                For Each h In wb.Hojas
                    Dim xs = x.Worksheets.Add(h.Name)
                    xs.Visibility = If(h.Visible = XlSheetVisibility.xlSheetVeryHidden, XLWorksheetVisibility.VeryHidden,
                                    If(h.Visible = XlSheetVisibility.xlSheetHidden, XLWorksheetVisibility.Hidden, XLWorksheetVisibility.Visible))
                    If h.Tab.ColorOle.HasValue Then
                        Dim ole = h.Tab.ColorOle.Value
                        xs.TabColor = XLColor.FromArgb(ole And 255, (ole >> 8) And 255, (ole >> 16) And 255)
                    End If
                    For Each kv In h.Celdas
                        Dim celda = xs.Cell(CInt(kv.Key \ 65536), CInt(kv.Key Mod 65536))
                        Select Case True
                            Case TypeOf kv.Value Is Double : celda.Value = CDbl(kv.Value)
                            Case TypeOf kv.Value Is Boolean : celda.Value = CBool(kv.Value)
                            Case TypeOf kv.Value Is Date : celda.Value = CDate(kv.Value)
                            Case Else : celda.Value = CStr(kv.Value)
                        End Select
                    Next
                    xs.TabActive = h Is wb.Activa
                    xs.TabSelected = h Is wb.Activa OrElse wb.Seleccion.Contains(h)
                Next
                x.SaveAs(ruta)
            End Using
        End Sub
    End Module
End Namespace

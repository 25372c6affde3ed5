' Sustituto de Worksheet y Tab de Excel (Microsoft.Office.Interop.Excel): una hoja en memoria con sus
' celdas, visibilidad, color de pestaña y protección, con las reglas de Excel para nombres, hojas
' visibles, activación, copia, movimiento y borrado.
Namespace Microsoft.Office.Interop.Excel
    Public Class Worksheet
        Friend Const MaxFilas As Integer = 1048576
        Friend Const MaxColumnas As Integer = 16384
        ' Celdas no vacías; la clave es fila * 65536 + columna
        Friend Celdas As New Dictionary(Of Long, Object)
        Private ReadOnly libro As Workbook
        Private nombre As String
        Private visibilidad As XlSheetVisibility = XlSheetVisibility.xlSheetVisible
        Private protegida As Boolean
        Private contrasena As String = ""
        Private soloInterfaz As Boolean

        Public ReadOnly Property Tab As Tab

        Friend Sub New(libro As Workbook, nombre As String)
            Me.libro = libro
            Me.nombre = nombre
            Tab = New Tab(Me)
        End Sub

        Friend Shared Function Clave(fila As Integer, columna As Integer) As Long
            Return fila * 65536L + columna
        End Function

        Private ReadOnly Property App As Application
            Get
                Return libro.Application
            End Get
        End Property

        Public ReadOnly Property Parent As Workbook
            Get
                Return libro
            End Get
        End Property

        ' Posición desde 1 entre todas las hojas del libro
        Public ReadOnly Property Index As Integer
            Get
                Return libro.Hojas.IndexOf(Me) + 1
            End Get
        End Property

        Public ReadOnly Property ProtectContents As Boolean
            Get
                Return protegida
            End Get
        End Property

        Public Property Name As String
            Get
                Return nombre
            End Get
            Set(value As String)
                App.Operacion(Sub()
                                  If value = nombre Then Return
                                  libro.ValidarNombre(value, Me)
                                  nombre = value
                                  App.MarcarCambio()
                              End Sub)
            End Set
        End Property

        ' Ocultar la última hoja visible falla; si se oculta la activa, se activa la siguiente visible
        Public Property Visible As XlSheetVisibility
            Get
                Return visibilidad
            End Get
            Set(value As XlSheetVisibility)
                App.Operacion(Sub()
                                  If value = visibilidad Then Return
                                  If visibilidad = XlSheetVisibility.xlSheetVisible AndAlso libro.Visibles() = 1 Then Throw ErrorExcel("Un libro debe contener al menos una hoja visible.")
                                  visibilidad = value
                                  App.MarcarCambio()
                                  If value = XlSheetVisibility.xlSheetVisible Then Return
                                  libro.Seleccion.Remove(Me)
                                  If libro.Activa Is Me Then libro.SiguienteVisible(Me)?.Activar()
                              End Sub)
            End Set
        End Property

        Friend Sub FijarVisibilidad(valor As XlSheetVisibility)
            visibilidad = valor
        End Sub

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxFilas, MaxColumnas)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxFilas, MaxColumnas, Tipo.Filas)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxFilas, MaxColumnas, Tipo.Columnas)
            End Get
        End Property

        ' Range("A1"), Range("B:B"), Range("A1:C3"), Range("A1", celda) o Range(celda1, celda2)
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim a = If(TypeOf Cell1 Is Range, CType(Cell1, Range), Direccion(CStr(Cell1)))
                If Vacio(Cell2) Then Return a
                Dim b = If(TypeOf Cell2 Is Range, CType(Cell2, Range), Direccion(CStr(Cell2)))
                Return New Range(Me, Math.Min(a.F1, b.F1), Math.Min(a.C1, b.C1), Math.Max(a.F2, b.F2), Math.Max(a.C2, b.C2))
            End Get
        End Property

        ' Del primer al último uso de filas y columnas; A1 en una hoja vacía
        Public ReadOnly Property UsedRange As Range
            Get
                If Celdas.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Dim filas = Celdas.Keys.Select(Function(k) CInt(k \ 65536)).ToList()
                Dim columnas = Celdas.Keys.Select(Function(k) CInt(k Mod 65536)).ToList()
                Return New Range(Me, filas.Min(), columnas.Min(), filas.Max(), columnas.Max())
            End Get
        End Property

        Private Function Direccion(texto As String) As Range
            Dim f1 = MaxFilas, c1 = MaxColumnas, f2 = 1, c2 = 1
            For Each parte In texto.Replace("$", "").ToUpperInvariant().Split(":"c)
                Dim m = Text.RegularExpressions.Regex.Match(parte, "^([A-Z]{0,3})(\d{0,7})$")
                If parte = "" OrElse Not m.Success Then Throw ErrorExcel("Referencia no válida: " & texto)
                Dim letras = m.Groups(1).Value, digitos = m.Groups(2).Value
                Dim columna = letras.Aggregate(0, Function(n, ch) n * 26 + AscW(ch) - 64)
                f1 = Math.Min(f1, If(digitos = "", 1, CInt(digitos)))
                f2 = Math.Max(f2, If(digitos = "", MaxFilas, CInt(digitos)))
                c1 = Math.Min(c1, If(letras = "", 1, columna))
                c2 = Math.Max(c2, If(letras = "", MaxColumnas, columna))
            Next
            Return New Range(Me, f1, c1, f2, c2)
        End Function

        ' Una hoja oculta no se puede activar; activar la hoja de otro libro activa también ese libro
        Public Sub Activate()
            App.Operacion(Sub()
                              If visibilidad <> XlSheetVisibility.xlSheetVisible Then Throw ErrorExcel("No se puede activar una hoja oculta.")
                              If App.ActiveWorkbook IsNot libro Then libro.Activate()
                              Activar()
                          End Sub)
        End Sub

        ' Cambia la hoja activa del libro: SheetDeactivate de la anterior (ya no activa) y SheetActivate de esta
        Friend Sub Activar()
            Dim anterior = libro.Activa
            libro.Seleccion.Clear()
            libro.Seleccion.Add(Me)
            If anterior Is Me Then Return
            libro.Activa = Me
            App.MarcarCambio()
            If anterior IsNot Nothing Then App.EvDesactivar(anterior)
            App.EvActivar(Me)
        End Sub

        ' Replace True (o sin él): selecciona solo esta hoja y la activa; False: la añade a la selección
        Public Sub [Select](Optional Replace As Object = Nothing)
            If Vacio(Replace) OrElse CBool(Replace) Then
                Activate()
            ElseIf visibilidad <> XlSheetVisibility.xlSheetVisible Then
                Throw ErrorExcel("No se puede seleccionar una hoja oculta.")
            ElseIf Not libro.Seleccion.Contains(Me) Then
                libro.Seleccion.Add(Me)
            End If
        End Sub

        ' Con Before/After la copia "Nombre (2)" va a ese libro y queda activa si es visible, sin WorkbookNewSheet
        ' (como en Excel, solo Sheets.Add lo lanza); sin ninguno de los dos va a un libro nuevo (NewWorkbook)
        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            Workbook.CopiarHojas(New List(Of Worksheet) From {Me}, Before, After)
        End Sub

        Friend Function Clonar(destino As Workbook, nombreCopia As String) As Worksheet
            Dim copia As New Worksheet(destino, nombreCopia) With {.visibilidad = visibilidad, .protegida = protegida, .contrasena = contrasena,
                .soloInterfaz = soloInterfaz, .Celdas = New Dictionary(Of Long, Object)(Celdas)}
            copia.Tab.ColorOle = Tab.ColorOle
            Return copia
        End Function

        ' Reordena dentro del libro; Index cambia en consecuencia
        Public Sub Move(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            App.Operacion(Sub()
                              Dim ancla = CType(If(Vacio(Before), After, Before), Worksheet)
                              If ancla Is Nothing OrElse ancla.Parent IsNot libro Then Throw ErrorExcel("Mover solo admite una hoja del mismo libro en Before o After.")
                              If ancla Is Me Then Return
                              Dim antes = libro.Hojas.IndexOf(Me)
                              libro.Hojas.Remove(Me)
                              libro.Hojas.Insert(libro.Hojas.IndexOf(ancla) + If(Vacio(Before), 1, 0), Me)
                              If libro.Hojas.IndexOf(Me) <> antes Then App.MarcarCambio()
                          End Sub)
        End Sub

        ' Lanza SheetBeforeDelete; no se borra una hoja muy oculta ni la última visible
        Public Sub Delete()
            App.Operacion(Sub()
                              If visibilidad = XlSheetVisibility.xlSheetVeryHidden Then Throw ErrorExcel("No se puede eliminar una hoja muy oculta.")
                              If visibilidad = XlSheetVisibility.xlSheetVisible AndAlso libro.Visibles() = 1 Then Throw ErrorExcel("Un libro debe contener al menos una hoja visible.")
                              App.EvAntesDeBorrar(Me)
                              Dim siguiente = If(libro.Activa Is Me, libro.SiguienteVisible(Me), Nothing)
                              libro.Hojas.Remove(Me)
                              libro.Seleccion.Remove(Me)
                              App.MarcarCambio()
                              siguiente?.Activar()
                          End Sub)
        End Sub

        ' Si ya está protegida con otra contraseña no cambia nada
        Public Sub Protect(Optional Password As Object = Nothing, Optional UserInterfaceOnly As Object = Nothing,
                           Optional AllowFormattingCells As Object = Nothing, Optional AllowSorting As Object = Nothing)
            Dim nueva = If(Vacio(Password), "", CStr(Password))
            If protegida AndAlso nueva <> contrasena Then Return
            protegida = True
            contrasena = nueva
            soloInterfaz = Not Vacio(UserInterfaceOnly) AndAlso CBool(UserInterfaceOnly)
        End Sub

        Public Sub Unprotect(Optional Password As Object = Nothing)
            If Not protegida Then Return
            If If(Vacio(Password), "", CStr(Password)) <> contrasena Then Throw ErrorExcel("La contraseña no es correcta.")
            protegida = False
        End Sub

        Friend Function Leer(fila As Integer, columna As Integer) As Object
            Dim valor As Object = Nothing
            Celdas.TryGetValue(Clave(fila, columna), valor)
            Return valor
        End Function

        ' Todo cambio de celdas pasa por aquí: protección y evento SheetChange
        Friend Sub Cambiar(rango As Range, accion As Action)
            If protegida AndAlso Not soloInterfaz Then Throw ErrorExcel("La celda que intenta cambiar está en una hoja protegida.")
            accion()
            App.EvCambioCeldas(Me, rango)
        End Sub

        ' Posiciones ocupadas (filas de una columna o columnas de una fila)
        Friend Function Ocupadas(enColumna As Boolean, linea As Integer) As HashSet(Of Integer)
            Return New HashSet(Of Integer)(From k In Celdas.Keys
                                           Where If(enColumna, k Mod 65536, k \ 65536) = linea
                                           Select CInt(If(enColumna, k \ 65536, k Mod 65536)))
        End Function

        ' Quita las celdas del rectángulo y, si se pide, desplaza hacia arriba o a la izquierda las que siguen
        Friend Sub Quitar(f1 As Integer, c1 As Integer, f2 As Integer, c2 As Integer, Optional desplazar As XlDeleteShiftDirection? = Nothing)
            Dim nuevas As New Dictionary(Of Long, Object)
            For Each kv In Celdas
                Dim f = CInt(kv.Key \ 65536), c = CInt(kv.Key Mod 65536)
                If f >= f1 AndAlso f <= f2 AndAlso c >= c1 AndAlso c <= c2 Then Continue For
                If desplazar = XlDeleteShiftDirection.xlShiftUp AndAlso c >= c1 AndAlso c <= c2 AndAlso f > f2 Then f -= f2 - f1 + 1
                If desplazar = XlDeleteShiftDirection.xlShiftToLeft AndAlso f >= f1 AndAlso f <= f2 AndAlso c > c2 Then c -= c2 - c1 + 1
                nuevas(Clave(f, c)) = kv.Value
            Next
            Celdas = nuevas
        End Sub
    End Class

    Public Class Tab
        ' Paleta de 56 colores de Excel (RGB) para ColorIndex
        Private Shared ReadOnly Paleta As Integer() = {
            &H0, &HFFFFFF, &HFF0000, &HFF00, &HFF, &HFFFF00, &HFF00FF, &HFFFF, &H800000, &H8000, &H80, &H808000, &H800080, &H8080,
            &HC0C0C0, &H808080, &H9999FF, &H993366, &HFFFFCC, &HCCFFFF, &H660066, &HFF8080, &H66CC, &HCCCCFF, &H80, &HFF00FF, &HFFFF00, &HFFFF,
            &H800080, &H800000, &H8080, &HFF, &HCCFF, &HCCFFFF, &HCCFFCC, &HFFFF99, &H99CCFF, &HFF99CC, &HCC99FF, &HFFCC99, &H3366FF, &H33CCCC,
            &H99CC00, &HFFCC00, &HFF9900, &HFF6600, &H666699, &H969696, &H3366, &H339966, &H3300, &H333300, &H993300, &H993366, &H333399, &H333333}
        Private ReadOnly hoja As Worksheet
        ' Color OLE (R + G*256 + B*65536) o Nothing sin color
        Friend ColorOle As Integer?

        Friend Sub New(hoja As Worksheet)
            Me.hoja = hoja
        End Sub

        ' False sin color; si no, el color OLE como Integer. Asignar False lo quita
        Public Property Color As Object
            Get
                Return If(ColorOle.HasValue, CObj(ColorOle.Value), CObj(False))
            End Get
            Set(value As Object)
                If Vacio(value) OrElse TypeOf value Is Boolean Then
                    Fijar(Nothing)
                Else
                    Dim c = System.Drawing.ColorTranslator.FromOle(CInt(value))
                    Fijar(c.R Or (CInt(c.G) << 8) Or (CInt(c.B) << 16))
                End If
            End Set
        End Property

        ' xlColorIndexNone sin color; si no, el índice de la paleta más parecido. Asignar xlColorIndexNone lo quita
        Public Property ColorIndex As Object
            Get
                If Not ColorOle.HasValue Then Return CInt(XlColorIndex.xlColorIndexNone)
                Dim o = ColorOle.Value
                Dim distancias = Paleta.Select(Function(p) Cuadrado((p >> 16) - (o And 255)) + Cuadrado(((p >> 8) And 255) - ((o >> 8) And 255)) + Cuadrado((p And 255) - (o >> 16))).ToList()
                Return distancias.IndexOf(distancias.Min()) + 1
            End Get
            Set(value As Object)
                Dim i = CInt(value)
                If i = XlColorIndex.xlColorIndexNone Then
                    Fijar(Nothing)
                ElseIf i >= 1 AndAlso i <= 56 Then
                    Dim p = Paleta(i - 1)
                    Fijar((p >> 16) Or (p And &HFF00) Or ((p And 255) << 16))
                Else
                    Throw ErrorExcel("Índice de color no válido: " & i)
                End If
            End Set
        End Property

        Private Shared Function Cuadrado(n As Integer) As Integer
            Return n * n
        End Function

        Private Sub Fijar(nuevo As Integer?)
            Dim app = hoja.Parent.Application
            app.Operacion(Sub()
                              If Nullable.Equals(nuevo, ColorOle) Then Return
                              ColorOle = nuevo
                              app.MarcarCambio()
                          End Sub)
        End Sub
    End Class
End Namespace

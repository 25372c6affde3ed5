' Sustituto de Range de Excel (Microsoft.Office.Interop.Excel): un rectángulo de celdas de una hoja en
' memoria, como celdas, filas o columnas, con Value, End, ClearContents y Delete como en Excel.
Namespace Microsoft.Office.Interop.Excel
    Friend Enum Tipo
        Celdas
        Filas
        Columnas
    End Enum

    Public Class Range
        Friend ReadOnly Hoja As Worksheet
        Friend ReadOnly F1, C1, F2, C2 As Integer
        Private ReadOnly clase As Tipo

        Friend Sub New(hoja As Worksheet, f1 As Integer, c1 As Integer, f2 As Integer, c2 As Integer, Optional clase As Tipo = Tipo.Celdas)
            If f1 < 1 OrElse c1 < 1 OrElse f2 > Worksheet.MaxFilas OrElse c2 > Worksheet.MaxColumnas Then Throw ErrorExcel("La referencia está fuera de la hoja.")
            Me.Hoja = hoja
            Me.F1 = Math.Min(f1, f2) : Me.F2 = Math.Max(f1, f2)
            Me.C1 = Math.Min(c1, c2) : Me.C2 = Math.Max(c1, c2)
            Me.clase = clase
        End Sub

        ' (fila, columna) relativas a la esquina; con un solo índice, la fila, la columna o la celda N
        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Range
            Get
                Dim i = CInt(RowIndex)
                If Not Vacio(ColumnIndex) Then
                    Dim f = F1 + i - 1, c = C1 + CInt(ColumnIndex) - 1
                    Return New Range(Hoja, f, c, f, c)
                End If
                Select Case clase
                    Case Tipo.Filas : Return New Range(Hoja, F1 + i - 1, C1, F1 + i - 1, C2)
                    Case Tipo.Columnas : Return New Range(Hoja, F1, C1 + i - 1, F2, C1 + i - 1)
                End Select
                Dim ancho = C2 - C1 + 1
                Return Item(1 + (i - 1) \ ancho, 1 + (i - 1) Mod ancho)
            End Get
        End Property

        ' Una celda vacía da Nothing; un texto que empieza por "'" se guarda sin el apóstrofo; Nothing o "" vacían.
        ' Como en Excel, un texto sin apóstrofo que se lee como número ("001", "2024") se guarda como número
        Public Property Value As Object
            Get
                If F1 = F2 AndAlso C1 = C2 Then Return Hoja.Leer(F1, C1)
                Dim matriz = Array.CreateInstance(GetType(Object), {F2 - F1 + 1, C2 - C1 + 1}, {1, 1})
                For f = F1 To F2
                    For c = C1 To C2
                        matriz.SetValue(Hoja.Leer(f, c), f - F1 + 1, c - C1 + 1)
                    Next
                Next
                Return matriz
            End Get
            Set(value As Object)
                Dim v As Object = If(Vacio(value) OrElse TypeOf value Is DBNull, Nothing, value)
                ' Text that starts with "=" is stored here as plain text, whereas Excel turns it
                ' into a formula. An array assigned to a multi-cell range is also stored whole in
                ' every cell below, while Excel spreads the array's elements over the cells.
                If TypeOf v Is String Then
                    Dim s = CStr(v)
                    Dim numero As Double
                    If s = "" Then
                        v = Nothing
                    ElseIf s.StartsWith("'") Then
                        v = s.Substring(1)
                    ElseIf Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, numero) AndAlso Not Double.IsNaN(numero) AndAlso Not Double.IsInfinity(numero) Then
                        v = numero
                    End If
                ElseIf TypeOf v Is Byte OrElse TypeOf v Is Short OrElse TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                    v = Convert.ToDouble(v)
                End If
                Hoja.Cambiar(Me, Sub()
                                     If v Is Nothing Then
                                         Hoja.Quitar(F1, C1, F2, C2)
                                         Return
                                     End If
                                     For f = F1 To F2
                                         For c = C1 To C2
                                             Hoja.Celdas(Worksheet.Clave(f, c)) = v
                                         Next
                                     Next
                                 End Sub)
            End Set
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return F1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Select Case clase
                    Case Tipo.Filas : Return F2 - F1 + 1
                    Case Tipo.Columnas : Return C2 - C1 + 1
                End Select
                Return CInt((F2 - F1 + 1L) * (C2 - C1 + 1L))
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Hoja, F1, C1, F2, C2, Tipo.Filas)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Hoja, F1, C1, F2, C2, Tipo.Columnas)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Hoja, F1, C1, F2, C2)
            End Get
        End Property

        ' Como Ctrl+flecha desde la esquina: al final del bloque lleno, o a la siguiente celda llena, o al borde
        Public ReadOnly Property [End](Direction As XlDirection) As Range
            Get
                ' Only xlUp is treated as vertical here. Every other direction, including xlDown
                ' and xlToRight, walks left along the row, unlike Excel, which moves down or right
                ' for those directions.
                Dim vertical = (Direction = XlDirection.xlUp)
                Dim p = If(vertical, F1, C1)
                Dim llenas = Hoja.Ocupadas(vertical, If(vertical, C1, F1))
                If llenas.Contains(p) AndAlso llenas.Contains(p - 1) Then
                    Do While llenas.Contains(p - 1)
                        p -= 1
                    Loop
                Else
                    Dim limite = p
                    p = llenas.Where(Function(x) x < limite).DefaultIfEmpty(1).Max()
                End If
                Return If(vertical, New Range(Hoja, p, C1, p, C1), New Range(Hoja, F1, p, F1, p))
            End Get
        End Property

        Public Sub ClearContents()
            Hoja.Cambiar(Me, Sub() Hoja.Quitar(F1, C1, F2, C2))
        End Sub

        ' Filas enteras suben, columnas enteras van a la izquierda; si no, según Shift (arriba por omisión)
        Public Sub Delete(Optional Shift As Object = Nothing)
            Dim direccion = XlDeleteShiftDirection.xlShiftUp
            If clase = Tipo.Columnas OrElse (F1 = 1 AndAlso F2 = Worksheet.MaxFilas AndAlso Not (C1 = 1 AndAlso C2 = Worksheet.MaxColumnas)) Then
                direccion = XlDeleteShiftDirection.xlShiftToLeft
            ElseIf clase <> Tipo.Filas AndAlso Not (C1 = 1 AndAlso C2 = Worksheet.MaxColumnas) AndAlso Not Vacio(Shift) Then
                direccion = CType(CInt(Shift), XlDeleteShiftDirection)
            End If
            Hoja.Cambiar(Me, Sub() Hoja.Quitar(F1, C1, F2, C2, direccion))
        End Sub
    End Class
End Namespace

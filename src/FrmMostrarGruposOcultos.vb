Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
''' <summary>
''' Lists the groups flagged as hidden in the ___ConfigTree sheet of the active workbook and clears
''' that flag for the chosen ones. Each row holds the group name in column A, member sheet names
''' from column C rightwards, and the hidden flag "1" in column 100.
''' </summary>
Public Class FrmMostrarGruposOcultos

    Private Sub FrmMostrarGruposOcultos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = Funciones.DlgBackColor
        LblDescripcion.BackColor = Funciones.DlgBackColor
        LblDescripcion.ForeColor = Funciones.DlgForeColor
        GroupBox1.BackColor = Funciones.DlgBackColor
        GroupBox1.ForeColor = Funciones.DlgForeColor
        LstGruposOcultos.BackColor = Funciones.DlgBackColor
        LstGruposOcultos.ForeColor = Funciones.DlgForeColor

        LstGruposOcultos.Items.Clear()

        ' If the ___ConfigTree sheet is missing or a read fails, the list is left empty and no
        ' message is shown.
        Try
            Dim wb As Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
            If wb Is Nothing Then Return

            Dim xWsTree As Worksheet = wb.Sheets(NOMBRE_HOJA_CONFIG)
            ' The last used row is found upward from the bottom of column A, so blank rows above
            ' it are still visited and skipped by the empty-name check.
            Dim ultimaFila As Integer = xWsTree.Cells(xWsTree.Rows.Count, 1).End(XlDirection.xlUp).Row

            For i As Integer = 1 To ultimaFila
                Dim nombreGrupo As String = xWsTree.Cells(i, 1).Value ' Columna A para el Nombre Visible
                Dim estadoOculto As String = xWsTree.Cells(i, COLUMNA_CONTROL_VISIBILIDAD).Value ' Columna CV para el Estado Permanente
                ' Buscamos si es "ocultado" GLOBALMENTE.
                If Not String.IsNullOrEmpty(nombreGrupo) AndAlso estadoOculto = "1" Then
                    LstGruposOcultos.Items.Add(nombreGrupo)
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("Error al cargar inventario de grupos ocultos: " & ex.Message)
        End Try
    End Sub

    Private Sub GroupBox1_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox1.Paint
        Call PintarGroupBoxColorTema(sender, e)
    End Sub
    ''' <summary>
    ''' The list is owner-drawn, so items appear only through this handler.
    ''' </summary>
    Private Sub LstGruposOcultos_DrawItem(sender As Object, e As DrawItemEventArgs) Handles LstGruposOcultos.DrawItem
        Call ListBoxesPersonalizados_DrawItem(sender, e)
    End Sub

    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        ' Never Yes when the question below is not asked, so member sheets then stay hidden.
        Dim xResult As DialogResult
        If LstGruposOcultos.SelectedItems.Count = 0 Then
            MessageBox.Show("Por favor, seleccione al menos un grupo de la lista.",
                        "Mostrar Grupo oculto",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
            Return
        End If

        Dim xWBk As Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
        If xWBk Is Nothing Then Return
        Try
            xWBk.Application.ScreenUpdating = False
            xWBk.Application.DisplayAlerts = False
            Dim xWsTree As Worksheet = xWBk.Sheets(NOMBRE_HOJA_CONFIG)

            Dim ultimaFila As Integer = xWsTree.Cells(xWsTree.Rows.Count, 1).End(XlDirection.xlUp).Row
            ' La bandera la deja el menú del último grupo abierto: aquí se calcula con las hojas de los grupos elegidos
            Funciones.GrupoTieneHojasOcultas = False
            For j As Integer = 1 To ultimaFila
                If Not LstGruposOcultos.SelectedItems.Contains(CStr(xWsTree.Cells(j, 1).Value)) Then Continue For
                Dim c As Integer = 3
                Dim hojaDelGrupo As String = CStr(xWsTree.Cells(j, c).Value)
                Do While Not String.IsNullOrEmpty(hojaDelGrupo)
                    If ExisteHojaFisica(hojaDelGrupo) AndAlso CType(xWBk.Sheets(hojaDelGrupo), Worksheet).Visible = XlSheetVisibility.xlSheetHidden Then Funciones.GrupoTieneHojasOcultas = True
                    c += 1
                    hojaDelGrupo = CStr(xWsTree.Cells(j, c).Value)
                Loop
            Next
            ' Asked once for all selected groups, before any row is changed.
            If Funciones.GrupoTieneHojasOcultas Then
                xResult = MessageBox.Show("¿Desea que las hojas ocultas contenidas dentro de los grupos seleccionados también se vuelvan visibles?",
                                    "MT Sheet Manager",
                                    MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Question,
                                    MessageBoxDefaultButton.Button2)
            End If
            ' Hacemos visibles los grupos seleccionados y su contenido.
            For Each nombreGrupoSeleccionado As String In LstGruposOcultos.SelectedItems
                For j As Integer = 1 To ultimaFila
                    If CStr(xWsTree.Cells(j, 1).Value) = nombreGrupoSeleccionado Then

                        ' Actualiza el estado permanente GLOBAL a "No Ocultado".
                        xWsTree.Cells(j, COLUMNA_CONTROL_VISIBILIDAD).Value = "0"

                        ' Si optó mostrar también las hojas ocultas del grupo seleccionado....
                        If Funciones.GrupoTieneHojasOcultas Then
                            If xResult = DialogResult.Yes Then
                                Dim currentColumn As Integer = 3 ' Fija la posición en la columna 3 (inicio de las hojas).
                                Dim nombreHoja As String = xWsTree.Cells(j, currentColumn).Value

                                ' Recorrer horizontalmente las hojas del grupo hasta encontrar una celda vacía.
                                Do While Not String.IsNullOrEmpty(nombreHoja)

                                    ' PARA CADA HOJA: Se intenta hacerla visible si existe físicamente.
                                    If ExisteHojaFisica(nombreHoja) Then
                                        Dim xWShDelGrupo As Worksheet = xWBk.Sheets(nombreHoja)
                                        xWShDelGrupo.Visible = XlSheetVisibility.xlSheetVisible
                                    End If

                                    currentColumn += 1
                                    nombreHoja = xWsTree.Cells(j, currentColumn).Value
                                Loop
                            End If
                        End If
                        ' Only the first row with a matching name is updated; later rows with the
                        ' same name keep their flag.
                        Exit For ' Se encontró y procesó la fila, se pasa al siguiente grupo seleccionado.
                    End If
                Next
            Next
            ' Reached only if every group was processed; after an exception the dialog stays open
            ' and rows already set to "0" keep that value.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show("Error al mostrar los grupos ocultos: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Screen updating and alerts are turned back on even after an exception.
            If xWBk IsNot Nothing Then
                xWBk.Application.ScreenUpdating = True
                xWBk.Application.DisplayAlerts = True
            End If
        End Try
    End Sub

    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Public Function ExisteHojaFisica(nombreHoja As String) As Boolean
        ' Obtenemos una referencia al libro de trabajo activo.
        Dim xWBk As Workbook = Globals.ThisAddIn.Application.ActiveWorkbook

        ' Si por alguna razón no hay un libro de trabajo activo, retornamos Falso.
        If xWBk Is Nothing Then
            Return False
        End If

        ' Iteramos a través de la colección de hojas del libro.
        For Each hoja As Worksheet In xWBk.Worksheets
            If hoja.Name.Trim.Equals(nombreHoja.Trim, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If ' Se compara ignorando mayúsculas/minúsculas para ser más permisivo.
        Next

        ' Si el bucle termina sin encontrar la hoja, significa que no existe.
        Return False
    End Function

End Class

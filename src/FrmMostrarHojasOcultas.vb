' Lists the active workbook's hidden worksheets when the dialog loads and, on accept, makes every
' selected one visible and activates the last one unhidden. While unhiding, screen updating and
' alerts are switched off and the shared flag RecargarHojasOnClic is cleared; the Finally block
' restores all three even when a sheet fails. Colours come from the shared DlgBackColor and
' DlgForeColor values, and the frame and list items are drawn by shared painting helpers.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class FrmMostrarHojasOcultas

    ''' <summary>
    ''' Aceptar
    ''' </summary>
    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        If LstHojasOcultas.SelectedItem IsNot Nothing Then
            Dim wkb As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook

            ' With no active workbook the click does nothing and the dialog stays open.
            If wkb Is Nothing Then Exit Sub

            Try
                wkb.Application.ScreenUpdating = False
                wkb.Application.DisplayAlerts = False

                RecargarHojasOnClic = False 'No actualizar el Addin hasta terminar

                Dim ws As Excel.Worksheet = Nothing

                For Each nombreHoja As String In LstHojasOcultas.SelectedItems
                    ' The list items are sheet names, so each one looks up its sheet by name in
                    ' the workbook's Sheets collection.
                    ws = wkb.Sheets(nombreHoja)

                    ws.Visible = Excel.XlSheetVisibility.xlSheetVisible
                Next

                ' ws keeps the sheet from the final loop pass, so the last selected sheet becomes
                ' the active one.
                If ws IsNot Nothing Then ws.Activate()

                Me.DialogResult = DialogResult.OK
                Me.Close()
            Catch ex As Exception
                MessageBox.Show("Error al hacer visibles las hojas: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If wkb IsNot Nothing Then
                    wkb.Application.ScreenUpdating = True
                    wkb.Application.DisplayAlerts = True
                End If
                RecargarHojasOnClic = True
            End Try
        Else
            MessageBox.Show("Por favor, seleccione al menos una HOJA primero.", "Hacer visible hojas", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Cancelar
    ''' </summary>
    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Crear opciones antes de cargar: Coge las hojas ocultas y las muestra en la lista
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FrmMostrarHojasOcultas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = DlgBackColor
        Me.LblDescripcion.BackColor = DlgBackColor
        Me.LblDescripcion.ForeColor = DlgForeColor

        Me.GroupBox1.BackColor = DlgBackColor
        Me.GroupBox1.ForeColor = DlgForeColor

        Me.LstHojasOcultas.BackColor = DlgBackColor
        Me.LstHojasOcultas.ForeColor = DlgForeColor

        Me.LstHojasOcultas.Items.Clear()

        For Each ws As Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
            ' Only the xlSheetHidden state matches, so very hidden sheets are never offered in the
            ' list.
            If ws.Visible = Excel.XlSheetVisibility.xlSheetHidden Then
                LstHojasOcultas.Items.Add(ws.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Colorear el marco
    ''' </summary>
    Private Sub GroupBox1_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox1.Paint
        PintarGroupBoxColorTema(sender, e)
    End Sub

    ''' <summary>
    ''' Darle estilo al cuadro
    ''' </summary>
    Private Sub LstHojasOcultas_DrawItem(sender As Object, e As DrawItemEventArgs) Handles LstHojasOcultas.DrawItem
        ListBoxesPersonalizados_DrawItem(sender, e)
    End Sub
End Class

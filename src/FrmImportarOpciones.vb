''' <summary>
''' Dialog for choosing sheets from a list before importing. On load it applies the shared dialog
''' theme colours, and it hands group-box painting and list-item drawing to common helpers. The
''' accept button closes the form with an OK result only when at least one sheet is selected.
''' </summary>
Public Class FrmImportarOpciones

    Private Sub FrmImportarOpciones_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.BackColor = Funciones.DlgBackColor

        LblDescripcion.BackColor = Funciones.DlgBackColor
        LblDescripcion.ForeColor = Funciones.DlgForeColor

        GroupBox1.BackColor = Funciones.DlgBackColor
        GroupBox1.ForeColor = Funciones.DlgForeColor

        LstHojasImportar.BackColor = Funciones.DlgBackColor
        LstHojasImportar.ForeColor = Funciones.DlgForeColor
    End Sub


    Private Sub GroupBox1_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox1.Paint
        Funciones.PintarGroupBoxColorTema(sender, e)
    End Sub

    ''' <summary>
    ''' DrawItem is raised only when the list's DrawMode is owner-draw, so the shared helper does
    ''' all of the item rendering.
    ''' </summary>
    Private Sub LstHojasImportar_DrawItem(sender As Object, e As DrawItemEventArgs) Handles LstHojasImportar.DrawItem
        Funciones.ListBoxesPersonalizados_DrawItem(sender, e)
    End Sub

    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        ' With nothing selected the dialog stays open and shows a notice instead of returning.
        If LstHojasImportar.SelectedItems.Count = 0 Then
            MessageBox.Show("Por favor, seleccione al menos una hoja de la lista.", "Mostrar Grupo oculto", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' Setting DialogResult to OK gives ShowDialog's caller OK as its return value.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class

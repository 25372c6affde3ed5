' A dialog that shows a list of group names, preselects a default and hands back the user's pick.
' The caller fills it with CargarGrupos before showing it. Accepting by button or double-click
' stores the pick in GrupoSeleccionado and in a user setting, then closes with DialogResult OK.
' Cancel closes with DialogResult Cancel. Theme colours come from Funciones on Load.
Imports System.Windows.Forms

Public Class FrmSeleccionarGrupo
    ' Propiedad pública para almacenar el grupo seleccionado
    Public Property GrupoSeleccionado As String = ""

    ''' <summary>
    ''' Carga y muestra los grupos existentes en el ListBox.
    ''' </summary>
    ''' <param name="grupos">La lista de nombres de grupo a mostrar.</param>
    Public Sub CargarGrupos(grupos As List(Of String), grupoPorDefecto As String)
        ' Clearing first lets repeated calls replace the list instead of appending to it.
        LstGrupos.Items.Clear()
        For Each grupo As String In grupos
            LstGrupos.Items.Add(grupo)
        Next

        ' Seleccionar el grupo por defecto si está en la lista
        If LstGrupos.Items.Count > 0 Then
            ' If the default is missing from the list, the first item is chosen; an empty list
            ' leaves nothing selected.
            If grupos.Contains(grupoPorDefecto) Then
                LstGrupos.SelectedItem = grupoPorDefecto
            Else
                LstGrupos.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        If LstGrupos.SelectedItem IsNot Nothing Then
            Me.GrupoSeleccionado = LstGrupos.SelectedItem.ToString()
            ' The pick is also saved to the setting.
            My.Settings.DlgSeleccionarGrupoOptDef = GrupoSeleccionado
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show("Por favor, seleccione un grupo de la lista.", "Asignar Grupo", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LstGrupos_DoubleClick(sender As Object, e As EventArgs) Handles LstGrupos.DoubleClick
        ' Permite aceptar al hacer doble clic en un elemento
        BtnAceptar_Click(sender, e)
    End Sub
    Private Sub FrmSeleccionarGrupo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        BackColor = Funciones.DlgBackColor

        txtActivarApp.BackColor = Funciones.DlgBackColor
        txtActivarApp.ForeColor = Funciones.DlgForeColor

        GroupBox1.BackColor = Funciones.DlgBackColor
        GroupBox1.ForeColor = Funciones.DlgForeColor

        LstGrupos.BackColor = Funciones.DlgBackColor
        LstGrupos.ForeColor = Funciones.DlgForeColor

    End Sub
    Private Sub GroupBox1_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox1.Paint
        Funciones.PintarGroupBoxColorTema(sender, e)
    End Sub
    Private Sub LstGrupos_DrawItem(sender As Object, e As DrawItemEventArgs) Handles LstGrupos.DrawItem
        ' Item drawing is delegated so list entries follow the themed colours.
        Funciones.ListBoxesPersonalizados_DrawItem(sender, e)
    End Sub
End Class

' Asks the user for a new group's name. Loading applies the shared dialog colours and puts the
' cursor in the text box. OK rejects blank or whitespace-only input; otherwise it stores the
' trimmed name and closes with OK. Cancel closes without setting the name.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Public Class FrmNuevoGrupo
    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FrmNuevoGrupo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = Funciones.DlgBackColor
        LblNombreDeGrupo.BackColor = Funciones.DlgBackColor
        LblNombreDeGrupo.ForeColor = Funciones.DlgForeColor

        TxtNombreDeGrupo.Focus()
        TxtNombreDeGrupo.SelectAll()
    End Sub
    ''' <summary>
    ''' Stays empty unless OK succeeds, so callers should read it only after an OK result.
    ''' </summary>
    Property InputNuevoNombreGrupo As String = ""
    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        If TxtNombreDeGrupo.Text.Trim = "" Or String.IsNullOrWhiteSpace(TxtNombreDeGrupo.Text) Then
            MsgBox("Debe ingresar un nombre para el nuevo grupo.", vbInformation, "MT Sheet Manager")
            TxtNombreDeGrupo.Focus()
            Return
        Else
            ' Trimming means an entry of "  Ventas  " is stored as "Ventas".
            InputNuevoNombreGrupo = TxtNombreDeGrupo.Text.Trim
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class

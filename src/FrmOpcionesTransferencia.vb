''' <summary>
''' Asks how to hand the licence to another computer. TransferenciaSeleccionada ends as "1" to
''' reserve it or "2" to remove the activation, and stays "" when cancelled.
''' </summary>
Public Class FrmOpcionesTransferencia
    '1 = Marcar activación para futuro uso en otra PC
    '2 = Eliminar activación
    Public Property TransferenciaSeleccionada As String = "" 'String

    ''' <summary>
    ''' Aceptar
    ''' </summary>
    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        If RbMarcarActivacion.Checked = True Then
            TransferenciaSeleccionada = "1"
        ElseIf RbEliminarActivacion.Checked = True Then
            TransferenciaSeleccionada = "2"
        End If

        ' Stored so the Load handler preselects the same option next time.
        My.Settings.DlgOpcionesTransferDef = TransferenciaSeleccionada
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancelar
    ''' </summary>
    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Crear opciones antes de cargar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FrmOpcionesTransferencia_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = DlgBackColor

        Me.txtActivarApp.BackColor = DlgBackColor
        Me.txtActivarApp.ForeColor = DlgForeColor

        Me.GroupBox1.BackColor = DlgBackColor
        Me.GroupBox1.ForeColor = DlgForeColor

        Me.RbMarcarActivacion.BackColor = DlgBackColor
        Me.RbMarcarActivacion.ForeColor = DlgForeColor

        Me.RbEliminarActivacion.BackColor = DlgBackColor
        Me.RbEliminarActivacion.ForeColor = DlgForeColor

        ' An empty setting, never saved yet, falls back to reserving; any value other than "1"
        ' selects removal.
        Select Case My.Settings.DlgOpcionesTransferDef
            Case "1", ""
                Me.RbMarcarActivacion.Checked = True
            Case Else
                Me.RbEliminarActivacion.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Darle estilo al marco
    ''' </summary>
    Private Sub GroupBox1_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox1.Paint
        PintarGroupBoxColorTema(sender, e)
    End Sub

    ''' <summary>
    ''' Darle estilo a los botones de tipo RadioButtons
    ''' </summary>
    Private Sub RbMarcarActivacion_Paint(sender As Object, e As PaintEventArgs) Handles RbEliminarActivacion.Paint, RbMarcarActivacion.Paint
        PintarRbColorTema(sender, e)
    End Sub
End Class

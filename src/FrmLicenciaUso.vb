' A licence dialog offers three radio options, turns the checked one into the code "1", "2" or
' "3", stores it in LicenciaSeleccionada and in the user setting DlgOpcionesLicUsoDef, and ends
' with DialogResult OK or Cancel. On load it applies the theme colours DlgBackColor and
' DlgForeColor and checks the radio that matches the saved setting, so the last choice becomes the
' next default. F1 help finds the control under the mouse pointer, looking one level into
' GroupBox1, maps it to a topic code and shows that topic in the reused FrmAyuda window.
Imports System.Drawing
Imports System.Windows.Forms

Public Class FrmLicenciaUso

#Region "Variables Privadas"
    ''' <summary>
    ''' One help window serves both F1 help and the link, and it is rebuilt whenever it has been
    ''' disposed.
    ''' </summary>
    Dim FrmAyuda As New FrmAyuda()
#End Region

#Region "Propiedades públicas"
    ''' <summary>
    ''' Keeps the value "" when the dialog is cancelled, because only BtnAceptar assigns it.
    ''' </summary>
    Public Property LicenciaSeleccionada As String = ""
#End Region

#Region "Eventos de control"
    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        ' The final Else branch returns "3" when RbIrAComprarLic is checked, and also when no
        ' radio is checked.
        If RbIniciarPrueba.Checked Then
            LicenciaSeleccionada = "1"
        ElseIf RbIngresarCodigo.Checked Then
            LicenciaSeleccionada = "2"
        Else
            LicenciaSeleccionada = "3"
        End If

        ' Saving the setting here is what lets FrmLicenciaUso_Load check the same radio the next
        ' time the dialog opens.
        My.Settings.DlgOpcionesLicUsoDef = LicenciaSeleccionada
        My.Settings.Save()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FrmLicenciaUso_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.BackColor = DlgBackColor

        txtActivarApp.BackColor = DlgBackColor
        txtActivarApp.ForeColor = DlgForeColor

        GroupBox1.BackColor = DlgBackColor
        GroupBox1.ForeColor = DlgForeColor

        RbIniciarPrueba.BackColor = DlgBackColor
        RbIniciarPrueba.ForeColor = DlgForeColor
        RbIngresarCodigo.BackColor = DlgBackColor
        RbIngresarCodigo.ForeColor = DlgForeColor
        RbIrAComprarLic.BackColor = DlgBackColor
        RbIrAComprarLic.ForeColor = DlgForeColor

        LinkLabelConocerMas.BackColor = DlgBackColor
        LinkLabelConocerMas.ForeColor = DlgForeColor
        LinkLabelConocerMas.LinkColor = DlgForeColor

        Select Case My.Settings.DlgOpcionesLicUsoDef
            ' An empty setting, as on the first run, falls back to the trial option, and any
            ' stored value other than "1", "" or "2" selects the purchase option.
            Case "1", ""
                RbIniciarPrueba.Checked = True
            Case "2"
                RbIngresarCodigo.Checked = True
            Case Else
                RbIrAComprarLic.Checked = True
        End Select

    End Sub

    Private Sub GroupBox1_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox1.Paint
        PintarGroupBoxColorTema(sender, e)
    End Sub

    Private Sub RbIniciarPrueba_Paint(sender As Object, e As PaintEventArgs) Handles RbIniciarPrueba.Paint, RbIngresarCodigo.Paint, RbIrAComprarLic.Paint
        PintarRbColorTema(sender, e)
    End Sub

    Private Sub FrmLicenciaUso_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        ' Topic "01" is the fallback when the pointer is not over one of the three radios.
        Dim btnNombreMostrarAyuda As String = "01"

        Try
            ' Marking the event handled stops it from passing on to the default help handling.
            hlpevent.Handled = True

            'Se captura en donde se hizo click para colocar el CommonDialog
            Dim cpPuntoHelpCommonDialog As Point = Me.PointToClient(hlpevent.MousePos)

            'Se busca que control está ubicado en ese punto del CommonDialog
            Dim ctrClickEnCtrDeTabDeDlg As System.Windows.Forms.Control
            ' GetChildAtPoint finds only direct children, so a radio inside GroupBox1 needs the
            ' second lookup below.
            ctrClickEnCtrDeTabDeDlg = Me.GetChildAtPoint(cpPuntoHelpCommonDialog)

            'si hay control y es el GroupBox1, se busca el control dentro de él
            If Not (ctrClickEnCtrDeTabDeDlg Is Nothing) AndAlso ctrClickEnCtrDeTabDeDlg.Name = "GroupBox1" Then

                ' The screen position is converted again, this time into GroupBox1's own client
                ' coordinates.
                Dim cpPuntoHelpTabControlGrupoCorrelacion As Point = ctrClickEnCtrDeTabDeDlg.PointToClient(hlpevent.MousePos)
                Dim ctrClickEnCtrDeTabDeContorlGrupoCorrelacion As System.Windows.Forms.Control
                ctrClickEnCtrDeTabDeContorlGrupoCorrelacion = ctrClickEnCtrDeTabDeDlg.GetChildAtPoint(cpPuntoHelpTabControlGrupoCorrelacion)
                If Not ctrClickEnCtrDeTabDeContorlGrupoCorrelacion Is Nothing Then _
                        ctrClickEnCtrDeTabDeDlg = ctrClickEnCtrDeTabDeContorlGrupoCorrelacion

            End If

            If Not ctrClickEnCtrDeTabDeDlg Is Nothing Then
                Dim NombreCtrClickEnCtrDeTabDeDlg As String = ctrClickEnCtrDeTabDeDlg.Name
                Select Case NombreCtrClickEnCtrDeTabDeDlg
                    Case "RbIniciarPrueba"
                        btnNombreMostrarAyuda = "04"
                    Case "RbIngresarCodigo"
                        btnNombreMostrarAyuda = "06"
                    Case "RbIrAComprarLic"
                        btnNombreMostrarAyuda = "05"
                End Select
            End If

            'llamar ayuda
            If btnNombreMostrarAyuda <> "" Then
                ' A help form closed after Show() is disposed, so a new instance is created before
                ' reuse.
                If FrmAyuda Is Nothing OrElse FrmAyuda.IsDisposed Then FrmAyuda = New FrmAyuda
                FrmAyuda.SeleccionarTopicoMostrar(btnNombreMostrarAyuda)
                FrmAyuda.Show()
            End If
        Catch ex As Exception
            ' Any error is only written to debug output, and the dialog itself stays usable.
            System.Diagnostics.Debug.WriteLine("Error en escaneo de ayuda contextual: " & ex.Message)
        End Try
    End Sub

    Private Sub LinkLabelConocerMas_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelConocerMas.LinkClicked
        If FrmAyuda Is Nothing OrElse FrmAyuda.IsDisposed Then FrmAyuda = New FrmAyuda
        ' The link opens the same general topic that F1 help uses as its fallback.
        FrmAyuda.SeleccionarTopicoMostrar("01")
        FrmAyuda.Show()
    End Sub
#End Region

End Class

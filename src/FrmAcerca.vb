''' <summary>
''' Fills an "About" dialog from shared application settings: version numbers, license and trial
''' status, license id, author details, and update availability. All the text and colors are set
''' once in the Load handler. The link labels open the home URL or the update file through
''' explorer.exe. "Conocer más" opens a help form, which the class keeps in a field so that repeated
''' clicks reuse it.
''' </summary>
Public Class FrmAcerca
    ''' <summary>
    ''' Created together with this dialog; the link handler replaces it only after it has been
    ''' closed and disposed.
    ''' </summary>
    Dim FrmAyuda As New FrmAyuda
    Private Sub FrmAcerca_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblVersion.Text = "Versión " & VersionAPP
        LblActualizar2.Text = "Versión actual: " & VersionAPP
        LblActualizar3.Text = "Versión disponible: " & VersionAppServidor
        ' Each delivery code gets its own status text. Codes "-1" and "-2" share a branch that
        ' splits on PermitirPeriodoPrueba. A code matching no branch leaves the label with its
        ' designer text.
        If VersionEntregaAPP = "-1" Or VersionEntregaAPP = "-2" Then
            If PermitirPeriodoPrueba Then
                lblInfoActivacion.Text = "Producto sin activar. Las características de esta aplicación no están disponibles hasta que active el producto o lo pruebe por 15 días."
            Else
                lblInfoActivacion.Text = "Producto de prueba con periodo expirado. Para poder seguir aprovechando la potencia de este complemento, considere adquirir un licencia de uso completo."
            End If
        ElseIf VersionEntregaAPP = "0" Then
            lblInfoActivacion.Text = "Producto completo sin activar."
        ElseIf VersionEntregaAPP = "1" Then
            lblInfoActivacion.Text = "Producto completo sin activar con evaluación temporal indefinida."
        ElseIf VersionEntregaAPP = "2" Then
            ' Any positive count is shown as remaining days, with "día" used only when the count
            ' is exactly 1. A count of zero or below falls through to the expired-trial message.
            If DiasREstantes > 0 Then
                If DiasREstantes = 1 Then
                    lblInfoActivacion.Text = "Producto de prueba sin activar. Las características de esta aplicación solo están disponibles durante " & DiasREstantes & " día más."
                Else
                    lblInfoActivacion.Text = "Producto de prueba sin activar. Las características de esta aplicación solo están disponibles durante " & DiasREstantes & " días más."
                End If
            Else
                lblInfoActivacion.Text = "Producto de prueba con periodo expirado. Para poder seguir aprovechando la potencia de este complemento, considere adquirir un licencia de uso completo."
            End If
        ElseIf VersionEntregaAPP = "3" Then
            lblInfoActivacion.Text = "Producto activado con una licencia de uso."
        End If
        Dim LstrId_Producto As String
        ' When the id equals this fixed pattern, a no-active-license sentence is shown in place of
        ' the id.
        If Str_id_producto = "00000-00000-00000-00000-00000" Then
            LstrId_Producto = "No cuenta con una licencia activa."
        Else
            LstrId_Producto = Str_id_producto
        End If
        ' Without an internet connection, only a generic phrase is shown and the id or message
        ' chosen above is never displayed.
        If ConexionInternet Then
            TxtIdDelProducto.Text = "Id de Licencia: " & LstrId_Producto
        Else
            TxtIdDelProducto.Text = "Con Id de Licencia."
        End If
        lblDesarrollado.Text = StrDesarrolladoPor
        lblCorreo.Text = StrCorreoAplicacion
        LinkLabelUrl.Text = UrlHome
        'Evaluamos si existe una versión actualizada
        Dim Visibilidad As Boolean = False
        ' All four update labels share one flag, so the update notice appears or hides as a unit.
        If ExisteActualizacion Then Visibilidad = True
        LblActualizar1.Visible = Visibilidad
        LblActualizar2.Visible = Visibilidad
        LblActualizar3.Visible = Visibilidad
        LblActualizar4.Visible = Visibilidad
        ' Every control is recolored by hand to match the shared dialog palette. The link labels
        ' also need LinkColor, because ForeColor alone does not change the color of their link
        ' text.
        Me.BackColor = DlgBackColor
        lblTituloApp.BackColor = DlgBackColor
        lblTituloApp.ForeColor = DlgForeColor
        lblVersion.BackColor = DlgBackColor
        lblVersion.ForeColor = DlgForeColor
        LblDescripcion.BackColor = DlgBackColor
        LblDescripcion.ForeColor = DlgForeColor
        TxtIdDelProducto.BackColor = DlgBackColor
        TxtIdDelProducto.ForeColor = DlgForeColor

        lblInfoActivacion.BackColor = DlgBackColor
        lblInfoActivacion.ForeColor = DlgForeColor
        lblDesarrollado.BackColor = DlgBackColor
        lblDesarrollado.ForeColor = DlgForeColor
        lblCorreo.BackColor = DlgBackColor
        lblCorreo.ForeColor = DlgForeColor
        LblActualizar1.BackColor = DlgBackColor
        LblActualizar1.ForeColor = DlgForeColor
        LblActualizar2.BackColor = DlgBackColor
        LblActualizar2.ForeColor = DlgForeColor
        LblActualizar3.BackColor = DlgBackColor
        LblActualizar3.ForeColor = DlgForeColor
        LinkLabelUrl.BackColor = DlgBackColor
        LinkLabelUrl.ForeColor = DlgForeColor
        LinkLabelUrl.LinkColor = DlgForeColor
        LblActualizar4.BackColor = DlgBackColor
        LblActualizar4.ForeColor = DlgForeColor
        LblActualizar4.LinkColor = DlgForeColor
        LinkLabelConocerMas.BackColor = DlgBackColor
        LinkLabelConocerMas.ForeColor = DlgForeColor
        LinkLabelConocerMas.LinkColor = DlgForeColor

    End Sub

    Private Sub LinkLabelUrl_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelUrl.LinkClicked
        ' The URL is passed as an argument to explorer.exe, which hands it to the shell's default
        ' handler.
        Process.Start(New ProcessStartInfo("explorer.exe", UrlHome))
    End Sub

    Private Sub LblActualizar4_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LblActualizar4.LinkClicked
        Process.Start(New ProcessStartInfo("explorer.exe", UrlRutaArchivoActualizado))
    End Sub

    Private Sub LinkLabelConocerMas_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabelConocerMas.LinkClicked
        ' Closing a form shown with Show disposes it, so a new instance is needed before it can be
        ' shown again.
        If FrmAyuda Is Nothing OrElse FrmAyuda.IsDisposed Then
            FrmAyuda = New FrmAyuda
        End If
        ' The topic is selected before Show, so the help form opens on that entry.
        FrmAyuda.SeleccionarTopicoMostrar("01")
        FrmAyuda.Show()
    End Sub

End Class

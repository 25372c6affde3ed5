''' <summary>
''' Takes an activation code typed by the user, asks a remote service whether the code can be used
''' on this machine, and then activates, offers a license transfer, or opens a help topic.
''' BtnAceptar_Click sends the code with CodMaqStr to the count endpoint and branches on the exact
''' reply string. A "0" reply leads to ActivarPC, and a reply matching "3x*" leads to
''' TransferirActivarPC once the user agrees. On success, both set VersionEntregaAPP to "3", store
''' Str_id_producto from a follow-up request, set DialogResult to OK and close the form.
''' Transferencia is set to True only by the transfer path.
''' </summary>
Public Class FrmActivacion

    ''' <summary>
    ''' Set to True only in TransferirActivarPC after a "1" reply, so a caller can tell a
    ''' transferred license from a fresh activation.
    ''' </summary>
    Public Property Transferencia As Boolean = False

    ''' <summary>
    ''' Kept across clicks so the help form is reused; the check before Show recreates it if the
    ''' user already closed and disposed it.
    ''' </summary>
    Private FrmAyuda As New FrmAyuda

    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click
        ' Only an exactly empty box skips the request and shows the message below; a code of
        ' spaces is still sent to the service.
        If txtIDActivacion.Text <> "" Then
            'Comprobar si el documento de activación es correcto.
            Dim mRetornoAct As String = WRequest(RutaCoreData & "sm_count_act.php?ee97304b0a2347=" & txtIDActivacion.Text & "&idpcx=" & CodMaqStr)

            ' Replies are compared as exact strings. A reply that matches none of these branches,
            ' such as an empty string or "2", shows nothing and leaves the form open.
            If mRetornoAct = "-1" Then
                MsgBox("Ocurrió un error (-1) al verificar el código de activación ingresado.", vbExclamation, "MT Sheet Manager")
            ElseIf mRetornoAct = "-2" Then
                MsgBox("Ocurrió un error (-2) al verificar el código de activación ingresado.", vbExclamation, "MT Sheet Manager")
            ElseIf mRetornoAct = "-3" Then
                MsgBox("No se pudo activar la aplicación, el código de activación ingresado no es correcto." & vbCr &
                       "Revise el código de activación y vuelva a intentarlo o adquiera un código de activación válido haciendo clic en Comprar Licencia.", vbExclamation, "MT Sheet Manager")
                txtIDActivacion.Focus()
            ElseIf mRetornoAct = "0" Then
                'El documento de activación no ha sido usado en otra PC, por lo cual se puede proceder a activar la App.
                Call ActivarPC(txtIDActivacion.Text)

            ElseIf mRetornoAct = "1" Then
                ' Button2 (No) is the default, so pressing Enter dismisses the prompt without
                ' opening help.
                Dim MenDialogoResp As DialogResult =
                MessageBox.Show("No se puede activar la aplicación en esta PC debido a que el número de activaciones para el código está completo." & vbCr &
                                "Para activar esta aplicación en varias PCs debe de adquirir un código de activación para cada una de ellas o también liberar la licencia de la PC activada para que esté disponible para trasladar la activación a esta PC." & vbCr & vbCr & "¿Desea saber más acerca de este proceso?",
                                "MT Sheet Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

                If MenDialogoResp = DialogResult.Yes Then
                    ' Closing a shown form disposes it, so without this check a second Yes would
                    ' call Show on a disposed instance.
                    If FrmAyuda Is Nothing OrElse FrmAyuda.IsDisposed Then
                        FrmAyuda = New FrmAyuda
                    End If
                    FrmAyuda.SeleccionarTopicoMostrar("07")
                    FrmAyuda.Show()
                End If

            ElseIf mRetornoAct Like "3x*" Then
                'El documento de activación está siendo usado por otra PC: Extraer las variables Número de activaciones, Nombre de PC actual y ID de PC.
                Dim mNumActDisp As String = Valfdb(mRetornoAct, "N")
                Dim mNomPCorigenDisp As String = Valfdb(mRetornoAct, "P")
                Dim mIdPCorigen As String = Valfdb(mRetornoAct, "I")

                'Se puede transferir, la licencia disponible pero antes verificar(comparar) que no sea la misma PC desde donde se liberó.
                Dim mMensajeMsg As Object

                ' UCase on both sides makes the match case-insensitive. For example, "oficina-1"
                ' and "OFICINA-1" count as the same PC, so the user gets the restore wording
                ' instead of the transfer wording.
                If UCase(Environ("COMPUTERNAME")) = UCase(mNomPCorigenDisp) Then
                    'Se trata de la misma PC donde fue liberada la licencia.
                    mMensajeMsg = "No se puede activar la aplicación en esta PC debido a que el número de activaciones para el código esta completo, sin " &
                                  "embargo, se ha encontrado una transferencia disponible para este código de activación liberado de esta misma PC." & vbCr & vbCr &
                                  "¿Desea usar este código de activación disponible?"
                Else
                    mMensajeMsg = "No se puede activar la aplicación en esta PC debido a que el número de activaciones para el código esta completo, sin " &
                                  "embargo, se ha encontrado una transferencia disponible para este código de activación desde la PC " & mNomPCorigenDisp & "." & vbCr & vbCr &
                                  "¿Desea usar este código de activación disponible y transferirlo aquí ahora?"
                End If

                'El documento de activación está siendo usado por otra PC, sin embargo, está disponible la transferencia.
                Dim MensDialogResp As DialogResult =
                MessageBox.Show(CStr(mMensajeMsg), "MT Sheet Manager", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

                ' Only Yes goes on to the transfer; any other answer returns focus to the code box
                ' for another try.
                If MensDialogResp = DialogResult.Yes Then
                    'Proceder con la activación transfiriendo la licencia activa.
                    Call TransferirActivarPC(txtIDActivacion.Text, mIdPCorigen, CodMaqStr, mNomPCorigenDisp)
                Else
                    txtIDActivacion.Focus()
                End If

            End If
        Else
            MsgBox("Debe de ingresar el códido de activación obtenido de la compra de una licencia de uso de esta Aplicación.", vbInformation, "MT Sheet Manager")
            txtIDActivacion.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Sends the code, machine id, upper-cased computer and user names, and both the raw version
    ''' (VA) and the value derived from it (VP). Only "1" closes the form with OK. Replies "0", "3",
    ''' "-1" and "-2" keep the form open, and any other reply closes it without setting DialogResult
    ''' to OK.
    ''' </summary>
    Private Sub ActivarPC(strTxtDocActivacion)

        Dim mystr As String = VersionAPP
        Dim ValorNumericoVersion As String = ObtenerVersionProvisionada(mystr)

        Dim mretorno As String = WRequest(RutaCoreData & "sm_activar_pc.php?ee97304b0a2347=" & strTxtDocActivacion & "&idpcx=" & CodMaqStr &
                                          "&CP=" & UCase(Environ("COMPUTERNAME")) & "&UN=" & UCase(Environ("USERNAME")) &
                                          "&VA=" & mystr &
                                          "&VP=" & ValorNumericoVersion)

        If mretorno = "0" Then
            MsgBox("No se pudo activar la aplicación, el código de activación ingresado no es correcto." & vbCr &
                    "Revise el código de activación y vuelva a intentarlo.", vbExclamation, "MT Sheet Manager")
        ElseIf mretorno = "3" Then
            MsgBox("No se pudo activar la aplicación en esta PC debido a que el número de activaciones para el código esta completo.", vbExclamation, "MT Sheet Manager")
        ElseIf mretorno = "-1" Or mretorno = "-2" Then
            MsgBox("Ocurrió un error desconocido al momento de activar la aplicación.", vbExclamation, "MT Sheet Manager")
        ElseIf mretorno = "1" Then
            ' Set before the follow-up request, exactly as in the transfer path, so both
            ' successful paths leave the same shared state.
            VersionEntregaAPP = "3"

            ' The follow-up request reports VersionAPP for this machine, and the value read from
            ' its reply with key D is kept in Str_id_producto.
            Dim mretVerUpdate3 As String = WRequest(RutaCoreData & "sm_ver_x.php?" & "idpcx=" & CodMaqStr & "&" & "CP=" & UCase(Environ("COMPUTERNAME")) & "&" & "VU=" & VersionAPP)
            Str_id_producto = Valfdb(mretVerUpdate3, "D")

            ' Setting DialogResult to OK before Close is what lets the caller see that the
            ' activation succeeded.
            DialogResult = DialogResult.OK
            Me.Close()
        Else
            MsgBox("Error desconocido.", vbInformation, "MT Sheet Manager")
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Sends the code, the target machine id and the origin PC id to the rescue endpoint. Only "1"
    ''' counts as success; any other reply shows a generic error and keeps the form open.
    ''' </summary>
    Private Sub TransferirActivarPC(strTxtDocActivacion, StrIdPCDesde, StrCodMaqStr, NombrePCDesde)

        Dim mRetornoTrasLic As String = WRequest(RutaCoreData & "sm_rescatar_lic.php?ee97304b0a2347=" & strTxtDocActivacion &
                                                 "&idpcx=" & StrCodMaqStr &
                                                 "&idpcor=" & StrIdPCDesde &
                                                 "&CP=" & UCase(Environ("COMPUTERNAME")) & "&UN=" & UCase(Environ("USERNAME")))

        If mRetornoTrasLic = "1" Then
            VersionEntregaAPP = "3"

            Dim mretVerUpdate3 As String = WRequest(RutaCoreData & "sm_ver_x.php?" & "idpcx=" & CodMaqStr & "&" & "CP=" & UCase(Environ("COMPUTERNAME")) & "&" & "VU=" & VersionAPP)
            Str_id_producto = Valfdb(mretVerUpdate3, "D")

            Transferencia = True
            ' Uses the same case-insensitive name comparison as the prompt, so the success message
            ' matches the wording the user accepted.
            If UCase(NombrePCDesde) <> UCase(Environ("COMPUTERNAME")) Then
                MsgBox("Se transfirió exitosamente la licencia desde la PC " & NombrePCDesde & " a esta computadora. Su aplicación ya está activada.", vbInformation, "MT Sheet Manager")
            Else
                MsgBox("Se restableció con éxito la licencia en esta PC con el mismo código de activación original.", vbInformation, "MT Sheet Manager")
            End If

            DialogResult = DialogResult.OK
            Me.Close()

        Else
            MsgBox("Ocurrió un error desconocido al momento de activar la aplicación.", vbExclamation, "MT Sheet Manager")
        End If

    End Sub

    Private Sub LinkLabelComprar_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelComprar.LinkClicked
        ' The purchase address in UrlCompra is passed to explorer.exe, which hands it to the
        ' system's default handler.
        Dim p As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo("explorer.exe", UrlCompra)
        System.Diagnostics.Process.Start(p)
    End Sub

    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        ' Closes without setting DialogResult to OK, so the caller treats it the same as a failed
        ' activation.
        Me.Close()
    End Sub

    Private Sub FrmActivacion_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Every visible control takes the shared dialog colors, including LinkColor, so the
        ' purchase link matches the surrounding text.
        Me.BackColor = DlgBackColor
        txtActivarApp.BackColor = DlgBackColor
        txtActivarApp.ForeColor = DlgForeColor
        LblCodigoActivacion.BackColor = DlgBackColor
        LblCodigoActivacion.ForeColor = DlgForeColor
        LinkLabelComprar.BackColor = DlgBackColor
        LinkLabelComprar.ForeColor = DlgForeColor
        LinkLabelComprar.LinkColor = DlgForeColor

        ' Focus and SelectAll leave the code box ready to type over any pre-filled text.
        txtIDActivacion.Focus()
        txtIDActivacion.SelectAll()
    End Sub

End Class

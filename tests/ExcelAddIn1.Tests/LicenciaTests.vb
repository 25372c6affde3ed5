Imports System.Reflection
Imports ExcelAddIn1

''' <summary>L1 a L6: licencia, prueba, activación, transferencia, acerca de y ayuda, contra el servidor sustituto que siempre rechaza.</summary>
Public Class LicenciaTests
    Implements IDisposable

    Private host As ExcelHost.Anfitrion
    ''' <summary>
    ''' xUnit builds a new instance for each test, so this captures the connection server before the
    ''' test runs and Dispose can put back the value L4 overwrites. The shared constructor has
    ''' already run at this point, so the value comes from the prepared settings.
    ''' </summary>
    Private ReadOnly servidorConexionAntes As String = ExcelAddIn1.My.Settings.ServidorConexionInternet

    ' Los ajustes se leen ya en la carpeta temporal de las pruebas, no en la del usuario
    Shared Sub New()
        ' Runs once, before the first instance is built, so every field initializer below already
        ' sees the prepared settings.
        Preparar()
    End Sub

    ''' <summary>
    ''' The null-conditional call covers a test that failed before Arrancar assigned host. It closes
    ''' only the last host, which is why tests that restart close the earlier one themselves.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        host?.Cerrar()
        ExcelAddIn1.My.Settings.ServidorConexionInternet = servidorConexionAntes
    End Sub

    Private Shared Function Servidor() As ServidorLicencias
        Return ExcelHost.Anfitrion.Servidor
    End Function

    ''' <summary>
    ''' Counts every recorded request whose text contains the page fragment. Tests take a count
    ''' before an action and compare after it, so requests sent during startup or by earlier tests
    ''' don't matter. For example, a count of 2 before and 3 after means exactly one new request.
    ''' </summary>
    Private Shared Function Pedidas(pagina As String) As Integer
        Return Servidor.Peticiones.Where(Function(r) r.Contains(pagina)).Count()
    End Function

    ''' <summary>
    ''' True only when the CtrlActivados flag is off, the four controls are disabled and the tree
    ''' refuses drops. Any one of them being on makes it False.
    ''' </summary>
    Private Shared Function Bloqueado(p As MiPanelControl) As Boolean
        Return Not (Funciones.CtrlActivados OrElse p.BtnCrearGrupo.Enabled OrElse p.MenuCarpetas.Enabled OrElse p.MenuHojas.Enabled OrElse p.MenuHojasSueltas.Enabled OrElse p.TreeView1.AllowDrop)
    End Function

    <Fact>
    Public Sub L1_SinLicenciaLoDeGruposHojasYArrastreEstaDeshabilitado()
        ' The same file is started twice, so the only difference between the two halves is the
        ' flag passed to Arrancar.
        Dim libro = CrearLibro("Licencia", {"Hoja1", "Hoja2"}, {"Grupo", "", "Hoja1"})
        host = Arrancar(False, libro)
        Dim p = Panel(host)
        Assert.True(Bloqueado(p))
        Assert.True(p.BtnIniciarPrueba.Visible)
        Assert.True(p.BtnActivar.Visible)
        Assert.False(p.BtnTransferirLic.Visible)
        ' Closed here because the next assignment overwrites host, and Dispose would never reach
        ' this instance.
        host.Cerrar()

        host = Arrancar(True, libro)
        p = Panel(host)
        Assert.True(p.BtnCrearGrupo.Enabled AndAlso p.MenuCarpetas.Enabled AndAlso p.MenuHojas.Enabled AndAlso p.MenuHojasSueltas.Enabled AndAlso p.TreeView1.AllowDrop)
    End Sub

    <Fact>
    Public Sub L2_LaPruebaLlegaAlServidorQueLaRechazaYSigueBloqueado()
        host = Arrancar(False, CrearLibro("Prueba", {"Hoja1"}))
        Dim p = Panel(host)
        Dim antes = Pedidas("sm_reg_pc.php")
        ' The dialogs are answered with "Yes". Two are expected, and the failure text is the
        ' second one, at index 1.
        Using d As New Dialogos(Dialogos.Pulsar("Yes"))
            p.BtnIniciarPrueba.PerformClick()
            Assert.Equal(antes + 1, Pedidas("sm_reg_pc.php"))
            Assert.Equal(2, d.Vistos.Count)
            Assert.Contains("Algo ocurrió al intentar configurar el periodo de prueba.", d.Vistos(1))
        End Using
        Assert.True(Bloqueado(p))
        ' Compare with L4, which starts with True and ends at "3".
        Assert.Equal("-1", Funciones.VersionEntregaAPP)
    End Sub

    <Fact>
    Public Sub L3_ActivarRechazaElCodigoVacioSinPedirYElQueRechazaElServidor()
        host = Arrancar(False, CrearLibro("Activar", {"Hoja1"}))
        Dim p = Panel(host)
        ' Both start at -1, so the asserts after the Using fail if the callback never ran.
        Dim antes = Servidor.Peticiones.Count, trasVacio = -1, trasCodigo = -1
        ' Fuera del tic del reloj, para que Dialogos conteste los mensajes que abre cada Aceptar.
        Using d As New Dialogos(Sub(f) f.BeginInvoke(Sub()
                                                         Dim frm = DirectCast(f, FrmActivacion)
                                                         frm.BtnAceptar.PerformClick()
                                                         trasVacio = Servidor.Peticiones.Count
                                                         frm.txtIDActivacion.Text = "ABCDE-12345"
                                                         frm.BtnAceptar.PerformClick()
                                                         trasCodigo = Pedidas("sm_count_act.php?ee97304b0a2347=ABCDE-12345")
                                                         frm.BtnCancelar.PerformClick()
                                                     End Sub))
            p.BtnActivar.PerformClick()
            Assert.Equal(3, d.Vistos.Count)
            Assert.Contains("Debe de ingresar el códido de activación", d.Vistos(1))
            Assert.Contains("el código de activación ingresado no es correcto", d.Vistos(2))
        End Using
        ' The empty code must be refused locally: the request count is unchanged.
        Assert.Equal(antes, trasVacio)
        ' The rejected code must produce exactly one request carrying that code.
        Assert.Equal(1, trasCodigo)
        Assert.True(Bloqueado(p))
        Assert.Equal("-1", Funciones.VersionEntregaAPP)
    End Sub

    <Fact>
    Public Sub L4_TransferirLaLicenciaMuestraElRechazoDelServidor()
        ' Con el servidor de conexión por defecto (esta máquina no tiene internet) no se ofrece la transferencia
        Dim libro = CrearLibro("Transferir", {"Hoja1"})
        host = Arrancar(True, libro)
        Assert.False(Funciones.ConexionInternet)
        Assert.False(Panel(host).BtnTransferirLic.Visible)
        host.Cerrar()

        ' With the connection server pointed at loopback, the next start offers the transfer
        ' button. Dispose restores the previous value.
        ExcelAddIn1.My.Settings.ServidorConexionInternet = "127.0.0.1"
        host = Arrancar(True, libro)
        Dim p = Panel(host)
        Assert.True(p.BtnTransferirLic.Visible)
        Dim antes = Pedidas("sm_ver_trans_lic.php")
        Using d As New Dialogos()
            p.BtnTransferirLic.PerformClick()
            Assert.Equal(antes + 1, Pedidas("sm_ver_trans_lic.php"))
            ' Single requires exactly one dialog, holding the rejection text.
            Assert.Contains("Algo ocurrió al intentar provisionar esta activación", d.Vistos.Single())
        End Using
        Assert.Equal("3", Funciones.VersionEntregaAPP)
    End Sub

    <Fact>
    Public Sub L5_AcercaDeMuestraLaVersionYQueNoEstaActivado()
        host = Arrancar(False, CrearLibro("Acerca", {"Hoja1"}))
        ' The labels are copied inside the callback, because the form is closed right after they
        ' are read.
        Dim textos As String() = Nothing
        Using d As New Dialogos(Sub(f)
                                    Dim frm = DirectCast(f, FrmAcerca)
                                    textos = {frm.lblVersion.Text, frm.lblInfoActivacion.Text}
                                    frm.Close()
                                End Sub)
            Panel(host).BtnAcercaDe.PerformClick()
        End Using
        Assert.Equal("Versión " & Funciones.VersionAPP, textos(0))
        Assert.StartsWith("Producto sin activar.", textos(1))
    End Sub

    <Fact>
    Public Sub L6_LaAyudaMuestraLosTemasYSinConexionLoDice()
        host = Arrancar(False, CrearLibro("Ayuda", {"Hoja1"}))
        Panel(host).BtnAyuda.PerformClick()
        ' The click returns with the form still open, so the form is found through OpenForms.
        ' Single fails if an earlier test left one open.
        Dim ayuda = Application.OpenForms.OfType(Of FrmAyuda).Single()
        Try
            Assert.True(ayuda.Visible)
            Dim tema = ayuda.TreeView1.Nodes.Find("01", True).Single()
            Assert.True(ayuda.TreeView1.Nodes.Count > 0 AndAlso tema.IsVisible)
            Using d As New Dialogos()
                ' OnNodeMouseClick is protected, so reflection raises NodeMouseClick without a
                ' real mouse. The point sits 2 pixels inside the node's bounds.
                GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).
                    Invoke(ayuda.TreeView1, {New TreeNodeMouseClickEventArgs(tema, MouseButtons.Left, 1, tema.Bounds.X + 2, tema.Bounds.Y + 2)})
                Assert.Contains("La ayuda no se puede mostrar porque no tiene conexión a internet.", d.Vistos.Single())
            End Using
        Finally
            ' Closed in Finally, so a failed assert doesn't leave a form that breaks the next
            ' Single lookup.
            ayuda.Close()
        End Try
    End Sub
End Class

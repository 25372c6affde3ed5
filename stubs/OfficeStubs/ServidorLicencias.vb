' Sustituto del servidor de licencias del fabricante: un servidor HTTP en 127.0.0.1 que contesta las
' peticiones sm_*.php del complemento y siempre rechaza. Cuenta las peticiones que recibe.
Imports System.Net
Imports System.Text

Public Class ServidorLicencias
    Private ReadOnly oyente As New HttpListener
    Private ReadOnly _peticiones As New List(Of String)

    ''' <summary>Dirección base (http://127.0.0.1:puerto/) a la que apuntar el complemento.</summary>
    Public ReadOnly Property Direccion As String

    ''' <summary>Las rutas y consultas recibidas, en orden.</summary>
    Public ReadOnly Property Peticiones As List(Of String)
        Get
            SyncLock _peticiones
                Return _peticiones.ToList()
            End SyncLock
        End Get
    End Property

    Public Sub New()
        Dim sonda As New Sockets.TcpListener(IPAddress.Loopback, 0)
        sonda.Start()
        Dim puerto As Integer = CType(sonda.LocalEndpoint, IPEndPoint).Port
        sonda.Stop()
        Direccion = "http://127.0.0.1:" & puerto & "/"
        oyente.Prefixes.Add(Direccion)
        oyente.Start()
        Dim hilo As New Threading.Thread(AddressOf Atender) With {.IsBackground = True}
        hilo.Start()
    End Sub

    Private Sub Atender()
        While oyente.IsListening
            Try
                Dim contexto = oyente.GetContext()
                Dim ruta As String = contexto.Request.Url.PathAndQuery
                SyncLock _peticiones
                    _peticiones.Add(ruta)
                End SyncLock
                Dim datos = Encoding.UTF8.GetBytes(Respuesta(contexto.Request.Url.AbsolutePath))
                contexto.Response.ContentType = "text/plain"
                contexto.Response.OutputStream.Write(datos, 0, datos.Length)
                contexto.Response.Close()
            Catch
            End Try
        End While
    End Sub

    Private Shared Function Respuesta(ruta As String) As String
        Select Case IO.Path.GetFileName(ruta)
            Case "sm_count_act.php" : Return "-3"
            Case "sm_activar_pc.php", "sm_rescatar_lic.php", "sm_reg_pc.php" : Return "0"
            Case "sm_ver_trans_lic.php", "sm_trans_lic.php" : Return "2"
            Case Else : Return ""
        End Select
    End Function
End Class

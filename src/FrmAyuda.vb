''' <summary>
''' Help window that shows online help pages in an embedded browser beside a topic tree. Load
''' applies the dialog colours and restores the window size that ResizeEnd saves to settings.
''' Callers open a topic by its id through SeleccionarTopicoMostrar, and clicking a tree node loads
''' the page named in that node's Tag. Pages load only when VersionEntregaAPP is not "-2" and
''' ConexionInternet is true.
''' </summary>
Public Class FrmAyuda
    ''' <summary>
    ''' Base location of the help pages, which depends on Funciones.VersionCore; topic ids and node
    ''' tags are appended to it directly, so it ends with "/".
    ''' </summary>
    Private RutaUbicacionAyuda As String = "https://docs.example/apps/mtsm/files/help/v" & Funciones.VersionCore & "/"
    Private Sub FrmAyuda_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Both panels share one Paint handler, which draws a light gray border around the painted
        ' panel's client area.
        AddHandler SplitContainer1.Panel1.Paint, AddressOf Panel_Paint
        AddHandler SplitContainer1.Panel2.Paint, AddressOf Panel_Paint

        lblVersion.Text = "Versión " & Funciones.VersionAPP

        Me.Width = My.Settings.FrmAyudaWidth
        Me.Height = My.Settings.FrmAyudaHeigth

        Me.BackColor = Funciones.DlgBackColor
        lblTituloApp.BackColor = Funciones.DlgBackColor
        lblTituloApp.ForeColor = Funciones.DlgForeColor
        lblVersion.BackColor = Funciones.DlgBackColor
        lblVersion.ForeColor = Funciones.DlgForeColor
        lblDescripcion.BackColor = Funciones.DlgBackColor
        lblDescripcion.ForeColor = Funciones.DlgForeColor


        ' Giving the splitter the tree's background colour makes the gap between the panels blend
        ' with the tree.
        SplitContainer1.BackColor = TreeView1.BackColor


    End Sub
    Public Sub SeleccionarTopicoMostrar(Optional TopicoMostrar As String = "01")

        TreeView1.ExpandAll()

        ' Unlike the node-click handler, this method shows no message when either condition fails;
        ' it simply does nothing.
        If VersionEntregaAPP <> "-2" Then
            If ConexionInternet Then
                WebBrowser1.Url = New Uri(Me.RutaUbicacionAyuda & TopicoMostrar & ".html")
                WebBrowser1.Navigate(Me.RutaUbicacionAyuda & TopicoMostrar & ".html")
                ' The selected node is the one whose Name equals the topic id, searched at every
                ' level; for example, the default "01" selects the node named "01".
                TreeView1.SelectedNode = TreeView1.Nodes.Find(TopicoMostrar, True)(0)
            End If
        End If

    End Sub

    Private Sub Panel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        ControlPaint.DrawBorder(e.Graphics, DirectCast(sender, Control).ClientRectangle, Color.LightGray, ButtonBorderStyle.Solid)

    End Sub
    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick

        If VersionEntregaAPP <> "-2" And ConexionInternet Then

            Try
                Dim Archivo As String = e.Node.Tag.ToString

                ' Nodes tagged "Carpeta" load no page; a node without a Tag fails at ToString, and
                ' the empty Catch leaves the current page unchanged.
                If Archivo <> "Carpeta" Then
                    WebBrowser1.Url = New Uri(RutaUbicacionAyuda & Archivo)
                    WebBrowser1.Navigate(RutaUbicacionAyuda & Archivo)
                End If
            Catch
            End Try
        Else
            MsgBox("La ayuda no se puede mostrar porque no tiene conexión a internet.", MsgBoxStyle.Exclamation, "MT Sheet Manager")
        End If

    End Sub
    ''' <summary>
    ''' ResizeEnd fires once after the user finishes resizing, so settings are saved once per
    ''' resize, and the next Load reads them back.
    ''' </summary>
    Private Sub FrmAyuda_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd

        My.Settings.FrmAyudaWidth = Me.Size.Width
        My.Settings.FrmAyudaHeigth = Me.Size.Height
        My.Settings.Save()

    End Sub
    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect


    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAyuda
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Introducción a MT Sheet Manager")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Control de cambios", 3, 3)
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Interfaz", 3, 3)
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Usar en modo prueba por 15 días", 3, 3)
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Comprar una licencia de uso perpetuo", 3, 3)
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Activar una copia con un código de uso", 3, 3)
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Transferir la licencia a otra computadora", 3, 3)
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Licencia de uso:", 1, 1, New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode5, TreeNode6, TreeNode7})
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Crear grupos o carpetas de hojas", 3, 3)
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Renombrar grupo", 3, 3)
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Reordenar o mover un grupo", 3, 3)
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ocultar o mostrar un grupo", 3, 3)
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Establecer o Editar una descripción a un grupo", 3, 3)
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Establecer o Quitar un color de fondo de grupos de hojas", 3, 3)
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Eliminar un grupo", 3, 3)
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Eliminar todos los grupos", 3, 3)
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Eliminar las descripciones de todos los grupos", 3, 3)
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Quitar el color de fondo de las hojas a todos los grupos", 3, 3)
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Gestión de Grupos", 1, 1, New System.Windows.Forms.TreeNode() {TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14, TreeNode15, TreeNode16, TreeNode17, TreeNode18})
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Crear nueva hoja", 3, 3)
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Reordenar hojas existentes", 3, 3)
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ordenar hojas en forma Ascendente o Descendente", 3, 3)
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Renombrar hojas", 3, 3)
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Duplicar hojas", 3, 3)
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Eliminar hojas", 3, 3)
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mover hojas a grupos", 3, 3)
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sacar hojas de grupos", 3, 3)
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Imprimir hojas", 3, 3)
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Establecer o quitar color a pestaña de hoja", 3, 3)
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Quitar el color de pestañas a todas las hojas", 3, 3)
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ocultar o hacer visible una hoja oculta", 3, 3)
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Convertir en visible una o más hojas ocultas", 3, 3)
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Copiar y pegar hojas entre paneles de libros", 3, 3)
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Arrastrar hojas entre paneles de libros", 3, 3)
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Gestión de Hojas", 1, 1, New System.Windows.Forms.TreeNode() {TreeNode20, TreeNode21, TreeNode22, TreeNode23, TreeNode24, TreeNode25, TreeNode26, TreeNode27, TreeNode28, TreeNode29, TreeNode30, TreeNode31, TreeNode32, TreeNode33, TreeNode34})
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Exportar hoja", 3, 3)
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Exportar grupo de hojas", 3, 3)
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Importar hojas desde otro libro (archivo)", 3, 3)
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Exportar e importar hojas o grupos como libros de Excel", 1, 1, New System.Windows.Forms.TreeNode() {TreeNode36, TreeNode37, TreeNode38})
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Enviar hojas por correo", 3, 3)
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Enviar grupo de hojas por correo", 3, 3)
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Enviar grupos de hojas u hojas por correo", 1, 1, New System.Windows.Forms.TreeNode() {TreeNode40, TreeNode41})
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Resaltado de colores en nombres de hojas", 3, 3)
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ocultar o mostrar la barra de pestañas de Excel", 3, 3)
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Mostrar o no mostrar hojas ocultas en el panel", 3, 3)
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Preferencias de usuario", 1, 1, New System.Windows.Forms.TreeNode() {TreeNode43, TreeNode44, TreeNode45})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAyuda))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblDescripcion = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblTituloApp = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.SplitContainer1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(7)
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(767, 523)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(10, 70)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(5, 10, 5, 5)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser1)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(1)
        Me.SplitContainer1.Size = New System.Drawing.Size(747, 443)
        Me.SplitContainer1.SplitterDistance = 299
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 0
        '
        'TreeView1
        '
        Me.TreeView1.BackColor = System.Drawing.SystemColors.Control
        Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Font = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.ItemHeight = 20
        Me.TreeView1.Location = New System.Drawing.Point(5, 10)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.Name = "01"
        TreeNode1.Tag = "01.html"
        TreeNode1.Text = "Introducción a MT Sheet Manager"
        TreeNode2.ImageIndex = 3
        TreeNode2.Name = "02"
        TreeNode2.SelectedImageIndex = 3
        TreeNode2.Tag = "02.html"
        TreeNode2.Text = "Control de cambios"
        TreeNode3.ImageIndex = 3
        TreeNode3.Name = "03"
        TreeNode3.SelectedImageIndex = 3
        TreeNode3.Tag = "03.html"
        TreeNode3.Text = "Interfaz"
        TreeNode4.ImageIndex = 3
        TreeNode4.Name = "04"
        TreeNode4.SelectedImageIndex = 3
        TreeNode4.Tag = "04.html"
        TreeNode4.Text = "Usar en modo prueba por 15 días"
        TreeNode5.ImageIndex = 3
        TreeNode5.Name = "05"
        TreeNode5.SelectedImageIndex = 3
        TreeNode5.Tag = "05.html"
        TreeNode5.Text = "Comprar una licencia de uso perpetuo"
        TreeNode6.ImageIndex = 3
        TreeNode6.Name = "06"
        TreeNode6.SelectedImageIndex = 3
        TreeNode6.Tag = "06.html"
        TreeNode6.Text = "Activar una copia con un código de uso"
        TreeNode7.ImageIndex = 3
        TreeNode7.Name = "07"
        TreeNode7.SelectedImageIndex = 3
        TreeNode7.Tag = "07.html"
        TreeNode7.Text = "Transferir la licencia a otra computadora"
        TreeNode8.Checked = True
        TreeNode8.ImageIndex = 1
        TreeNode8.Name = "c01"
        TreeNode8.SelectedImageIndex = 1
        TreeNode8.Tag = "Carpeta"
        TreeNode8.Text = "Licencia de uso:"
        TreeNode9.ImageIndex = 3
        TreeNode9.Name = "08"
        TreeNode9.SelectedImageIndex = 3
        TreeNode9.Tag = "08.html"
        TreeNode9.Text = "Crear grupos o carpetas de hojas"
        TreeNode10.ImageIndex = 3
        TreeNode10.Name = "09"
        TreeNode10.SelectedImageIndex = 3
        TreeNode10.Tag = "09.html"
        TreeNode10.Text = "Renombrar grupo"
        TreeNode11.ImageIndex = 3
        TreeNode11.Name = "26"
        TreeNode11.SelectedImageIndex = 3
        TreeNode11.Tag = "26.html"
        TreeNode11.Text = "Reordenar o mover un grupo"
        TreeNode12.ImageIndex = 3
        TreeNode12.Name = "34"
        TreeNode12.SelectedImageIndex = 3
        TreeNode12.Tag = "34.html"
        TreeNode12.Text = "Ocultar o mostrar un grupo"
        TreeNode12.ToolTipText = "Ocultar o mostrar un grupo"
        TreeNode13.ImageIndex = 3
        TreeNode13.Name = "10"
        TreeNode13.SelectedImageIndex = 3
        TreeNode13.Tag = "10.html"
        TreeNode13.Text = "Establecer o Editar una descripción a un grupo"
        TreeNode14.ImageIndex = 3
        TreeNode14.Name = "11"
        TreeNode14.SelectedImageIndex = 3
        TreeNode14.Tag = "11.html"
        TreeNode14.Text = "Establecer o Quitar un color de fondo de grupos de hojas"
        TreeNode15.ImageIndex = 3
        TreeNode15.Name = "12"
        TreeNode15.SelectedImageIndex = 3
        TreeNode15.Tag = "12.html"
        TreeNode15.Text = "Eliminar un grupo"
        TreeNode16.ImageIndex = 3
        TreeNode16.Name = "13"
        TreeNode16.SelectedImageIndex = 3
        TreeNode16.Tag = "13.html"
        TreeNode16.Text = "Eliminar todos los grupos"
        TreeNode17.ImageIndex = 3
        TreeNode17.Name = "20"
        TreeNode17.SelectedImageIndex = 3
        TreeNode17.Tag = "20.html"
        TreeNode17.Text = "Eliminar las descripciones de todos los grupos"
        TreeNode18.ImageIndex = 3
        TreeNode18.Name = "21"
        TreeNode18.SelectedImageIndex = 3
        TreeNode18.Tag = "21.html"
        TreeNode18.Text = "Quitar el color de fondo de las hojas a todos los grupos"
        TreeNode18.ToolTipText = "Quitar el color de fondo de las hojas a todos los grupos"
        TreeNode19.ImageIndex = 1
        TreeNode19.Name = "c02"
        TreeNode19.SelectedImageIndex = 1
        TreeNode19.Tag = "Carpeta"
        TreeNode19.Text = "Gestión de Grupos"
        TreeNode20.ImageIndex = 3
        TreeNode20.Name = "30"
        TreeNode20.SelectedImageIndex = 3
        TreeNode20.Tag = "30.html"
        TreeNode20.Text = "Crear nueva hoja"
        TreeNode21.ImageIndex = 3
        TreeNode21.Name = "14"
        TreeNode21.SelectedImageIndex = 3
        TreeNode21.Tag = "14.html"
        TreeNode21.Text = "Reordenar hojas existentes"
        TreeNode22.ImageIndex = 3
        TreeNode22.Name = "37"
        TreeNode22.SelectedImageIndex = 3
        TreeNode22.Tag = "37.html"
        TreeNode22.Text = "Ordenar hojas en forma Ascendente o Descendente"
        TreeNode22.ToolTipText = "Ordenar hojas en forma Ascendente o Descendente"
        TreeNode23.ImageIndex = 3
        TreeNode23.Name = "15"
        TreeNode23.SelectedImageIndex = 3
        TreeNode23.Tag = "15.html"
        TreeNode23.Text = "Renombrar hojas"
        TreeNode24.ImageIndex = 3
        TreeNode24.Name = "16"
        TreeNode24.SelectedImageIndex = 3
        TreeNode24.Tag = "16.html"
        TreeNode24.Text = "Duplicar hojas"
        TreeNode25.ImageIndex = 3
        TreeNode25.Name = "17"
        TreeNode25.SelectedImageIndex = 3
        TreeNode25.Tag = "17.html"
        TreeNode25.Text = "Eliminar hojas"
        TreeNode26.ImageIndex = 3
        TreeNode26.Name = "18"
        TreeNode26.SelectedImageIndex = 3
        TreeNode26.Tag = "18.html"
        TreeNode26.Text = "Mover hojas a grupos"
        TreeNode27.ImageIndex = 3
        TreeNode27.Name = "19"
        TreeNode27.SelectedImageIndex = 3
        TreeNode27.Tag = "19.html"
        TreeNode27.Text = "Sacar hojas de grupos"
        TreeNode28.ImageIndex = 3
        TreeNode28.Name = "24"
        TreeNode28.SelectedImageIndex = 3
        TreeNode28.Tag = "24.html"
        TreeNode28.Text = "Imprimir hojas"
        TreeNode29.ImageIndex = 3
        TreeNode29.Name = "25"
        TreeNode29.SelectedImageIndex = 3
        TreeNode29.Tag = "25.html"
        TreeNode29.Text = "Establecer o quitar color a pestaña de hoja"
        TreeNode30.ImageIndex = 3
        TreeNode30.Name = "31"
        TreeNode30.SelectedImageIndex = 3
        TreeNode30.Tag = "31.html"
        TreeNode30.Text = "Quitar el color de pestañas a todas las hojas"
        TreeNode31.ImageIndex = 3
        TreeNode31.Name = "32"
        TreeNode31.SelectedImageIndex = 3
        TreeNode31.Tag = "32.html"
        TreeNode31.Text = "Ocultar o hacer visible una hoja oculta"
        TreeNode32.ImageIndex = 3
        TreeNode32.Name = "33"
        TreeNode32.SelectedImageIndex = 3
        TreeNode32.Tag = "33.html"
        TreeNode32.Text = "Convertir en visible una o más hojas ocultas"
        TreeNode32.ToolTipText = "Convertir en visible una o más hojas ocultas"
        TreeNode33.ImageIndex = 3
        TreeNode33.Name = "38"
        TreeNode33.SelectedImageIndex = 3
        TreeNode33.Tag = "38.html"
        TreeNode33.Text = "Copiar y pegar hojas entre paneles de libros"
        TreeNode33.ToolTipText = "Copiar y pegar hojas entre paneles de libros"
        TreeNode34.ImageIndex = 3
        TreeNode34.Name = "39"
        TreeNode34.SelectedImageIndex = 3
        TreeNode34.Tag = "39.html"
        TreeNode34.Text = "Arrastrar hojas entre paneles de libros"
        TreeNode34.ToolTipText = "Arrastrar hojas entre paneles de libros"
        TreeNode35.ImageIndex = 1
        TreeNode35.Name = "c03"
        TreeNode35.SelectedImageIndex = 1
        TreeNode35.Tag = "Carpeta"
        TreeNode35.Text = "Gestión de Hojas"
        TreeNode36.ImageIndex = 3
        TreeNode36.Name = "22"
        TreeNode36.SelectedImageIndex = 3
        TreeNode36.Tag = "22.html"
        TreeNode36.Text = "Exportar hoja"
        TreeNode36.ToolTipText = "Exportar hoja"
        TreeNode37.ImageIndex = 3
        TreeNode37.Name = "23"
        TreeNode37.SelectedImageIndex = 3
        TreeNode37.Tag = "23.html"
        TreeNode37.Text = "Exportar grupo de hojas"
        TreeNode37.ToolTipText = "Exportar grupo de hojas"
        TreeNode38.ImageIndex = 3
        TreeNode38.Name = "40"
        TreeNode38.SelectedImageIndex = 3
        TreeNode38.Tag = "40.html"
        TreeNode38.Text = "Importar hojas desde otro libro (archivo)"
        TreeNode38.ToolTipText = "Importar hojas desde otro libro (archivo)"
        TreeNode39.ImageIndex = 1
        TreeNode39.Name = "c04"
        TreeNode39.SelectedImageIndex = 1
        TreeNode39.Tag = "Carpeta"
        TreeNode39.Text = "Exportar e importar hojas o grupos como libros de Excel"
        TreeNode40.ImageIndex = 3
        TreeNode40.Name = "35"
        TreeNode40.SelectedImageIndex = 3
        TreeNode40.Tag = "35.html"
        TreeNode40.Text = "Enviar hojas por correo"
        TreeNode40.ToolTipText = "Enviar hojas por correo"
        TreeNode41.ImageIndex = 3
        TreeNode41.Name = "36"
        TreeNode41.SelectedImageIndex = 3
        TreeNode41.Tag = "36.html"
        TreeNode41.Text = "Enviar grupo de hojas por correo"
        TreeNode41.ToolTipText = "Enviar grupo de hojas por correo"
        TreeNode42.ImageIndex = 1
        TreeNode42.Name = "c06"
        TreeNode42.SelectedImageIndex = 1
        TreeNode42.Tag = "Carpeta"
        TreeNode42.Text = "Enviar grupos de hojas u hojas por correo"
        TreeNode43.ImageIndex = 3
        TreeNode43.Name = "27"
        TreeNode43.SelectedImageIndex = 3
        TreeNode43.Tag = "27.html"
        TreeNode43.Text = "Resaltado de colores en nombres de hojas"
        TreeNode44.ImageIndex = 3
        TreeNode44.Name = "28"
        TreeNode44.SelectedImageIndex = 3
        TreeNode44.Tag = "28.html"
        TreeNode44.Text = "Ocultar o mostrar la barra de pestañas de Excel"
        TreeNode45.ImageIndex = 3
        TreeNode45.Name = "29"
        TreeNode45.SelectedImageIndex = 3
        TreeNode45.Tag = "29.html"
        TreeNode45.Text = "Mostrar o no mostrar hojas ocultas en el panel"
        TreeNode46.ImageIndex = 1
        TreeNode46.Name = "c05"
        TreeNode46.SelectedImageIndex = 1
        TreeNode46.Tag = "Carpeta"
        TreeNode46.Text = "Preferencias de usuario"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode8, TreeNode19, TreeNode35, TreeNode39, TreeNode42, TreeNode46})
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.ShowLines = False
        Me.TreeView1.ShowPlusMinus = False
        Me.TreeView1.ShowRootLines = False
        Me.TreeView1.Size = New System.Drawing.Size(289, 428)
        Me.TreeView1.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "ayuda-carpeta-16.ico")
        Me.ImageList1.Images.SetKeyName(1, "folder-open.ico")
        Me.ImageList1.Images.SetKeyName(2, "folder-close.ico")
        Me.ImageList1.Images.SetKeyName(3, "hoja-ayuda.ico")
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AllowWebBrowserDrop = False
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser1.Location = New System.Drawing.Point(1, 1)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(444, 441)
        Me.WebBrowser1.TabIndex = 0
        Me.WebBrowser1.Url = New System.Uri("", System.UriKind.Relative)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblVersion)
        Me.Panel1.Controls.Add(Me.lblDescripcion)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.lblTituloApp)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(10, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(747, 54)
        Me.Panel1.TabIndex = 26
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(206, 6)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(44, 13)
        Me.lblVersion.TabIndex = 26
        Me.lblVersion.Text = "Versión"
        '
        'lblDescripcion
        '
        Me.lblDescripcion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescripcion.Font = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescripcion.Location = New System.Drawing.Point(57, 24)
        Me.lblDescripcion.Name = "lblDescripcion"
        Me.lblDescripcion.Size = New System.Drawing.Size(700, 42)
        Me.lblDescripcion.TabIndex = 24
        Me.lblDescripcion.Text = resources.GetString("lblDescripcion.Text")
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.grupos32
        Me.PictureBox1.Location = New System.Drawing.Point(4, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(46, 45)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'lblTituloApp
        '
        Me.lblTituloApp.AutoSize = True
        Me.lblTituloApp.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTituloApp.Location = New System.Drawing.Point(56, 1)
        Me.lblTituloApp.Name = "lblTituloApp"
        Me.lblTituloApp.Size = New System.Drawing.Size(153, 21)
        Me.lblTituloApp.TabIndex = 25
        Me.lblTituloApp.Text = "MT Sheet Manager"
        '
        'FrmAyuda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(767, 523)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmAyuda"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ayuda de MT Sheet Manager"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblDescripcion As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lblTituloApp As Label
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents lblVersion As Label
End Class

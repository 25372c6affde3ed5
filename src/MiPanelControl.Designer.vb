Partial Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MiPanelControl))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView1 = New ExcelAddIn1.FlickerFreeTreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblDescripcion = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtnCrearHoja = New System.Windows.Forms.Button()
        Me.BtnIniciarPrueba = New System.Windows.Forms.Button()
        Me.BtnTransferirLic = New System.Windows.Forms.Button()
        Me.BtnAyuda = New System.Windows.Forms.Button()
        Me.BtnAcercaDe = New System.Windows.Forms.Button()
        Me.BtnActivar = New System.Windows.Forms.Button()
        Me.BtnCrearGrupo = New System.Windows.Forms.Button()
        Me.MenuCarpetas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemCrearNuevaHojaAqui = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemPegarEnCarpeta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemImportarEnCarpeta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemReordenarHojasDelGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemOrdenAscendente = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemOrdenDescendente = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemRenombrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemEditarDescripcion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemQuitarDescripcion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemEstablecerColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemQuitarColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemOcultarGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEliminarGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemCompartirGrupoDeHojasPorCorreo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemExportarGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHojas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemSacarDeCarpeta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemRenombrarHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemCopiarHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemDuplicarHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemEstablecerColorPestanaHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemQuitarColorPestanaHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemOcultarHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemHacerVisibleHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEliminarHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemImprimirHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemCompartirPorCorreo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemExportarHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuHojasSueltas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemAsignarHojaAGrupo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemRenombrarHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemCopiarHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemDuplicarHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemEstablecerColorPestanaHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemQuitarColorPestanaHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemOcultarHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemHacerVisibleHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEliminarHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemImprimirHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemCompartirPorCorreoHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemExportarHojaSuelta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.MenuRaiz = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemCrearNuevaHoja = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemPegarEnRaiz = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemImportarEnRaiz = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemCrearGrupoRaiz = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemEliminarTodasLasCarpetas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemEliminarTodasLasDescripociones = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemQuitarColorATodosLosGrupos = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemQuitarColorPestanaHojas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemExpandirTodo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemContraerTodo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemHacerVisiblesHojasOcultas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemMostrarGruposOcultos = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemOpcionesRaiz = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemBarraPestanasExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemMostrarBarraPestanas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemOcultarBarraPestanas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemResaltadoDelTextoDeGruposRaiz = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemSinResalte = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemColorNombresHojas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemLíneaInferiorNombres = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemColorYLineaInferiorNombres = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemResaltadoDelTextoDeGruposRaizSep = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemHojasOcultas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemMostrarHojasEnArbol = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemNoMostrarHojasEnArbol = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.MenuCarpetas.SuspendLayout()
        Me.MenuHojas.SuspendLayout()
        Me.MenuHojasSueltas.SuspendLayout()
        Me.MenuRaiz.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 30)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(3, 7, 3, 3)
        Me.SplitContainer1.Panel1MinSize = 10
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblDescripcion)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(5)
        Me.SplitContainer1.Panel2MinSize = 5
        Me.SplitContainer1.Size = New System.Drawing.Size(384, 676)
        Me.SplitContainer1.SplitterDistance = 620
        Me.SplitContainer1.TabIndex = 1
        '
        'TreeView1
        '
        Me.TreeView1.AllowDrop = True
        Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.TreeView1.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Indent = 20
        Me.TreeView1.ItemHeight = 26
        Me.TreeView1.Location = New System.Drawing.Point(3, 7)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.ShowLines = False
        Me.TreeView1.ShowRootLines = False
        Me.TreeView1.Size = New System.Drawing.Size(378, 610)
        Me.TreeView1.TabIndex = 7
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "icono_grupos_verde.ico")
        Me.ImageList1.Images.SetKeyName(1, "icono_grupoabierto_verde.ico")
        Me.ImageList1.Images.SetKeyName(2, "icono_grupocerrado_verde.ico")
        Me.ImageList1.Images.SetKeyName(3, "icono_hoja_verde.ico")
        Me.ImageList1.Images.SetKeyName(4, "icono_grupos_blanco-n.ico")
        Me.ImageList1.Images.SetKeyName(5, "icono_grupoabierto_blanco-n.ico")
        Me.ImageList1.Images.SetKeyName(6, "icono_grupocerrado_blanco.ico")
        Me.ImageList1.Images.SetKeyName(7, "icono_hoja_blanco-n.ico")
        Me.ImageList1.Images.SetKeyName(8, "icono_hoja_oculta_gris.ico")
        '
        'lblDescripcion
        '
        Me.lblDescripcion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDescripcion.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescripcion.Location = New System.Drawing.Point(5, 5)
        Me.lblDescripcion.Name = "lblDescripcion"
        Me.lblDescripcion.Size = New System.Drawing.Size(374, 42)
        Me.lblDescripcion.TabIndex = 0
        Me.lblDescripcion.Text = "Seleccione un grupo (carpeta) para ver su descripción."
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.SplitContainer1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(390, 709)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BtnCrearHoja)
        Me.Panel1.Controls.Add(Me.BtnIniciarPrueba)
        Me.Panel1.Controls.Add(Me.BtnTransferirLic)
        Me.Panel1.Controls.Add(Me.BtnAyuda)
        Me.Panel1.Controls.Add(Me.BtnAcercaDe)
        Me.Panel1.Controls.Add(Me.BtnActivar)
        Me.Panel1.Controls.Add(Me.BtnCrearGrupo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 3, 1)
        Me.Panel1.Size = New System.Drawing.Size(390, 28)
        Me.Panel1.TabIndex = 1
        '
        'BtnCrearHoja
        '
        Me.BtnCrearHoja.AutoSize = True
        Me.BtnCrearHoja.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnCrearHoja.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnCrearHoja.FlatAppearance.BorderSize = 0
        Me.BtnCrearHoja.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCrearHoja.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCrearHoja.Image = My.Resources.Resources.icono_hoja_verde
        Me.BtnCrearHoja.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnCrearHoja.Location = New System.Drawing.Point(117, 3)
        Me.BtnCrearHoja.Name = "BtnCrearHoja"
        Me.BtnCrearHoja.Size = New System.Drawing.Size(98, 25)
        Me.BtnCrearHoja.TabIndex = 7
        Me.BtnCrearHoja.Text = " Nueva hoja"
        Me.BtnCrearHoja.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCrearHoja.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnCrearHoja.UseVisualStyleBackColor = True
        '
        'BtnIniciarPrueba
        '
        Me.BtnIniciarPrueba.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnIniciarPrueba.AutoSize = True
        Me.BtnIniciarPrueba.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnIniciarPrueba.FlatAppearance.BorderSize = 0
        Me.BtnIniciarPrueba.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnIniciarPrueba.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnIniciarPrueba.Image = My.Resources.Resources.calendar_3_16
        Me.BtnIniciarPrueba.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnIniciarPrueba.Location = New System.Drawing.Point(227, 3)
        Me.BtnIniciarPrueba.Name = "BtnIniciarPrueba"
        Me.BtnIniciarPrueba.Size = New System.Drawing.Size(24, 24)
        Me.BtnIniciarPrueba.TabIndex = 2
        Me.BtnIniciarPrueba.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnIniciarPrueba.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnIniciarPrueba.UseVisualStyleBackColor = True
        Me.BtnIniciarPrueba.Visible = False
        '
        'BtnTransferirLic
        '
        Me.BtnTransferirLic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnTransferirLic.AutoSize = True
        Me.BtnTransferirLic.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnTransferirLic.FlatAppearance.BorderSize = 0
        Me.BtnTransferirLic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnTransferirLic.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnTransferirLic.Image = My.Resources.Resources.icono_transfer_verde
        Me.BtnTransferirLic.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnTransferirLic.Location = New System.Drawing.Point(308, 3)
        Me.BtnTransferirLic.Name = "BtnTransferirLic"
        Me.BtnTransferirLic.Size = New System.Drawing.Size(24, 24)
        Me.BtnTransferirLic.TabIndex = 4
        Me.BtnTransferirLic.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnTransferirLic.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnTransferirLic.UseVisualStyleBackColor = True
        '
        'BtnAyuda
        '
        Me.BtnAyuda.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAyuda.AutoSize = True
        Me.BtnAyuda.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnAyuda.FlatAppearance.BorderSize = 0
        Me.BtnAyuda.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnAyuda.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAyuda.Image = My.Resources.Resources.icono_ayuda_verde
        Me.BtnAyuda.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnAyuda.Location = New System.Drawing.Point(360, 3)
        Me.BtnAyuda.Name = "BtnAyuda"
        Me.BtnAyuda.Size = New System.Drawing.Size(24, 24)
        Me.BtnAyuda.TabIndex = 6
        Me.BtnAyuda.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAyuda.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnAyuda.UseVisualStyleBackColor = True
        '
        'BtnAcercaDe
        '
        Me.BtnAcercaDe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAcercaDe.AutoSize = True
        Me.BtnAcercaDe.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnAcercaDe.FlatAppearance.BorderSize = 0
        Me.BtnAcercaDe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnAcercaDe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAcercaDe.Image = My.Resources.Resources.icono_acerca_verde
        Me.BtnAcercaDe.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnAcercaDe.Location = New System.Drawing.Point(333, 3)
        Me.BtnAcercaDe.Name = "BtnAcercaDe"
        Me.BtnAcercaDe.Size = New System.Drawing.Size(24, 24)
        Me.BtnAcercaDe.TabIndex = 5
        Me.BtnAcercaDe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAcercaDe.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnAcercaDe.UseVisualStyleBackColor = True
        '
        'BtnActivar
        '
        Me.BtnActivar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnActivar.AutoSize = True
        Me.BtnActivar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnActivar.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnActivar.FlatAppearance.BorderSize = 0
        Me.BtnActivar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnActivar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnActivar.Image = My.Resources.Resources.icono_acerca_verde
        Me.BtnActivar.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnActivar.Location = New System.Drawing.Point(254, 3)
        Me.BtnActivar.Name = "BtnActivar"
        Me.BtnActivar.Size = New System.Drawing.Size(76, 25)
        Me.BtnActivar.TabIndex = 3
        Me.BtnActivar.Text = " Activar"
        Me.BtnActivar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnActivar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnActivar.UseVisualStyleBackColor = True
        Me.BtnActivar.Visible = False
        '
        'BtnCrearGrupo
        '
        Me.BtnCrearGrupo.AutoSize = True
        Me.BtnCrearGrupo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnCrearGrupo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnCrearGrupo.FlatAppearance.BorderSize = 0
        Me.BtnCrearGrupo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCrearGrupo.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCrearGrupo.Image = My.Resources.Resources.icono_nuevogrupo_verde
        Me.BtnCrearGrupo.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BtnCrearGrupo.Location = New System.Drawing.Point(3, 3)
        Me.BtnCrearGrupo.Name = "BtnCrearGrupo"
        Me.BtnCrearGrupo.Size = New System.Drawing.Size(109, 25)
        Me.BtnCrearGrupo.TabIndex = 1
        Me.BtnCrearGrupo.Text = " Nuevo grupo"
        Me.BtnCrearGrupo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCrearGrupo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnCrearGrupo.UseVisualStyleBackColor = True
        '
        'MenuCarpetas
        '
        Me.MenuCarpetas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemCrearNuevaHojaAqui, Me.ItemPegarEnCarpeta, Me.ItemImportarEnCarpeta, Me.ToolStripSeparator16, Me.ItemReordenarHojasDelGrupo, Me.ItemRenombrar, Me.ToolStripSeparator2, Me.ItemEditarDescripcion, Me.ItemQuitarDescripcion, Me.ToolStripSeparator4, Me.ItemEstablecerColor, Me.ItemQuitarColor, Me.ToolStripSeparator1, Me.ItemOcultarGrupo, Me.ItemEliminarGrupo, Me.ToolStripSeparator19, Me.ItemCompartirGrupoDeHojasPorCorreo, Me.ItemExportarGrupo})
        Me.MenuCarpetas.Name = "menuCarpetas"
        Me.MenuCarpetas.Size = New System.Drawing.Size(269, 320)
        '
        'ItemCrearNuevaHojaAqui
        '
        Me.ItemCrearNuevaHojaAqui.Name = "ItemCrearNuevaHojaAqui"
        Me.ItemCrearNuevaHojaAqui.Size = New System.Drawing.Size(268, 22)
        Me.ItemCrearNuevaHojaAqui.Text = "Crear nueva hoja en este grupo"
        '
        'ItemPegarEnCarpeta
        '
        Me.ItemPegarEnCarpeta.Name = "ItemPegarEnCarpeta"
        Me.ItemPegarEnCarpeta.Size = New System.Drawing.Size(268, 22)
        Me.ItemPegarEnCarpeta.Text = "Pegar hoja copiada en este grupo"
        '
        'ItemImportarEnCarpeta
        '
        Me.ItemImportarEnCarpeta.Name = "ItemImportarEnCarpeta"
        Me.ItemImportarEnCarpeta.Size = New System.Drawing.Size(268, 22)
        Me.ItemImportarEnCarpeta.Text = "Importar hojas en este grupo..."
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(265, 6)
        '
        'ItemReordenarHojasDelGrupo
        '
        Me.ItemReordenarHojasDelGrupo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemOrdenAscendente, Me.ItemOrdenDescendente})
        Me.ItemReordenarHojasDelGrupo.Name = "ItemReordenarHojasDelGrupo"
        Me.ItemReordenarHojasDelGrupo.Size = New System.Drawing.Size(268, 22)
        Me.ItemReordenarHojasDelGrupo.Text = "Reordenar hojas del grupo"
        '
        'ItemOrdenAscendente
        '
        Me.ItemOrdenAscendente.Name = "ItemOrdenAscendente"
        Me.ItemOrdenAscendente.Size = New System.Drawing.Size(192, 22)
        Me.ItemOrdenAscendente.Text = "En forma ascendente"
        '
        'ItemOrdenDescendente
        '
        Me.ItemOrdenDescendente.Name = "ItemOrdenDescendente"
        Me.ItemOrdenDescendente.Size = New System.Drawing.Size(192, 22)
        Me.ItemOrdenDescendente.Text = "En forma descendente"
        '
        'ItemRenombrar
        '
        Me.ItemRenombrar.Name = "ItemRenombrar"
        Me.ItemRenombrar.Size = New System.Drawing.Size(268, 22)
        Me.ItemRenombrar.Text = "Renombrar grupo..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(265, 6)
        '
        'ItemEditarDescripcion
        '
        Me.ItemEditarDescripcion.Name = "ItemEditarDescripcion"
        Me.ItemEditarDescripcion.Size = New System.Drawing.Size(268, 22)
        Me.ItemEditarDescripcion.Text = "Crear/Editar descripción del grupo..."
        '
        'ItemQuitarDescripcion
        '
        Me.ItemQuitarDescripcion.Name = "ItemQuitarDescripcion"
        Me.ItemQuitarDescripcion.Size = New System.Drawing.Size(268, 22)
        Me.ItemQuitarDescripcion.Text = "Quitar descripción de grupo"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(265, 6)
        '
        'ItemEstablecerColor
        '
        Me.ItemEstablecerColor.Name = "ItemEstablecerColor"
        Me.ItemEstablecerColor.Size = New System.Drawing.Size(268, 22)
        Me.ItemEstablecerColor.Text = "Establecer color a grupo de hojas"
        '
        'ItemQuitarColor
        '
        Me.ItemQuitarColor.Name = "ItemQuitarColor"
        Me.ItemQuitarColor.Size = New System.Drawing.Size(268, 22)
        Me.ItemQuitarColor.Text = "Quitar color a grupo de hojas"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(265, 6)
        '
        'ItemOcultarGrupo
        '
        Me.ItemOcultarGrupo.Name = "ItemOcultarGrupo"
        Me.ItemOcultarGrupo.Size = New System.Drawing.Size(268, 22)
        Me.ItemOcultarGrupo.Text = "Ocultar grupo"
        '
        'ItemEliminarGrupo
        '
        Me.ItemEliminarGrupo.Name = "ItemEliminarGrupo"
        Me.ItemEliminarGrupo.Size = New System.Drawing.Size(268, 22)
        Me.ItemEliminarGrupo.Text = "Eliminar grupo"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(265, 6)
        '
        'ItemCompartirGrupoDeHojasPorCorreo
        '
        Me.ItemCompartirGrupoDeHojasPorCorreo.Name = "ItemCompartirGrupoDeHojasPorCorreo"
        Me.ItemCompartirGrupoDeHojasPorCorreo.Size = New System.Drawing.Size(268, 22)
        Me.ItemCompartirGrupoDeHojasPorCorreo.Text = "Compartir grupo de hojas por correo"
        '
        'ItemExportarGrupo
        '
        Me.ItemExportarGrupo.Name = "ItemExportarGrupo"
        Me.ItemExportarGrupo.Size = New System.Drawing.Size(268, 22)
        Me.ItemExportarGrupo.Text = "Exportar grupo como libro de Excel..."
        '
        'MenuHojas
        '
        Me.MenuHojas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemSacarDeCarpeta, Me.ToolStripSeparator7, Me.ItemRenombrarHoja, Me.ItemCopiarHoja, Me.ItemDuplicarHoja, Me.ToolStripSeparator9, Me.ItemEstablecerColorPestanaHoja, Me.ItemQuitarColorPestanaHoja, Me.ToolStripSeparator3, Me.ItemOcultarHoja, Me.ItemHacerVisibleHoja, Me.ItemEliminarHoja, Me.ItemImprimirHoja, Me.ToolStripSeparator11, Me.ItemCompartirPorCorreo, Me.ItemExportarHoja})
        Me.MenuHojas.Name = "menuHojas"
        Me.MenuHojas.Size = New System.Drawing.Size(260, 292)
        '
        'ItemSacarDeCarpeta
        '
        Me.ItemSacarDeCarpeta.Name = "ItemSacarDeCarpeta"
        Me.ItemSacarDeCarpeta.Size = New System.Drawing.Size(259, 22)
        Me.ItemSacarDeCarpeta.Text = "Sacar hoja de este grupo"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(256, 6)
        '
        'ItemRenombrarHoja
        '
        Me.ItemRenombrarHoja.Name = "ItemRenombrarHoja"
        Me.ItemRenombrarHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemRenombrarHoja.Text = "Cambiar nombre de la hoja"
        '
        'ItemCopiarHoja
        '
        Me.ItemCopiarHoja.Name = "ItemCopiarHoja"
        Me.ItemCopiarHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemCopiarHoja.Text = "Copiar hoja"
        '
        'ItemDuplicarHoja
        '
        Me.ItemDuplicarHoja.Name = "ItemDuplicarHoja"
        Me.ItemDuplicarHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemDuplicarHoja.Text = "Duplicar hoja en este grupo"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(256, 6)
        '
        'ItemEstablecerColorPestanaHoja
        '
        Me.ItemEstablecerColorPestanaHoja.Name = "ItemEstablecerColorPestanaHoja"
        Me.ItemEstablecerColorPestanaHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemEstablecerColorPestanaHoja.Text = "Establecer color de pestaña de hoja"
        '
        'ItemQuitarColorPestanaHoja
        '
        Me.ItemQuitarColorPestanaHoja.Name = "ItemQuitarColorPestanaHoja"
        Me.ItemQuitarColorPestanaHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemQuitarColorPestanaHoja.Text = "Quitar color de pestaña de hoja"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(256, 6)
        '
        'ItemOcultarHoja
        '
        Me.ItemOcultarHoja.Name = "ItemOcultarHoja"
        Me.ItemOcultarHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemOcultarHoja.Text = "Ocultar hoja"
        '
        'ItemHacerVisibleHoja
        '
        Me.ItemHacerVisibleHoja.Name = "ItemHacerVisibleHoja"
        Me.ItemHacerVisibleHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemHacerVisibleHoja.Text = "Hacer visible"
        '
        'ItemEliminarHoja
        '
        Me.ItemEliminarHoja.Name = "ItemEliminarHoja"
        Me.ItemEliminarHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemEliminarHoja.Text = "Eliminar hoja del Libro"
        '
        'ItemImprimirHoja
        '
        Me.ItemImprimirHoja.Name = "ItemImprimirHoja"
        Me.ItemImprimirHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemImprimirHoja.Text = "Imprimir hoja..."
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(256, 6)
        '
        'ItemCompartirPorCorreo
        '
        Me.ItemCompartirPorCorreo.Name = "ItemCompartirPorCorreo"
        Me.ItemCompartirPorCorreo.Size = New System.Drawing.Size(259, 22)
        Me.ItemCompartirPorCorreo.Text = "Compartir hoja por correo"
        '
        'ItemExportarHoja
        '
        Me.ItemExportarHoja.Name = "ItemExportarHoja"
        Me.ItemExportarHoja.Size = New System.Drawing.Size(259, 22)
        Me.ItemExportarHoja.Text = "Exportar como libro de Excel..."
        '
        'MenuHojasSueltas
        '
        Me.MenuHojasSueltas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemAsignarHojaAGrupo, Me.ToolStripSeparator6, Me.ItemRenombrarHojaSuelta, Me.ItemCopiarHojaSuelta, Me.ItemDuplicarHojaSuelta, Me.ToolStripSeparator10, Me.ItemEstablecerColorPestanaHojaSuelta, Me.ItemQuitarColorPestanaHojaSuelta, Me.ToolStripSeparator5, Me.ItemOcultarHojaSuelta, Me.ItemHacerVisibleHojaSuelta, Me.ItemEliminarHojaSuelta, Me.ItemImprimirHojaSuelta, Me.ToolStripSeparator12, Me.ItemCompartirPorCorreoHojaSuelta, Me.ItemExportarHojaSuelta})
        Me.MenuHojasSueltas.Name = "menuHojasSueltas"
        Me.MenuHojasSueltas.Size = New System.Drawing.Size(260, 292)
        '
        'ItemAsignarHojaAGrupo
        '
        Me.ItemAsignarHojaAGrupo.Name = "ItemAsignarHojaAGrupo"
        Me.ItemAsignarHojaAGrupo.Size = New System.Drawing.Size(259, 22)
        Me.ItemAsignarHojaAGrupo.Text = "Asignar hoja a grupo"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(256, 6)
        '
        'ItemRenombrarHojaSuelta
        '
        Me.ItemRenombrarHojaSuelta.Name = "ItemRenombrarHojaSuelta"
        Me.ItemRenombrarHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemRenombrarHojaSuelta.Text = "Cambiar nombre de la hoja"
        '
        'ItemCopiarHojaSuelta
        '
        Me.ItemCopiarHojaSuelta.Name = "ItemCopiarHojaSuelta"
        Me.ItemCopiarHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemCopiarHojaSuelta.Text = "Copiar hoja"
        '
        'ItemDuplicarHojaSuelta
        '
        Me.ItemDuplicarHojaSuelta.Name = "ItemDuplicarHojaSuelta"
        Me.ItemDuplicarHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemDuplicarHojaSuelta.Text = "Duplicar hoja"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(256, 6)
        '
        'ItemEstablecerColorPestanaHojaSuelta
        '
        Me.ItemEstablecerColorPestanaHojaSuelta.Name = "ItemEstablecerColorPestanaHojaSuelta"
        Me.ItemEstablecerColorPestanaHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemEstablecerColorPestanaHojaSuelta.Text = "Establecer color de pestaña de hoja"
        '
        'ItemQuitarColorPestanaHojaSuelta
        '
        Me.ItemQuitarColorPestanaHojaSuelta.Name = "ItemQuitarColorPestanaHojaSuelta"
        Me.ItemQuitarColorPestanaHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemQuitarColorPestanaHojaSuelta.Text = "Quitar color de pestaña de hoja"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(256, 6)
        '
        'ItemOcultarHojaSuelta
        '
        Me.ItemOcultarHojaSuelta.Name = "ItemOcultarHojaSuelta"
        Me.ItemOcultarHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemOcultarHojaSuelta.Text = "Ocultar hoja"
        '
        'ItemHacerVisibleHojaSuelta
        '
        Me.ItemHacerVisibleHojaSuelta.Name = "ItemHacerVisibleHojaSuelta"
        Me.ItemHacerVisibleHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemHacerVisibleHojaSuelta.Text = "Hacer visible"
        '
        'ItemEliminarHojaSuelta
        '
        Me.ItemEliminarHojaSuelta.Name = "ItemEliminarHojaSuelta"
        Me.ItemEliminarHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemEliminarHojaSuelta.Text = "Eliminar hoja del Libro"
        '
        'ItemImprimirHojaSuelta
        '
        Me.ItemImprimirHojaSuelta.Name = "ItemImprimirHojaSuelta"
        Me.ItemImprimirHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemImprimirHojaSuelta.Text = "Imprimir hoja..."
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(256, 6)
        '
        'ItemCompartirPorCorreoHojaSuelta
        '
        Me.ItemCompartirPorCorreoHojaSuelta.Name = "ItemCompartirPorCorreoHojaSuelta"
        Me.ItemCompartirPorCorreoHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemCompartirPorCorreoHojaSuelta.Text = "Compartir hoja por correo"
        '
        'ItemExportarHojaSuelta
        '
        Me.ItemExportarHojaSuelta.Name = "ItemExportarHojaSuelta"
        Me.ItemExportarHojaSuelta.Size = New System.Drawing.Size(259, 22)
        Me.ItemExportarHojaSuelta.Text = "Exportar como libro de Excel..."
        '
        'MenuRaiz
        '
        Me.MenuRaiz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemCrearNuevaHoja, Me.ItemPegarEnRaiz, Me.ItemImportarEnRaiz, Me.ItemCrearGrupoRaiz, Me.ToolStripSeparator8, Me.ItemEliminarTodasLasCarpetas, Me.ItemEliminarTodasLasDescripociones, Me.ToolStripSeparator15, Me.ItemQuitarColorATodosLosGrupos, Me.ItemQuitarColorPestanaHojas, Me.ToolStripSeparator17, Me.ItemExpandirTodo, Me.ItemContraerTodo, Me.ToolStripSeparator18, Me.ItemHacerVisiblesHojasOcultas, Me.ItemMostrarGruposOcultos, Me.ToolStripSeparator13, Me.ItemOpcionesRaiz})
        Me.MenuRaiz.Name = "menuRaiz"
        Me.MenuRaiz.Size = New System.Drawing.Size(287, 320)
        '
        'ItemCrearNuevaHoja
        '
        Me.ItemCrearNuevaHoja.Name = "ItemCrearNuevaHoja"
        Me.ItemCrearNuevaHoja.Size = New System.Drawing.Size(286, 22)
        Me.ItemCrearNuevaHoja.Text = "Crear nueva hoja"
        '
        'ItemPegarEnRaiz
        '
        Me.ItemPegarEnRaiz.Name = "ItemPegarEnRaiz"
        Me.ItemPegarEnRaiz.Size = New System.Drawing.Size(286, 22)
        Me.ItemPegarEnRaiz.Text = "Pegar hoja copiada"
        '
        'ItemImportarEnRaiz
        '
        Me.ItemImportarEnRaiz.Name = "ItemImportarEnRaiz"
        Me.ItemImportarEnRaiz.Size = New System.Drawing.Size(286, 22)
        Me.ItemImportarEnRaiz.Text = "Importar hojas desde libro existente..."
        '
        'ItemCrearGrupoRaiz
        '
        Me.ItemCrearGrupoRaiz.Name = "ItemCrearGrupoRaiz"
        Me.ItemCrearGrupoRaiz.Size = New System.Drawing.Size(286, 22)
        Me.ItemCrearGrupoRaiz.Text = "Crear nuevo grupo de hojas"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(283, 6)
        '
        'ItemEliminarTodasLasCarpetas
        '
        Me.ItemEliminarTodasLasCarpetas.Name = "ItemEliminarTodasLasCarpetas"
        Me.ItemEliminarTodasLasCarpetas.Size = New System.Drawing.Size(286, 22)
        Me.ItemEliminarTodasLasCarpetas.Text = "Eliminar todos los grupos"
        '
        'ItemEliminarTodasLasDescripociones
        '
        Me.ItemEliminarTodasLasDescripociones.Name = "ItemEliminarTodasLasDescripociones"
        Me.ItemEliminarTodasLasDescripociones.Size = New System.Drawing.Size(286, 22)
        Me.ItemEliminarTodasLasDescripociones.Text = "Eliminar todas las descripciones"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(283, 6)
        '
        'ItemQuitarColorATodosLosGrupos
        '
        Me.ItemQuitarColorATodosLosGrupos.Name = "ItemQuitarColorATodosLosGrupos"
        Me.ItemQuitarColorATodosLosGrupos.Size = New System.Drawing.Size(286, 22)
        Me.ItemQuitarColorATodosLosGrupos.Text = "Quitar color a todos los grupos"
        '
        'ItemQuitarColorPestanaHojas
        '
        Me.ItemQuitarColorPestanaHojas.Name = "ItemQuitarColorPestanaHojas"
        Me.ItemQuitarColorPestanaHojas.Size = New System.Drawing.Size(286, 22)
        Me.ItemQuitarColorPestanaHojas.Text = "Quitar color de pestaña a todas las hojas"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(283, 6)
        '
        'ItemExpandirTodo
        '
        Me.ItemExpandirTodo.Name = "ItemExpandirTodo"
        Me.ItemExpandirTodo.Size = New System.Drawing.Size(286, 22)
        Me.ItemExpandirTodo.Text = "Expandir todo"
        '
        'ItemContraerTodo
        '
        Me.ItemContraerTodo.Name = "ItemContraerTodo"
        Me.ItemContraerTodo.Size = New System.Drawing.Size(286, 22)
        Me.ItemContraerTodo.Text = "Contraer todo"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(283, 6)
        '
        'ItemHacerVisiblesHojasOcultas
        '
        Me.ItemHacerVisiblesHojasOcultas.Name = "ItemHacerVisiblesHojasOcultas"
        Me.ItemHacerVisiblesHojasOcultas.Size = New System.Drawing.Size(286, 22)
        Me.ItemHacerVisiblesHojasOcultas.Text = "Convertir en visible hojas ocultas..."
        '
        'ItemMostrarGruposOcultos
        '
        Me.ItemMostrarGruposOcultos.Name = "ItemMostrarGruposOcultos"
        Me.ItemMostrarGruposOcultos.Size = New System.Drawing.Size(286, 22)
        Me.ItemMostrarGruposOcultos.Text = "Mostrar grupos ocultos..."
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(283, 6)
        '
        'ItemOpcionesRaiz
        '
        Me.ItemOpcionesRaiz.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemBarraPestanasExcel, Me.ToolStripSeparator14, Me.ItemResaltadoDelTextoDeGruposRaiz, Me.ItemResaltadoDelTextoDeGruposRaizSep, Me.ItemHojasOcultas})
        Me.ItemOpcionesRaiz.Name = "ItemOpcionesRaiz"
        Me.ItemOpcionesRaiz.Size = New System.Drawing.Size(286, 22)
        Me.ItemOpcionesRaiz.Text = "Preferencias"
        '
        'ItemBarraPestanasExcel
        '
        Me.ItemBarraPestanasExcel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemMostrarBarraPestanas, Me.ItemOcultarBarraPestanas})
        Me.ItemBarraPestanasExcel.Name = "ItemBarraPestanasExcel"
        Me.ItemBarraPestanasExcel.Size = New System.Drawing.Size(326, 22)
        Me.ItemBarraPestanasExcel.Text = "Visibilidad de la barra de pestañas de Excel"
        '
        'ItemMostrarBarraPestanas
        '
        Me.ItemMostrarBarraPestanas.Name = "ItemMostrarBarraPestanas"
        Me.ItemMostrarBarraPestanas.Size = New System.Drawing.Size(222, 22)
        Me.ItemMostrarBarraPestanas.Text = "Mostrar la barra de pestañas"
        '
        'ItemOcultarBarraPestanas
        '
        Me.ItemOcultarBarraPestanas.Name = "ItemOcultarBarraPestanas"
        Me.ItemOcultarBarraPestanas.Size = New System.Drawing.Size(222, 22)
        Me.ItemOcultarBarraPestanas.Text = "Ocultar la barra de pestañas"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(323, 6)
        '
        'ItemResaltadoDelTextoDeGruposRaiz
        '
        Me.ItemResaltadoDelTextoDeGruposRaiz.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemSinResalte, Me.ItemColorNombresHojas, Me.ItemLíneaInferiorNombres, Me.ItemColorYLineaInferiorNombres})
        Me.ItemResaltadoDelTextoDeGruposRaiz.Name = "ItemResaltadoDelTextoDeGruposRaiz"
        Me.ItemResaltadoDelTextoDeGruposRaiz.Size = New System.Drawing.Size(326, 22)
        Me.ItemResaltadoDelTextoDeGruposRaiz.Text = "Resaltado de color de hoja en nombres de hojas"
        '
        'ItemSinResalte
        '
        Me.ItemSinResalte.Name = "ItemSinResalte"
        Me.ItemSinResalte.Size = New System.Drawing.Size(265, 22)
        Me.ItemSinResalte.Text = "Sin resalte en los nombres"
        '
        'ItemColorNombresHojas
        '
        Me.ItemColorNombresHojas.Name = "ItemColorNombresHojas"
        Me.ItemColorNombresHojas.Size = New System.Drawing.Size(265, 22)
        Me.ItemColorNombresHojas.Text = "Color de hojas en los nombres"
        '
        'ItemLíneaInferiorNombres
        '
        Me.ItemLíneaInferiorNombres.Name = "ItemLíneaInferiorNombres"
        Me.ItemLíneaInferiorNombres.Size = New System.Drawing.Size(265, 22)
        Me.ItemLíneaInferiorNombres.Text = "Línea inferior en los nombres"
        '
        'ItemColorYLineaInferiorNombres
        '
        Me.ItemColorYLineaInferiorNombres.Name = "ItemColorYLineaInferiorNombres"
        Me.ItemColorYLineaInferiorNombres.Size = New System.Drawing.Size(265, 22)
        Me.ItemColorYLineaInferiorNombres.Text = "Color y línea inferior en los nombres"
        '
        'ItemResaltadoDelTextoDeGruposRaizSep
        '
        Me.ItemResaltadoDelTextoDeGruposRaizSep.Name = "ItemResaltadoDelTextoDeGruposRaizSep"
        Me.ItemResaltadoDelTextoDeGruposRaizSep.Size = New System.Drawing.Size(323, 6)
        '
        'ItemHojasOcultas
        '
        Me.ItemHojasOcultas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemMostrarHojasEnArbol, Me.ItemNoMostrarHojasEnArbol})
        Me.ItemHojasOcultas.Name = "ItemHojasOcultas"
        Me.ItemHojasOcultas.Size = New System.Drawing.Size(326, 22)
        Me.ItemHojasOcultas.Text = "Visibilidad de hojas ocultas en en panel"
        '
        'ItemMostrarHojasEnArbol
        '
        Me.ItemMostrarHojasEnArbol.Name = "ItemMostrarHojasEnArbol"
        Me.ItemMostrarHojasEnArbol.Size = New System.Drawing.Size(194, 22)
        Me.ItemMostrarHojasEnArbol.Text = "Mostrar en el panel"
        '
        'ItemNoMostrarHojasEnArbol
        '
        Me.ItemNoMostrarHojasEnArbol.Name = "ItemNoMostrarHojasEnArbol"
        Me.ItemNoMostrarHojasEnArbol.Size = New System.Drawing.Size(194, 22)
        Me.ItemNoMostrarHojasEnArbol.Text = "No mostrar en el panel"
        '
        'MiPanelControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "MiPanelControl"
        Me.Size = New System.Drawing.Size(390, 709)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.MenuCarpetas.ResumeLayout(False)
        Me.MenuHojas.ResumeLayout(False)
        Me.MenuHojasSueltas.ResumeLayout(False)
        Me.MenuRaiz.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

Partial Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TreeView1 As FlickerFreeTreeView
    Friend WithEvents BtnCrearGrupo As Button
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Panel1 As Panel
    Friend WithEvents MenuCarpetas As ContextMenuStrip
    Friend WithEvents ItemRenombrar As ToolStripMenuItem
    Friend WithEvents ItemEliminarGrupo As ToolStripMenuItem
    Friend WithEvents MenuHojas As ContextMenuStrip
    Friend WithEvents ItemSacarDeCarpeta As ToolStripMenuItem
    Friend WithEvents MenuHojasSueltas As ContextMenuStrip
    Friend WithEvents ItemAsignarHojaAGrupo As ToolStripMenuItem
    Friend WithEvents ItemRenombrarHoja As ToolStripMenuItem
    Friend WithEvents ItemRenombrarHojaSuelta As ToolStripMenuItem
    Friend WithEvents ItemEliminarHoja As ToolStripMenuItem
    Friend WithEvents ItemEliminarHojaSuelta As ToolStripMenuItem
    Friend WithEvents ItemDuplicarHoja As ToolStripMenuItem
    Friend WithEvents ItemDuplicarHojaSuelta As ToolStripMenuItem
    Friend WithEvents ItemEstablecerColor As ToolStripMenuItem
    Friend WithEvents ItemQuitarColor As ToolStripMenuItem
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents ItemEditarDescripcion As ToolStripMenuItem
    Friend WithEvents lblDescripcion As Label
    Friend WithEvents MenuRaiz As ContextMenuStrip
    Friend WithEvents ItemCrearGrupoRaiz As ToolStripMenuItem
    Friend WithEvents ItemEliminarTodasLasCarpetas As ToolStripMenuItem
    Friend WithEvents BtnActivar As Button
    Friend WithEvents BtnAcercaDe As Button
    Friend WithEvents BtnAyuda As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents BtnTransferirLic As Button
    Friend WithEvents ItemQuitarDescripcion As ToolStripMenuItem
    Friend WithEvents ItemEliminarTodasLasDescripociones As ToolStripMenuItem
    Friend WithEvents ItemQuitarColorATodosLosGrupos As ToolStripMenuItem
    Friend WithEvents ItemExportarGrupo As ToolStripMenuItem
    Friend WithEvents ItemExportarHoja As ToolStripMenuItem
    Friend WithEvents ItemExportarHojaSuelta As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
End Class

Partial Class MiPanelControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents BtnIniciarPrueba As Button
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents ItemEstablecerColorPestanaHoja As ToolStripMenuItem
    Friend WithEvents ItemEstablecerColorPestanaHojaSuelta As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents ItemQuitarColorPestanaHoja As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents ItemQuitarColorPestanaHojaSuelta As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents ItemImprimirHoja As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
    Friend WithEvents ItemImprimirHojaSuelta As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As ToolStripSeparator
    Friend WithEvents ItemOpcionesRaiz As ToolStripMenuItem
    Friend WithEvents ItemResaltadoDelTextoDeGruposRaiz As ToolStripMenuItem
    Friend WithEvents ItemResaltadoDelTextoDeGruposRaizSep As ToolStripSeparator
    Friend WithEvents ItemSinResalte As ToolStripMenuItem
    Friend WithEvents ItemColorNombresHojas As ToolStripMenuItem
    Friend WithEvents ItemLíneaInferiorNombres As ToolStripMenuItem
    Friend WithEvents ItemColorYLineaInferiorNombres As ToolStripMenuItem
    Friend WithEvents ItemOcultarHoja As ToolStripMenuItem
    Friend WithEvents ItemOcultarHojaSuelta As ToolStripMenuItem
    Friend WithEvents ItemHacerVisiblesHojasOcultas As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator14 As ToolStripSeparator
    Friend WithEvents ItemHacerVisibleHojaSuelta As ToolStripMenuItem
    Friend WithEvents ItemHacerVisibleHoja As ToolStripMenuItem
    Friend WithEvents ItemQuitarColorPestanaHojas As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As ToolStripSeparator
    Friend WithEvents ItemCrearNuevaHoja As ToolStripMenuItem
    Friend WithEvents ItemCrearNuevaHojaAqui As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As ToolStripSeparator
    Friend WithEvents ItemExpandirTodo As ToolStripMenuItem
    Friend WithEvents ItemContraerTodo As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As ToolStripSeparator
    Friend WithEvents ItemHojasOcultas As ToolStripMenuItem
    Friend WithEvents ItemMostrarHojasEnArbol As ToolStripMenuItem
    Friend WithEvents ItemNoMostrarHojasEnArbol As ToolStripMenuItem
    Friend WithEvents ItemBarraPestanasExcel As ToolStripMenuItem
    Friend WithEvents ItemMostrarBarraPestanas As ToolStripMenuItem
    Friend WithEvents ItemOcultarBarraPestanas As ToolStripMenuItem
    Friend WithEvents BtnCrearHoja As Button
    Friend WithEvents ItemOcultarGrupo As ToolStripMenuItem
    Friend WithEvents ItemMostrarGruposOcultos As ToolStripMenuItem

End Class

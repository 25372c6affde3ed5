' Mitad de diseñador de ThisAddIn: la clase base del complemento, la aplicación Excel que entrega el
' anfitrión, la colección de paneles y el panel creado en último lugar.
Partial Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Friend WithEvents Application As Microsoft.Office.Interop.Excel.Application
    Friend UltimoPanelCreado As Microsoft.Office.Tools.CustomTaskPane

End Class

''' <summary>
''' Acceso global al complemento y a sus cintas, que el anfitrión rellena al cargar el complemento.
''' </summary>
Partial Public NotInheritable Class Globals
    Private Sub New()
    End Sub

    Public Shared Property ThisAddIn As ThisAddIn
    Public Shared Property Ribbons As New RibbonCollection

    Public NotInheritable Class RibbonCollection
        Public Property MiRibbon As MiRibbon
    End Class
End Class

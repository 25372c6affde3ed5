' Stand-in for the VSTO runtime (Microsoft.Office.Tools): the add-in base class, the custom task
' panes and the ribbon types the add-in uses.
Namespace Microsoft.Office.Tools
    Public Class AddInBase
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler
    End Class
    Public Class CustomTaskPane
    End Class
    Public Class CustomTaskPaneCollection
    End Class
End Namespace
Namespace Microsoft.Office.Tools.Ribbon
    Public Class RibbonBase
    End Class
    Public Class RibbonToggleButton
        Public Property Label As String
        Public Property Checked As Boolean
        Public Event Click(sender As Object, e As RibbonControlEventArgs)
    End Class
    Public Class RibbonControlEventArgs
    End Class
End Namespace
Namespace Microsoft.VisualStudio.Tools.Applications.Runtime
End Namespace

' Stand-in for Office core (Microsoft.Office.Core): CommandBars with its OnUpdate event and the
' task pane dock positions.
Namespace Microsoft.Office.Core
    Public Class CommandBars
        Public Event OnUpdate()
    End Class
    Public Enum MsoCTPDockPosition
        msoCTPDockPositionLeft = 0
        msoCTPDockPositionTop = 1
        msoCTPDockPositionRight = 2
        msoCTPDockPositionBottom = 3
        msoCTPDockPositionFloating = 4
    End Enum
End Namespace

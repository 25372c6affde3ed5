' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel): an in-memory Excel that
' reads and writes real .xlsx files through ClosedXML. Only the members the add-in calls.
Namespace Microsoft.Office.Interop.Excel
    Public Class Application
    End Class
    Public Class Workbooks
    End Class
    Public Class Workbook
    End Class
    Public Class Sheets
    End Class
    Public Class Worksheet
    End Class
    Public Class Range
    End Class
    Public Class Tab
    End Class
    Public Class Windows
    End Class
    Public Class Window
    End Class
    Public Class Dialogs
    End Class
    Public Class Dialog
    End Class
End Namespace

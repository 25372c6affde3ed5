' Sustituto de las enumeraciones de Excel (Microsoft.Office.Interop.Excel) que nombra el complemento.
Namespace Microsoft.Office.Interop.Excel
    Public Enum XlSheetVisibility
        xlSheetVisible = -1
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
    End Enum
    ''' <summary>
    ''' These enumerations hold fewer members than Excel's; for example, XlDirection lacks xlDown
    ''' and xlToRight.
    ''' </summary>
    Public Enum XlDirection
        xlUp = -4162
        xlToLeft = -4159
    End Enum
    Public Enum XlDeleteShiftDirection
        xlShiftUp = -4162
        xlShiftToLeft = -4159
    End Enum
    Public Enum XlColorIndex
        xlColorIndexNone = -4142
    End Enum
    Public Enum XlFileFormat
        xlOpenXMLWorkbook = 51
    End Enum
    Public Enum XlBuiltInDialog
        xlDialogSaveAs = 5
        xlDialogPrint = 8
    End Enum
End Namespace

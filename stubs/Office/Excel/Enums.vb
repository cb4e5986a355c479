' Stand-in for the host's types (Microsoft.Office.Interop.Excel): the enumerations and constants the add-in uses, with the PIA's values.
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlCellType
        xlCellTypeLastCell = 11
    End Enum

    Public Enum XlDirection
        xlDown = -4121
        xlToLeft = -4159
        xlToRight = -4161
        xlUp = -4162
    End Enum

    Public Enum XlInsertShiftDirection
        xlShiftDown = -4121
        xlShiftToRight = -4161
    End Enum

    Public Enum XlDeleteShiftDirection
        xlShiftToLeft = -4159
        xlShiftUp = -4162
    End Enum

    ''' <summary>
    ''' Only the members listed are defined; values Excel has elsewhere in these enumerations have
    ''' no name here.
    ''' </summary>
    Public Enum Constants
        xlAutomatic = -4105
        xlBottom = -4107
        xlCenter = -4108
        xlGeneral = 1
        xlLeft = -4131
        xlNone = -4142
        xlRight = -4152
        xlTop = -4160
    End Enum

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignGeneral = 1
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDash = -4115
        xlDot = -4118
        xlDouble = -4119
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
        xlMedium = -4138
        xlThick = 4
    End Enum

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Enum XlPaperSize
        xlPaperA3 = 8
        xlPaperA4 = 9
    End Enum

    Public Enum XlFileFormat
        xlWorkbookNormal = -4143
        xlOpenXMLWorkbook = 51
        xlExcel8 = 56
    End Enum

    Public Enum XlBuiltInDialog
        xlDialogPrint = 8
        xlDialogPrinterSetup = 9
        xlDialogPrintPreview = 222
    End Enum

End Namespace

Namespace MSOffice.Excel

    ''' <summary>
    ''' Values mirror the integer codes Excel itself uses, because the wrappers pass them through
    ''' late-bound calls unchanged and cast Excel's replies back; xlChart and xlWorksheet share
    ''' their codes with xlWBATChart and xlWBATWorksheet.
    ''' </summary>
    Public Enum XlSheetType
        xlChart = -4109
        xlDialogSheet = -4116
        xlExcel4IntlMacroSheet = 4
        xlExcel4MacroSheet = 3
        xlWorksheet = -4167
    End Enum

    ''' <summary>
    ''' Worksheet.Visible reads and writes these members; xlSheetVisible is -1, the integer form of
    ''' VB True.
    ''' </summary>
    Public Enum XlSheetVisibility
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
        xlSheetVisible = -1
    End Enum

    Public Enum XlBackground
        xlBackgroundAutomatic = -4105
        xlBackgroundOpaque = 3
        xlBackgroundTransparent = 2
    End Enum

    Public Enum XlThemeColor
        xlThemeColorDark1 = 1
        xlThemeColorLight1 = 2
        xlThemeColorDark2 = 3
        xlThemeColorLight2 = 4
        xlThemeColorAccent1 = 5
        xlThemeColorAccent2 = 6
        xlThemeColorAccent3 = 7
        xlThemeColorAccent4 = 8
        xlThemeColorAccent5 = 9
        xlThemeColorAccent6 = 10
        xlThemeColorHyperlink = 11
        xlThemeColorFollowedHyperlink = 12
    End Enum

    Public Enum XlThemeFont
        xlThemeFontNone = 0
        xlThemeFontMajor = 1
        xlThemeFontMinor = 2
    End Enum

    Public Enum XlUnderlineStyle
        xlUnderlineStyleDouble = -4119
        xlUnderlineStyleDoubleAccounting = 5
        xlUnderlineStyleNone = -4142
        xlUnderlineStyleSingle = 2
        xlUnderlineStyleSingleAccounting = 4
    End Enum

    ''' <summary>
    ''' xlExcel8 is the default fileFormat of the long Worksheet.SaveAs overload; the one-argument
    ''' overload passes no format and leaves the choice to Excel.
    ''' </summary>
    Public Enum XlFileFormat
        xlExcel8 = 56
        xlOpenXMLWorkbook = 51
        xlOpenXMLWorkbookMacroEnabled = 52
    End Enum

    Public Enum XlRangeValueDataType
        xlRangeValueDefault = 10
        xlRangeValueXMLSpreadsheet = 11
        xlRangeValueMSPersistXML = 12
    End Enum

    ''' <summary>
    ''' Range.Insert in ExcelTests pairs xlShiftDown with xlFormatFromLeftOrAbove, moving A1's text
    ''' down to A2.
    ''' </summary>
    Public Enum XlInsertShiftDirection
        xlShiftDown = -4121
        xlShiftToRight = -4161
    End Enum

    Public Enum XlInsertFormatOrigin
        xlFormatFromLeftOrAbove = 0
        xlFormatFromRightOrBelow = 1
    End Enum

    Public Enum XlWBATemplate
        xlWBATChart = -4109
        xlWBATExcel4IntlMacroSheet = 4
        xlWBATExcel4MacroSheet = 3
        xlWBATWorksheet = -4167
    End Enum

    Public Enum XlPlatform
        xlMacintosh = 1
        xlMSDOS = 3
        xlWindows = 2
    End Enum

    Public Enum XlCorruptLoad
        xlNormalLoad = 0
        xlRepairFile = 1
        xlExtractData = 2
    End Enum

End Namespace

' Stand-in for Excel's interop enumerations: the members the parts use, with Excel's values.
Namespace Global.Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlAbove = 0
        xlBoth = 1
        xlSolid = 1
        xlGray16 = 17
        xlAutomatic = -4105
        xlBottom = -4107
        xlCenter = -4108
        xlNone = -4142
        xlContext = -5002
    End Enum

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    ''' <summary>
    ''' Unlike Excel's enumeration, this XlLineStyle has no xlDash, xlDot or xlDouble, so the Range
    ''' code uses -4115, -4118 and -4119 bare.
    ''' </summary>
    Public Enum XlLineStyle
        xlContinuous = 1
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
        xlThick = 4
        xlMedium = -4138
    End Enum

    Public Enum XlUnderlineStyle
        xlUnderlineStyleSingle = 2
        xlUnderlineStyleNone = -4142
    End Enum

    Public Enum XlConsolidationFunction
        xlSum = -4157
    End Enum

    Public Enum XlDirection
        xlDown = -4121
        xlToLeft = -4159
        xlToRight = -4161
        xlUp = -4162
    End Enum

    Public Enum XlPasteType
        xlPasteFormats = -4122
    End Enum

    Public Enum XlCellType
        xlCellTypeFormulas = -4123
    End Enum

End Namespace

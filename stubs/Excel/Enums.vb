' Stand-in for Microsoft Excel: the enumerations that the exports name, with Excel's values.
Public Enum XlWindowView
    xlNormalView = 1
    xlPageBreakPreview = 2
End Enum

Public Enum XlVAlign
    xlVAlignBottom = -4107
    xlVAlignCenter = -4108
End Enum

Public Enum XlHAlign
    xlHAlignCenter = -4108
    xlHAlignLeft = -4131
End Enum

Public Enum XlLineStyle
    xlContinuous = 1
End Enum

Public Enum XlBorderWeight
    xlThin = 2
    xlMedium = -4138
End Enum

Public Enum XlBordersIndex
    xlInsideVertical = 11
    xlInsideHorizontal = 12
End Enum

Public Enum XlFormatConditionType
    xlExpression = 2
End Enum

Public Enum XlFormatConditionOperator
    xlEqual = 3
End Enum

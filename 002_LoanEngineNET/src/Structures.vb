Option Explicit On
''' <summary>
''' How OpenTable opens a recordset and where it leaves the cursor.
''' </summary>
Public Module Structures
    Public Enum CursorType
        NonIndexed = 0
        Indexed = 1
    End Enum

    Public Enum CursorPosition
        NoRecord = 0
        FirstRecord = 1
        LastRecord = 2
    End Enum
End Module

''' <summary>
''' Column types for GetField and PutField, as the VariantType codes they switch on.
''' </summary>
Friend Enum FieldType
    [cInt] = VariantType.Short
    [cLng] = VariantType.Integer
    [cStr] = VariantType.String
    cCur = VariantType.Decimal
End Enum

Friend Enum FieldTypes
    ft_Enum = VariantType.Short
    ft_Long = VariantType.Integer
    ft_Double = VariantType.Double
    ft_Date = VariantType.Date
    ft_Text = VariantType.String
End Enum

Friend Module ModuleConstants
    Public Enum FieldTypeEnum
        SQLTINYINT = VariantType.Short
        SQLINT = VariantType.Integer
        SQLDATE = VariantType.Date
        SQLCHAR = VariantType.String
        SQLCASH = VariantType.Decimal
    End Enum
End Module

Public Enum enumForceUpper
    No = 0
    Yes = 1
End Enum

Public Enum enumGUIDWithBraces
    No = 0
    Yes = 1
End Enum

' Plain stand-in for part of the Infragistics.Win.UltraWinGrid library, which can't be had:
' the enumerations of namespace Infragistics.Win.UltraWinGrid that the program uses.
' Each has a Default member, the "not set" value; the other values are the ones the callers name.

Namespace Infragistics.Win.UltraWinGrid

    Public Enum AutoFitStyle
        [Default]
        ResizeAllColumns
    End Enum

    Public Enum AllowAddNew
        [Default]
        No
    End Enum

    Public Enum AllowColMoving
        [Default]
        NotAllowed
    End Enum

    Public Enum AllowColSwapping
        [Default]
        NotAllowed
    End Enum

    Public Enum AllowRowSummaries
        [Default]
        [False]
    End Enum

    Public Enum MergedCellStyle
        [Default]
        OnlyWhenSorted
    End Enum

    Public Enum SelectType
        [Default]
        None
    End Enum

    Public Enum SummaryDisplayAreas
        [Default]
        None
    End Enum

    Public Enum SupportDataErrorInfo
        [Default]
        RowsOnly
    End Enum

    Public Enum RowConnectorStyle
        [Default]
        None
    End Enum

    Public Enum SortIndicator
        [Default]
        Ascending
    End Enum

End Namespace

' Stands in for the enumerations of the VSFlexGrid 7 ActiveX type library (VSFlex7U): only the
' members the report kit names, with the library's values.
Namespace VSFlex7U

    ' What AutoSize fits: column widths or row heights.
    Public Enum AutoSizeSettings
        flexAutoSizeColWidth = 0
        flexAutoSizeRowHeight = 1
    End Enum

    ' Cell alignment: 0-2 left, 3-5 centre, 6-8 right, 9-11 general (numbers right, text left);
    ' within each group top, centre, bottom.
    Public Enum AlignmentSettings
        flexAlignLeftTop = 0
    End Enum

    ' Cell properties reached through Cell(setting, row, col).
    Public Enum CellPropertySettings
        flexcpPicture = 3
        flexcpPictureAlignment = 4
        flexcpForeColor = 7
        flexcpFontUnderline = 15
    End Enum

    Public Enum DataTypeSettings
        flexDTDate = 7
    End Enum

    Public Enum SortSettings
        flexSortNone = 0
        flexSortGenericAscending = 1
        flexSortGenericDescending = 2
        flexSortNumericAscending = 3
        flexSortNumericDescending = 4
        flexSortStringNoCaseAscending = 5
        flexSortStringNoCaseDescending = 6
        flexSortUseColSort = 10
    End Enum

    Public Enum MergeSettings
        flexMergeRestrictRows = 2
        flexMergeRestrictAll = 4
    End Enum

    ' Picture place in a cell: 0-2 left, 3-5 centre, 6-8 right; within each group top, centre,
    ' bottom.
    Public Enum PictureAlignmentSettings
        flexPicAlignRightTop = 6
    End Enum

End Namespace

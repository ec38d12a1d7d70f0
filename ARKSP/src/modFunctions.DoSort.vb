' Sorts a grid by a chosen column, using per-column codes held in ColData. It clears every header
' picture and sets each column's ColSort from those codes. It then rewrites the codes of the
' columns to the right, marks the chosen header with an ascending or descending image, selects a
' column range and runs the sort.
Partial Module modFunctions
    Public Sub DoSort(ByVal Grd As Object, ByVal CurrCol As Integer)
        ' Any failing statement jumps to the handler, which logs it with the numbered label from
        ' Erl and resumes at the next statement.
        On Error GoTo Err
        Dim k As Integer
        Dim Strings(1) As String
        Dim Arr As Object

        Strings(0) = "asc"
        Strings(1) = "desc"

1:
        Arr = Grd
2:
        For k = 0 To Grd.Cols - 1
3:
            ' Clearing every header picture leaves only the current column's image, which is set
            ' after the loop.
            Grd.Cell(VSFlex7U.CellPropertySettings.flexcpPicture, 0, k) = Nothing
4:
            If k < CurrCol Then
5:
                ' Left of the sort column, only merged columns keep a sort, taken from their
                ' stored code.
                If Not Grd.MergeCol(k) Then
6:
                    Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortNone
7:
                Else
                    ' Codes pair by type: 1/2 case-insensitive string, 3/4 numeric, 5/6 generic,
                    ' with odd ascending and even descending.
                    Select Case Grd.ColData(k)
                        Case 1
9:
                            Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortStringNoCaseAscending
                        Case 2
                            Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortStringNoCaseDescending
                        Case 3
13:
                            Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortNumericAscending
                        Case 4
15:
                            Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortNumericDescending
                        Case 5
                            Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortGenericAscending
                        Case 6
                            Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortGenericDescending
                    End Select
17:
                End If
18:
            ElseIf k > CurrCol Then
19:
                Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortNone
                ' Right-hand columns take the sort column's direction but keep their own type. For
                ' example, sort column code 4 with column code 1 gives a string descending sort.
                Select Case Grd.ColData(CurrCol)
                    Case 1, 3, 5
                        If Grd.ColData(k) = 1 Or Grd.ColData(k) = 2 Then
                            Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortStringNoCaseAscending
                        Else
                            If Grd.ColData(k) = 3 Or Grd.ColData(k) = 4 Then
                                Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortNumericAscending
                            Else
                                Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortGenericAscending
                            End If
                        End If
22:
                    Case 2, 4, 6
                        If Grd.ColData(k) = 1 Or Grd.ColData(k) = 2 Then
                            Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortStringNoCaseDescending
                        Else
                            If Grd.ColData(k) = 3 Or Grd.ColData(k) = 4 Then
                                Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortNumericDescending
                            Else
                                Grd.ColSort(k) = VSFlex7U.SortSettings.flexSortGenericDescending
                            End If
                        End If
                End Select
                ' A sort-column code of 1 or 3 writes the even code of the pair and any other code
                ' writes the odd one. For example, 3 turns a column's 1 into 2.
                Select Case Grd.ColData(k)
                    Case 1, 2
26:
                        Grd.ColData(k) = IIf(Grd.ColData(CurrCol) = 1 Or Grd.ColData(CurrCol) = 3, 2, 1)
27:
                    Case 3, 4
28:
                        Grd.ColData(k) = IIf(Grd.ColData(CurrCol) = 1 Or Grd.ColData(CurrCol) = 3, 4, 3)
                    Case 5, 6
                        Grd.ColData(k) = IIf(Grd.ColData(CurrCol) = 1 Or Grd.ColData(CurrCol) = 3, 6, 5)
                End Select
            End If
        Next k
29:
        ' Folds the code to 1 for ascending or 2 for descending to pick the header image. Any code
        ' other than 1, 3 or 5 gets the descending image.
        k = Grd.ColData(CurrCol)
30:
        If k = 3 Or k = 5 Then k = 1
31:
        If k = 4 Or k = 6 Then k = 2
32:
        Grd.Cell(VSFlex7U.CellPropertySettings.flexcpPicture, 0, CurrCol) = Microsoft.VisualBasic.Compatibility.VB6.ImageToIPicture(IIf(k = 1, MDIform.ImgAsc.Image, MDIform.ImgDesc.Image))
33:
        ' Col at the last column and ColSel at the sort column set the range that
        ' flexSortUseColSort sorts, each column by its own ColSort.
        Grd.Col = Grd.Cols - 1
        If LCase(Grd.TextMatrix(0, 0)) = "portal name" And LCase(Grd.textmatrix(0, CurrCol)) = "portal url" Then
            Grd.ColSel = CurrCol
        ElseIf LCase(Grd.TextMatrix(0, 0)) = "web title" And LCase(Grd.textmatrix(0, CurrCol)) = "web url" Then
            Grd.ColSel = CurrCol
        Else
37:
            Grd.ColSel = CurrCol
        End If
38:
        Grd.Sort = VSFlex7U.SortSettings.flexSortUseColSort
        Arr = Nothing
        Exit Sub
Err:
        GObjGlobal.Log_Error(Name, "DoSort", Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

End Module

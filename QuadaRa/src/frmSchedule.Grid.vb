' Helpers for the schedule form's grid. FillGrid runs a query on a connection from MObjGlobal and
' binds the result to vsFlexgrd. InitSort then reads the first header cell to set column 0's sort
' mode, and DoSort applies the sort. FillGrid then sizes the columns and unbinds the grid.
' GetPartsOfCondition splits one filter condition into its pieces and turns some display words
' into comparable values. Errors are sent to MObjGlobal.Log_Error.
Option Strict Off
Option Explicit On

Imports VSFlex7U.DataTypeSettings
Imports VSFlex7U.SortSettings

Imports System.Data.SqlClient
Imports System.Data
Imports VB = Microsoft.VisualBasic
Partial Public Class frmSchedule
	Inherits System.Windows.Forms.Form
#Region "Calling This Form Dynamically"
#Region "Grid Functions"
	
	''' <summary>
	''' Resets the grid to a single header row with no columns and clears its contents before a new
	''' fill.
	''' </summary>
	Private Sub InitGrid()
		On Error GoTo ErrHandler
2:		vsFlexgrd.Rows = 1
4:		vsFlexgrd.Cols = 0
5:		vsFlexgrd.Clear()
		
		Exit Sub
		
ErrHandler: 
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
		
	End Sub
	
	Private Sub FillGrid(ByVal AStrQuery As String)
		On Error GoTo ErrHandler
		Dim LAdoConn As Object
		
		' An empty query returns at once and leaves the grid as it was.
		If AStrQuery = "" Then
			Exit Sub
		End If
		
2:		LAdoConn = MObjGlobal.OpenConnection(LStrDataFile)
		
		If Not (LAdoConn Is Nothing) Then
			' The grid must stay bound while InitSort runs, because InitSort reads the header cell
			' that the binding fills.
			vsFlexgrd.DataSource = LAdoConn.Execute(AStrQuery)
			InitSort(vsFlexgrd)
13:			LAdoConn.Close()
15:			LAdoConn = Nothing
			' AutoSize fits every column, from 0 to Cols - 1, to the text it now holds.
			vsFlexgrd.AutoSize(0, vsFlexgrd.Cols - 1)
			vsFlexgrd.DataSource = Nothing
			System.GC.Collect()
			
		End If
		
		Exit Sub
		
ErrHandler: 
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrQuery)
		' Resume Next logs the failure with the query text, then carries on with the statement
		' after the one that failed, so the later steps are still tried.
		Resume Next
	End Sub
	
	
	''' <summary>
	''' Each column first gets an even share of the width: (Width - 25) times twips per pixel,
	''' divided by Cols. For example, a width of 825, 15 twips per pixel and 4 columns give (800 *
	''' 15) / 4 = 3000. AutoSize then refits the columns to their contents. With zero columns the
	''' loop does not run.
	''' </summary>
	Private Sub SetColumnWidths(ByRef AFlxGrid As AxVSFlex7U.AxVSFlexGrid)
		On Error GoTo ErrHandler
		
1:      For LIntCounter As Integer = 0 To AFlxGrid.Cols - 1
2:          AFlxGrid.set_ColWidth(LIntCounter, CType(((AFlxGrid.Width - 25) * Compatibility.VB6.TwipsPerPixelX()) / AFlxGrid.Cols, Integer))
        Next
		
3:		AFlxGrid.AutoSize(0, AFlxGrid.Cols - 1)
		
		Exit Sub
		
ErrHandler: 
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
	End Sub
	
	
	Public Sub DoSort(ByVal Grd As Object, ByVal CurrCol As Integer)
		On Error GoTo ErrHandler
		Dim ColSort() As String = {"asc", "desc"}
		Dim LIntColType As Integer
		
1:		With Grd
			
			' ColData holds paired codes, and a sort toggles within the pair: 1 becomes 2, 2
			' becomes 1, 3 becomes 4 and 4 becomes 3. For the 5/6 pair, the IIf test yields 5 for
			' both.
			Select Case .get_ColData(CurrCol)
				Case 1, 2
26:					.set_ColData(LIntColType, IIf(.get_ColData(CurrCol) = 1 Or .get_ColData(CurrCol) = 3, 2, 1))
27:				Case 3, 4
28:					.set_ColData(LIntColType, IIf(.get_ColData(CurrCol) = 1 Or .get_ColData(CurrCol) = 3, 4, 3))
				Case 5, 6
					.set_ColData(LIntColType, IIf(.get_ColData(CurrCol) = 1 Or .get_ColData(CurrCol) = 3, 6, 5))
			End Select
			
29:			LIntColType = .get_ColData(CurrCol)
			
30:			If LIntColType = 3 Or LIntColType = 5 Then
				LIntColType = 1
			End If
			
31:			If LIntColType = 4 Or LIntColType = 6 Then
				LIntColType = 2
			End If
			
33:			.Col = .Cols - 1
37:			.ColSel = CurrCol
38:			.Sort = flexSortUseColSort
			
		End With
		
		Exit Sub
		
ErrHandler: 
        ' Errors here are logged under fixed module and method names, not under this form's name.
        MObjGlobal.Log_Error("modFunctions", "DoSort", Err.Erl, Err.Number, Err.Description, "")
		Resume Next
		
	End Sub
	
	Public Sub InitSort(ByVal Grd As AxVSFlex7U.AxVSFlexGrid)
		
		' The lowercased header text of cell (0,0) decides the mode. Count and size headers get
		' code 3 with a generic sort. Name-like headers get code 1 with a case-insensitive string
		' sort. Date headers get code 5, the date data type and a generic sort. Any other header
		' falls back to code 1.
		Select Case VB.LCase(Grd.get_TextMatrix(0, 0))
			
			Case "number of users", "sub webs", "site groups", "alerts", "maximum alerts", "port number", "security validation time-out (mins)", "current number of sites", "site level warning", "maximum number of sites", "limit response size (kb)", "datasource time-out (secs)", "disk used (in mb)", "disk quota (in mb)", "disk warning (in mb)", "quota (in mb)", "web size (in mb)", "number of lists", "number of alerts", "number of users", "number of site groups", "number of folders", "number of items", "list size (in mb)", "list size (mb)", "% space used in site quota", "number of columns", "size (in mb)", "version", "not used (in days)", "count", "maximum number of Sites", "size (in kb)", "total hits", "recent day hits", "recent month hits", "page hits", "latest version", "number of versions", "version id"
				Grd.set_ColData(0, 3)
				Grd.set_ColSort(0, flexSortGenericAscending)
				
			Case "display name", "e-mail", "description", "members"
				Grd.set_ColData(0, 1)
				Grd.set_ColSort(0, flexSortStringNoCaseAscending)
				
			Case "last modified date", "last deleted date", "last compilation", "last rule update", "recent day", "created on", "created date", "last modified", "modified on", "modified date"
				Grd.set_ColData(0, 5)
				Grd.set_ColDataType(0, flexDTDate)
				Grd.set_ColSort(0, flexSortGenericAscending)
				
			Case Else
				Grd.set_ColData(0, 1)
				Grd.set_ColSort(0, flexSortStringNoCaseAscending)
				
		End Select
		
		' Sorting is skipped only when the report key and tab name join to exactly this string.
		If MStrReportKey & "." & MStrTabName <> "frmSso.Single Sign-on Server Settings" Then
			Call DoSort(Grd, 0)
		End If
		
	End Sub
	
	
	Private Sub Lbl_Tab_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lbl_Tab.TextChanged
		' Refresh repaints the form at once, so the changed label text shows without waiting for
		' the message loop.
		Me.Refresh()
	End Sub
	
	Private Sub Lbl_Report_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lbl_Report.TextChanged
		Me.Refresh()
	End Sub
	
	Private Sub Lbl_Status_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lbl_Status.TextChanged
		Me.Refresh()
	End Sub
	
	Private Sub frmSchedule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The grid is sized to the primary screen's full bounds when the form loads.
		vsFlexgrd.Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
		vsFlexgrd.Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
	End Sub
	
    ''' <summary>
    ''' Example: "AND ([Maximum Alerts] &gt;= 'Unlimited')" gives "AND", then "(", then field
    ''' "Maximum Alerts", operator "&gt;=", value "Unlimited" and close bracket ")". The value runs
    ''' from the first quote after the field to the last quote, so any quotes inside it are kept.
    ''' </summary>
    Private Sub GetPartsOfCondition(ByVal AStrCondition As String, ByRef AStrANDPart As String, ByRef AStrOpenBracket As String, ByRef AStrFieldName As String, ByRef AStrOperator As String, ByRef AStrValue As String, ByRef AStrCloseBracket As String)
        On Error GoTo ErrHandler
        Dim LIntIndex As Integer
        Dim LIntIndex1 As Integer

        'In the initial condition find the first occurance of "'" and last occurance of "'"

2:      If AStrCondition.StartsWith("AND") Then
3:          AStrANDPart = "AND"
4:          AStrCondition = Mid(AStrCondition, 5)
5:      ElseIf AStrCondition.StartsWith("OR") Then
6:          AStrANDPart = "OR"
7:          AStrCondition = Mid(AStrCondition, 5)
8:      Else
9:          AStrANDPart = ""
        End If

10:     If AStrCondition.StartsWith("(") Then
11:         LIntIndex1 = InStr(AStrCondition, "[")
12:         AStrOpenBracket = Mid(AStrCondition, 1, LIntIndex1 - 1)
13:         AStrCondition = Mid(AStrCondition, LIntIndex1)
14:     Else
15:         AStrOpenBracket = ""
16:     End If

17:     LIntIndex = InStr(AStrCondition, "]")
18:     AStrFieldName = Mid(AStrCondition, 2, LIntIndex - 2)

19:     AStrCondition = Mid(AStrCondition, LIntIndex + 1)
20:     LIntIndex = InStr(AStrCondition, "'")
21:     AStrOperator = Trim(Mid(AStrCondition, 1, LIntIndex - 1))

22:     AStrCondition = Mid(AStrCondition, LIntIndex + 1)
23:     LIntIndex = InStrRev(AStrCondition, "'")
24:     AStrValue = Mid(AStrCondition, 1, LIntIndex - 1)
25:     AStrCloseBracket = Trim(Mid(AStrCondition, LIntIndex + 1))

        ' Display words such as "Not compiled" or "Unlimited" are swapped for a date or number
        ' that sorts in line with real values. With Option Strict Off, that value is stored back
        ' into the String as its text.
        Select Case AStrFieldName
            Case "Last Compilation", "Last Rule Update"
                If AStrValue = "Not applicable" Then
                    AStrValue = System.DateTime.MinValue.AddSeconds(1)
                ElseIf AStrValue = "Not compiled" Then
                    AStrValue = System.DateTime.MinValue
                End If
            Case "% Space Used in Site Quota"
                If AStrValue = "NA" Then
                    AStrValue = -1
                End If
            Case "Maximum Alerts"
                If AStrValue = "Unlimited" Then
                    AStrValue = 2000000001
                End If
            Case "Security Validation Time-out (mins)"
                If AStrValue = "Never expires" Then
                    AStrValue = 50001
                End If
        End Select
        Exit Sub

ErrHandler:
        ' A malformed condition, such as one with no "]" or no quote, makes Mid get a negative
        ' length and raise an error. The error is logged and the sub ends, so any outputs not yet
        ' set keep the values they had.
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub
#End Region
#End Region
End Class

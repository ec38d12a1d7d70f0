Option Strict Off
Option Explicit On
Imports System.Security.Cryptography
Imports System.Guid
Imports ARKSP.clsDBConnection
Imports ARKSPExporter.clslogger
Imports System.IO
Imports System.Drawing
Imports JalreNo.clsGlobal
Module modVariables
    Public Const GCStrAppName As String = "ARKSP"

    Public Const GCStr_AppVersion As String = "4.5"
    Public Const GCStrFullProductName As String = "Admin Report Kit for SharePoint (ARKSP) v4.5"
    Public Const GCStrProductLongName As String = "Admin Report Kit for SharePoint"

    Public Const CONTACT As String = "Email: support@reportkit.example  Web: www.reportkit.example"
    Public GStrCustomerName As String
    Public GStrLicenseDesc As String
    Public GStrLicenseDisplayName As String

    Public GStrEvalMsg As String
    Public GVSSEvalType As FENNODEXEvalType
    Public GVSSEvalPeriod As Integer
    Public Const GCStrCopyRight As String = "Copyright © 2004-2009 Northwind Labs. All rights reserved."
    ''' <summary>
    ''' Held as text, not a number; numeric comparisons rely on implicit conversion under Option
    ''' Strict Off.
    ''' </summary>
    Public Const MaxEvalRecords As String = "10"
    Public GINthDay As Integer
    Public GITotalDay As Integer
    Public GblnIsEvalPeriodExpired As Boolean

    Public GStrDBName As String    'Declare database and log path/file
    Public GStrFilterDBName As String
    Public GStrLogDir As String
    Public GStrLogPath As String
    Public GStrAppDir As String
    Public GBlnIsWSS As Boolean
    Public ImgAsc, ImgDesc As Image

    Public GStrReportCategory As String
    Public GStrReportType As String

    ''' <summary>
    ''' A Structure, so assigning GObjInputInfo to a local copies it; changes to that copy do not
    ''' reach the shared value.
    ''' </summary>
    Public Structure InputInfo
        Dim SrcReportName As String
        Dim ReportName As String
        Dim TabName As String
        Dim Input As String
        Dim ListType As String
        Dim blnIsVirtualServer As Boolean
        Dim blnIsSite As Boolean
        Dim blnIsList As Boolean
        Dim blnIsLibrary As Boolean
        Dim blnExcludeArea As Boolean
        Dim BlnIsCustom As Boolean
    End Structure

    ''' <summary>
    ''' FENNODEXEvalExpired is 0, the default value of the enum, so GVSSEvalType reads as expired until a
    ''' licence check assigns it.
    ''' </summary>
    Public Enum FENNODEXEvalType As Integer
        FENNODEXEvalExpired = 0
        FENNODEXEvalTypeEval = 1
        FENNODEXEvalTypeFull = 2
        FENNODEXEvalTypeFullFeature = 3
        FENNODEXEvalTypeCorporate = 4
    End Enum

    Public GObjInputInfo As InputInfo
    Public GStrUrl As String
    Public GStrTreeViewNode As String = ""
    Public Objfrm
    Public MDIform As frmMain
    Public GBlnNoPermission As Boolean

    Public GStrRows As String = ""
    ' Added for sorting. To maintain the list count.

    Public GObjGlobal As JalreNo.clsGlobal
    Public BlnGiven As Boolean
    Public GBlnIsTaskCancelClick As Boolean
    ''' <summary>
    ''' Created once when the module loads, so all callers share this single instance.
    ''' </summary>
    Public GTaskInfo As New ScheduleInfo()



#Region "Added for Task"

    Public GStrTaskName As String


#End Region

    ''' <summary>
    ''' Each constant is a set of single characters to reject; the doubled quote in each literal
    ''' stands for one double-quote character.
    ''' </summary>
    Public Const GstrInvalidChars As String = "/\|<>*?:""" ' for Log name
    Public Const GstrInvalidFileNameCharsInDocLib As String = "~#%&{}/\|<>.*?:""" 'Invalid Char for MOSS Document Libaraies
    Public Const GStrInvalidTaskNameChars = "/\|<>&*?:.""" 'Invalid Task Char
    Public Const GStrInvalidCharsForMDBFormat = "/\|<>*?:;""" 'Invalid char for MDB format 

    ' Tree images of the task wizard's report tree: 16 not picked, 17 picked.
    Public Enum eImageIndices
        eHidden = 16
        eAppear = 17
    End Enum

End Module

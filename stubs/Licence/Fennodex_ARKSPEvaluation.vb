' Stands in for the licence server component FennodexARKSPLic (ProgID
' "FennodexARKSPLic.Fennodex_ARKSPEvaluation"), a COM server this machine does not have.
' It issues no licences: registration is always refused and the product runs as an
' unregistered evaluation of TotalPeriod days, counted from the first run. The first-run date is
' kept in a text file in the application path given by SetAppPath.
Imports System.Globalization
Imports System.IO

Namespace FennodexARKSPLic

    <System.Runtime.InteropServices.ProgId("FennodexARKSPLic.Fennodex_ARKSPEvaluation")>
    Public Class Fennodex_ARKSPEvaluation

        ' Result codes as the callers read them: 1 = evaluation, 0 = refused or expired.
        Private Const EvalCodeExpired As Integer = 0
        Private Const EvalCodeEvaluation As Integer = 1
        Private Const TotalPeriod As Integer = 30
        Private Const DateFormat As String = "yyyy-MM-dd"

        Private MStrAppPath As String = AppDomain.CurrentDomain.BaseDirectory
        Private MStrProduct As String = ""
        Private MStrVersion As String = ""
        Private MBlnRegisterRefused As Boolean

        Public Property ProductLongName As String = ""
        Public Property ProductShortName As String = ""
        Public Property ProductVersion As String = ""

        Public Sub SetAppPath(ByVal AStrPath As String)
            MStrAppPath = AStrPath
        End Sub

        ' The copyright and title would show in the server's registration dialog; there is none here.
        Public Sub SetCopyrightString(ByVal AStrCopyright As String)
        End Sub

        Public Sub SetProductTitle(ByVal AStrTitle As String)
        End Sub

        ''' <summary>
        ''' Checks the evaluation of the product: 1 while within the period, 0 once it has run out.
        ''' </summary>
        Public Function Evaluation(ByVal AStrProduct As String, ByVal AStrVersion As String, ByVal AIntMode As Integer) As Integer
            MStrProduct = AStrProduct
            MStrVersion = AStrVersion
            If IsEvalPeriodExpired() Then Return EvalCodeExpired
            Return EvalCodeEvaluation
        End Function

        ''' <summary>
        ''' There is no licence to register against: the request is refused (0), and the product
        ''' stays an evaluation.
        ''' </summary>
        Public Function RegisterProduct() As Integer
            MBlnRegisterRefused = True
            Return EvalCodeExpired
        End Function

        Public Function GetTotalPeriod() As Integer
            Return TotalPeriod
        End Function

        ''' <summary>
        ''' Day of the evaluation, 1 on the first run's day.
        ''' </summary>
        Public Function GetNthDay() As Integer
            Dim LDtFirst As Date
            If Not ReadFirstRun(LDtFirst) Then Return TotalPeriod + 1
            Return CInt((Date.Today - LDtFirst).TotalDays) + 1
        End Function

        ''' <summary>
        ''' True once the day count is past the period, when the clock is set back before the first
        ''' run, or when the first-run file cannot be read.
        ''' </summary>
        Public Function IsEvalPeriodExpired() As Boolean
            Dim LIntDay As Integer = GetNthDay()
            Return LIntDay < 1 Or LIntDay > TotalPeriod
        End Function

        Public ReadOnly Property LicenseDisplayName As String
            Get
                Return "Evaluation License"
            End Get
        End Property

        Public ReadOnly Property LicenseDescription As String
            Get
                Dim LStrDesc As String = (ProductLongName & " " & ProductVersion).Trim & " is an unregistered " & TotalPeriod & "-day evaluation."
                If MBlnRegisterRefused Then LStrDesc = "Registration was refused: no licence is available for this copy. " & LStrDesc
                Return LStrDesc
            End Get
        End Property

        Public ReadOnly Property CustomerName As String
            Get
                Return ""
            End Get
        End Property

        Private Function EvalFilePath() As String
            Dim LStrProduct As String = IIf(MStrProduct <> "", MStrProduct, ProductShortName)
            Dim LStrVersion As String = IIf(MStrVersion <> "", MStrVersion, ProductVersion)
            Return Path.Combine(MStrAppPath, (LStrProduct & " " & LStrVersion).Trim.Replace(" ", "_") & "_Evaluation.txt")
        End Function

        ''' <summary>
        ''' Reads the first-run date; the first call for a product writes today's date.
        ''' </summary>
        Private Function ReadFirstRun(ByRef ADtFirst As Date) As Boolean
            Dim LStrFile As String = EvalFilePath()
            Try
                If Not File.Exists(LStrFile) Then
                    File.WriteAllText(LStrFile, Date.Today.ToString(DateFormat, CultureInfo.InvariantCulture) & Environment.NewLine)
                End If
                Return Date.TryParseExact(File.ReadAllText(LStrFile).Trim, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, ADtFirst)
            Catch ex As IOException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            End Try
        End Function
    End Class

End Namespace

' Stands in for a trigger of the Windows task scheduler as the job scheduler component
' VSSSCHEDULEMGR hands it out (ScheduledJob.Schedule / EditSchedule): its type (0 daily,
' 1 weekly, 2 monthly on a date, 3 monthly on a day of a week, 4 once, 5 at startup, 6 at logon,
' 7 when idle), its dates, start time, intervals and repetition. It gives the next run time and
' a description; it starts nothing by itself.
Imports System.Globalization
Imports System.Xml

Namespace VSSSCHEDULEMGR

    Public Class JobSchedule

        Private Const StoreDate As String = "yyyy-MM-dd"
        Private Shared ReadOnly MArrWeekNames As String() = {"first", "second", "third", "fourth", "last"}
        ' Day-of-week indexes of SetMonthlyDOWInfo run Monday (0) to Sunday (6).
        Private Shared ReadOnly MArrDowDays As DayOfWeek() = {DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday, DayOfWeek.Saturday, DayOfWeek.Sunday}

        Private ReadOnly MObjJob As ScheduledJob
        Private MIntType As Integer = 0
        Private MDtStartDate As Date = Date.Today
        Private MTsStartTime As TimeSpan = New TimeSpan(Date.Now.Hour, Date.Now.Minute, 0)
        Private MBlnHasEndDate As Boolean
        Private MDtEndDate As Date
        Private MIntDaysInterval As Integer = 1
        Private MIntWeeksInterval As Integer = 1
        Private MStrWeekDays As String = ""
        Private MIntMonthDay As Integer = 1
        Private MStrMonths As String = ""
        Private MIntMonthWeek As Integer = 0
        Private MIntMonthWeekDay As Integer = 0
        Private MIntRepeatInterval As Integer = 0
        Private MIntRepeatDuration As Integer = 0
        Private MIntRepeatFlag As Integer = 0

        Friend Sub New(ByVal AObjJob As ScheduledJob)
            MObjJob = AObjJob
        End Sub

        Public Property ScheduleType As Integer
            Get
                Return MIntType
            End Get
            Set(ByVal value As Integer)
                If value < 0 Or value > 7 Then Throw New ArgumentOutOfRangeException("ScheduleType", "Schedule type " & value & " is not one of 0 to 7.")
                MIntType = value
            End Set
        End Property

        Public Property StartDate As Object
            Get
                Return MDtStartDate
            End Get
            Set(ByVal value As Object)
                MDtStartDate = ToDate(value, "start date")
            End Set
        End Property

        ''' <summary>
        ''' The start time, read as "h:mm AM"; set as "HH:mm" or "h:mm AM".
        ''' </summary>
        Public Property StartTime As Object
            Get
                Return Date.Today.Add(MTsStartTime).ToString("h:mm tt", CultureInfo.InvariantCulture)
            End Get
            Set(ByVal value As Object)
                Dim LDtTime As Date
                If TypeOf value Is Date Then
                    LDtTime = CDate(value)
                ElseIf Not Date.TryParse(CStr(value), CultureInfo.InvariantCulture, DateTimeStyles.NoCurrentDateDefault, LDtTime) Then
                    Throw New ArgumentException("'" & CStr(value) & "' is not a valid start time.")
                End If
                MTsStartTime = New TimeSpan(LDtTime.Hour, LDtTime.Minute, 0)
            End Set
        End Property

        ''' <summary>
        ''' The end date as text, "" for none; set "" to clear it.
        ''' </summary>
        Public Property EndDate As Object
            Get
                If Not MBlnHasEndDate Then Return ""
                Return CStr(MDtEndDate)
            End Get
            Set(ByVal value As Object)
                If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value).Trim = "") Then
                    MBlnHasEndDate = False
                Else
                    MDtEndDate = ToDate(value, "end date")
                    MBlnHasEndDate = True
                End If
            End Set
        End Property

        ' Each Set...Info makes its kind the schedule's type, as the scheduler's trigger does (a copied task sets no type for these).
        Public Sub SetDaysInterval(ByVal AIntDays As Integer)
            If AIntDays < 1 Then Throw New ArgumentOutOfRangeException("AIntDays", "The day interval must be at least 1.")
            MIntDaysInterval = AIntDays
            MIntType = 0
        End Sub

        Public Sub GetDaysInterval(ByRef ADays As Object)
            ADays = MIntDaysInterval
        End Sub

        ''' <summary>
        ''' Every AIntWeeks weeks on the days named in AStrDays, e.g. "MONDAY | WEDNESDAY".
        ''' </summary>
        Public Sub SetWeekInfo(ByVal AIntWeeks As Integer, ByVal AStrDays As String)
            If AIntWeeks < 1 Then Throw New ArgumentOutOfRangeException("AIntWeeks", "The week interval must be at least 1.")
            MIntWeeksInterval = AIntWeeks
            MStrWeekDays = If(AStrDays, "")
            MIntType = 1
        End Sub

        Public Sub GetWeekInfo(ByRef AWeeks As Object, ByRef ADays As Object)
            AWeeks = MIntWeeksInterval
            ADays = MStrWeekDays
        End Sub

        ''' <summary>
        ''' On day AIntDay of the months named in AStrMonths, e.g. "JANUARY | JULY"; "" means every
        ''' month.
        ''' </summary>
        Public Sub SetMonthlyDateInfo(ByVal AIntDay As Integer, ByVal AStrMonths As String)
            If AIntDay < 1 Or AIntDay > 31 Then Throw New ArgumentOutOfRangeException("AIntDay", "The day of the month must be 1 to 31.")
            MIntMonthDay = AIntDay
            MIntType = 2
            MStrMonths = If(AStrMonths, "")
        End Sub

        Public Sub GetMonthlyDateInfo(ByRef ADay As Object, ByRef AMonths As Object)
            ADay = MIntMonthDay
            AMonths = MStrMonths
        End Sub

        ''' <summary>
        ''' On a day of a week of the months: AIntWeek 0 first to 3 fourth, 4 last; AIntDay 0 Monday
        ''' to 6 Sunday.
        ''' </summary>
        Public Sub SetMonthlyDOWInfo(ByVal AIntWeek As Integer, ByVal AIntDay As Integer, ByVal AStrMonths As String)
            If AIntWeek < 0 Or AIntWeek > 4 Then Throw New ArgumentOutOfRangeException("AIntWeek", "The week of the month must be 0 to 4.")
            If AIntDay < 0 Or AIntDay > 6 Then Throw New ArgumentOutOfRangeException("AIntDay", "The day of the week must be 0 to 6.")
            MIntMonthWeek = AIntWeek
            MIntMonthWeekDay = AIntDay
            MIntType = 3
            MStrMonths = If(AStrMonths, "")
        End Sub

        Public Sub GetMonthlyDOWInfo(ByRef AWeek As Object, ByRef ADay As Object, ByRef AMonths As Object)
            AWeek = MIntMonthWeek
            ADay = MIntMonthWeekDay
            AMonths = MStrMonths
        End Sub

        ''' <summary>
        ''' Repeats every AIntInterval minutes for AIntDuration minutes from each start; zeros switch
        ''' repetition off.
        ''' </summary>
        Public Sub SetRepeatTask(ByVal AIntDuration As Integer, ByVal AIntInterval As Integer, ByVal AIntFlag As Integer)
            If AIntDuration < 0 Or AIntInterval < 0 Then Throw New ArgumentOutOfRangeException("AIntInterval", "Repetition times cannot be negative.")
            MIntRepeatDuration = AIntDuration
            MIntRepeatInterval = AIntInterval
            MIntRepeatFlag = AIntFlag
        End Sub

        Public Sub GetRepeatTask(ByRef AInterval As Object, ByRef ADuration As Object, ByRef AFlag As Object)
            AInterval = MIntRepeatInterval
            ADuration = MIntRepeatDuration
            AFlag = MIntRepeatFlag
        End Sub

        Friend Function ToXml(ByVal ADoc As XmlDocument) As XmlElement
            Dim LXSchedule As XmlElement = ADoc.CreateElement("Schedule")
            LXSchedule.SetAttribute("Type", CStr(MIntType))
            LXSchedule.SetAttribute("StartDate", MDtStartDate.ToString(StoreDate, CultureInfo.InvariantCulture))
            LXSchedule.SetAttribute("StartTime", Date.Today.Add(MTsStartTime).ToString("HH:mm", CultureInfo.InvariantCulture))
            LXSchedule.SetAttribute("EndDate", If(MBlnHasEndDate, MDtEndDate.ToString(StoreDate, CultureInfo.InvariantCulture), ""))
            LXSchedule.SetAttribute("DaysInterval", CStr(MIntDaysInterval))
            LXSchedule.SetAttribute("WeeksInterval", CStr(MIntWeeksInterval))
            LXSchedule.SetAttribute("WeekDays", MStrWeekDays)
            LXSchedule.SetAttribute("MonthDay", CStr(MIntMonthDay))
            LXSchedule.SetAttribute("Months", MStrMonths)
            LXSchedule.SetAttribute("MonthWeek", CStr(MIntMonthWeek))
            LXSchedule.SetAttribute("MonthWeekDay", CStr(MIntMonthWeekDay))
            LXSchedule.SetAttribute("RepeatInterval", CStr(MIntRepeatInterval))
            LXSchedule.SetAttribute("RepeatDuration", CStr(MIntRepeatDuration))
            LXSchedule.SetAttribute("RepeatFlag", CStr(MIntRepeatFlag))
            Return LXSchedule
        End Function

        Friend Sub ReadXml(ByVal AXSchedule As XmlElement)
            MIntType = CInt(AXSchedule.GetAttribute("Type"))
            MDtStartDate = Date.ParseExact(AXSchedule.GetAttribute("StartDate"), StoreDate, CultureInfo.InvariantCulture)
            MTsStartTime = TimeSpan.ParseExact(AXSchedule.GetAttribute("StartTime"), "hh\:mm", CultureInfo.InvariantCulture)
            MBlnHasEndDate = (AXSchedule.GetAttribute("EndDate") <> "")
            If MBlnHasEndDate Then MDtEndDate = Date.ParseExact(AXSchedule.GetAttribute("EndDate"), StoreDate, CultureInfo.InvariantCulture)
            MIntDaysInterval = CInt(AXSchedule.GetAttribute("DaysInterval"))
            MIntWeeksInterval = CInt(AXSchedule.GetAttribute("WeeksInterval"))
            MStrWeekDays = AXSchedule.GetAttribute("WeekDays")
            MIntMonthDay = CInt(AXSchedule.GetAttribute("MonthDay"))
            MStrMonths = AXSchedule.GetAttribute("Months")
            MIntMonthWeek = CInt(AXSchedule.GetAttribute("MonthWeek"))
            MIntMonthWeekDay = CInt(AXSchedule.GetAttribute("MonthWeekDay"))
            MIntRepeatInterval = CInt(AXSchedule.GetAttribute("RepeatInterval"))
            MIntRepeatDuration = CInt(AXSchedule.GetAttribute("RepeatDuration"))
            MIntRepeatFlag = CInt(AXSchedule.GetAttribute("RepeatFlag"))
        End Sub

        ''' <summary>
        ''' The first time after ADtAfter that the schedule falls due; False when there is none by
        ''' the clock.
        ''' </summary>
        Friend Function NextRun(ByVal ADtAfter As Date, ByRef ADtNext As Date) As Boolean
            If MIntType >= 5 Then Return False
            ' A repetition window opened the day before can still run today.
            Dim LDtDay As Date = ADtAfter.Date.AddDays(-1)
            If LDtDay < MDtStartDate Then LDtDay = MDtStartDate
            For LIntDay As Integer = 0 To 366 * 5
                Dim LDtDate As Date = LDtDay.AddDays(LIntDay)
                If MBlnHasEndDate AndAlso LDtDate > MDtEndDate Then Return False
                If MIntType = 4 AndAlso LDtDate > MDtStartDate Then Return False
                If RunsOn(LDtDate) Then
                    Dim LDtRun As Date = LDtDate.Add(MTsStartTime)
                    Dim LIntOffset As Integer = 0
                    Do
                        If LDtRun.AddMinutes(LIntOffset) > ADtAfter Then
                            ADtNext = LDtRun.AddMinutes(LIntOffset)
                            Return True
                        End If
                        If MIntRepeatInterval <= 0 Then Exit Do
                        LIntOffset += MIntRepeatInterval
                    Loop While LIntOffset < MIntRepeatDuration
                End If
            Next
            Return False
        End Function

        Private Function RunsOn(ByVal ADtDate As Date) As Boolean
            Select Case MIntType
                Case 0
                    Return CInt((ADtDate - MDtStartDate).TotalDays) Mod MIntDaysInterval = 0
                Case 1
                    Dim LDtWeekStart As Date = MDtStartDate.AddDays(-CInt(MDtStartDate.DayOfWeek))
                    Dim LIntWeek As Integer = CInt((ADtDate - LDtWeekStart).TotalDays) \ 7
                    Return LIntWeek Mod MIntWeeksInterval = 0 AndAlso WeekDays.Contains(ADtDate.DayOfWeek)
                Case 2
                    Return Months.Contains(ADtDate.Month) AndAlso ADtDate.Day = MIntMonthDay
                Case 3
                    If Not Months.Contains(ADtDate.Month) OrElse ADtDate.DayOfWeek <> MArrDowDays(MIntMonthWeekDay) Then Return False
                    If MIntMonthWeek = 4 Then Return ADtDate.AddDays(7).Month <> ADtDate.Month
                    Return (ADtDate.Day - 1) \ 7 = MIntMonthWeek
                Case 4
                    Return ADtDate = MDtStartDate
            End Select
            Return False
        End Function

        ''' <summary>
        ''' The days named in the week text; the start date's day when it names none.
        ''' </summary>
        Private Function WeekDays() As List(Of DayOfWeek)
            Dim LColDays As List(Of DayOfWeek) = NamedIndexes(MStrWeekDays, Function(AObjFormat) AObjFormat.DayNames).Cast(Of DayOfWeek).ToList
            If LColDays.Count = 0 Then LColDays.Add(MDtStartDate.DayOfWeek)
            Return LColDays
        End Function

        ''' <summary>
        ''' The months (1 to 12) named in the month text; all twelve when it names none.
        ''' </summary>
        Private Function Months() As List(Of Integer)
            Dim LColMonths As List(Of Integer) = NamedIndexes(MStrMonths, Function(AObjFormat) AObjFormat.MonthNames).Select(Function(AIntMonth) AIntMonth + 1).ToList
            If LColMonths.Count = 0 Then LColMonths.AddRange(Enumerable.Range(1, 12))
            Return LColMonths
        End Function

        ' The indexes, once each, of the "|"-separated names in the current or invariant culture's names.
        Private Shared Function NamedIndexes(ByVal AStrText As String, ByVal AFnNames As Func(Of DateTimeFormatInfo, String())) As List(Of Integer)
            Dim LColIndexes As New List(Of Integer)
            For Each LStrPart As String In AStrText.Split("|"c)
                For Each LObjCulture As CultureInfo In {CultureInfo.CurrentCulture, CultureInfo.InvariantCulture}
                    Dim LIntIndex As Integer = Array.FindIndex(AFnNames(LObjCulture.DateTimeFormat), Function(AStrName) AStrName <> "" AndAlso String.Equals(AStrName, LStrPart.Trim, StringComparison.OrdinalIgnoreCase))
                    If LIntIndex >= 0 AndAlso Not LColIndexes.Contains(LIntIndex) Then LColIndexes.Add(LIntIndex)
                Next
            Next
            Return LColIndexes
        End Function

        ''' <summary>
        ''' The schedule in words, e.g. "At 10:00 AM every 2 days, starting 12/15/2026".
        ''' </summary>
        Friend ReadOnly Property Description As String
            Get
                Dim LStrAt As String = "At " & CStr(StartTime)
                Dim LStrText As String
                Select Case MIntType
                    Case 0
                        LStrText = LStrAt & If(MIntDaysInterval = 1, " every day", " every " & MIntDaysInterval & " days")
                    Case 1
                        LStrText = LStrAt & " every " & String.Join(", ", WeekDays.Select(Function(ADay) CultureInfo.InvariantCulture.DateTimeFormat.DayNames(ADay))) &
                                   If(MIntWeeksInterval = 1, " of every week", " of every " & MIntWeeksInterval & " weeks")
                    Case 2
                        LStrText = LStrAt & " on day " & MIntMonthDay & " of " & MonthsText()
                    Case 3
                        LStrText = LStrAt & " on the " & MArrWeekNames(MIntMonthWeek) & " " & MArrDowDays(MIntMonthWeekDay).ToString & " of " & MonthsText()
                    Case 4
                        Return LStrAt & " on " & MDtStartDate.ToString("M/d/yyyy", CultureInfo.InvariantCulture)
                    Case 5
                        Return "Run at system startup"
                    Case 6
                        Return "Run at user logon"
                    Case Else
                        Return "Run if idle for " & MObjJob.IdleMinutes & " minute(s)"
                End Select
                If MIntRepeatInterval > 0 And MIntRepeatDuration > 0 Then
                    LStrText &= ", every " & MIntRepeatInterval & " minute(s) for " & MIntRepeatDuration & " minute(s)"
                End If
                LStrText &= ", starting " & MDtStartDate.ToString("M/d/yyyy", CultureInfo.InvariantCulture)
                If MBlnHasEndDate Then LStrText &= ", ending " & MDtEndDate.ToString("M/d/yyyy", CultureInfo.InvariantCulture)
                Return LStrText
            End Get
        End Property

        Private Function MonthsText() As String
            Dim LColMonths As List(Of Integer) = Months()
            If LColMonths.Count = 12 Then Return "every month"
            Return String.Join(", ", LColMonths.Select(Function(AIntMonth) CultureInfo.InvariantCulture.DateTimeFormat.MonthNames(AIntMonth - 1)))
        End Function

        Private Shared Function ToDate(ByVal AValue As Object, ByVal AStrWhat As String) As Date
            If TypeOf AValue Is Date Then Return CDate(AValue).Date
            Dim LDtDate As Date
            If Date.TryParse(CStr(AValue), CultureInfo.CurrentCulture, DateTimeStyles.None, LDtDate) OrElse
               Date.TryParse(CStr(AValue), CultureInfo.InvariantCulture, DateTimeStyles.None, LDtDate) Then Return LDtDate.Date
            Throw New ArgumentException("'" & CStr(AValue) & "' is not a valid " & AStrWhat & ".")
        End Function
    End Class

End Namespace

' Stands in for the Visual Basic 6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6):
' the control arrays the upgraded forms hold and the Support module members the code calls.
Imports System.Collections.Generic
Imports System.ComponentModel

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>
    ''' A VB6 control array: keeps its controls by index (SetIndex) for the designer's form.
    ''' </summary>
    Public MustInherit Class BaseControlArray
        Inherits Component
        Implements ISupportInitialize

        Protected ReadOnly Items As New SortedDictionary(Of Short, Control)

        Public Sub New(ByVal Container As IContainer)
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

        Protected Sub SetItem(ByVal o As Control, ByVal Index As Short)
            Items(Index) = o
        End Sub

        Protected Function GetItem(ByVal Index As Short) As Control
            Dim c As Control = Nothing
            If Not Items.TryGetValue(Index, c) Then Throw New IndexOutOfRangeException("Control array element " & Index & " doesn't exist")
            Return c
        End Function

        Public ReadOnly Property Count() As Short
            Get
                Return CShort(Items.Count)
            End Get
        End Property

        ' The highest index in the array; -1 when it is empty.
        Public Function UBound() As Short
            Dim top As Short = -1
            For Each k As Short In Items.Keys
                If k > top Then top = k
            Next
            Return top
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A control array of one kind of control.</summary>
    Public MustInherit Class ControlArray(Of T As Control)
        Inherits BaseControlArray

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Sub SetIndex(ByVal o As T, ByVal Index As Short)
            SetItem(o, Index)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return DirectCast(GetItem(Index), T)
            End Get
        End Property
    End Class

    Public Class GroupBoxArray
        Inherits ControlArray(Of GroupBox)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class CheckBoxArray
        Inherits ControlArray(Of CheckBox)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Module Support

        ' Screen twips in one pixel across (1440 twips to the inch).
        Public Function TwipsPerPixelX() As Single
            Try
                Using g As Graphics = Graphics.FromImage(New Bitmap(1, 1))
                    If g.DpiX > 0 Then Return CSng(1440 / g.DpiX)
                End Using
            Catch
            End Try
            Return 15
        End Function

        ' The ActiveX picture object is this platform's image itself.
        Public Function ImageToIPicture(ByVal img As Image) As Object
            Return img
        End Function

        ''' <summary>
        ''' Formats by the VB6 rules. Date format codes differ from .NET: letters are not case
        ''' sensitive, h and hh give the 24-hour clock unless AM/PM is in the format, m or mm right
        ''' after an hour or before seconds are minutes (n and nn always are), and y alone is the
        ''' day of the year. Other values go to Microsoft.VisualBasic.Format.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Expression Is Nothing OrElse TypeOf Expression Is DBNull Then Return ""
            If TypeOf Expression Is Date AndAlso Style <> "" AndAlso Not IsNamedFormat(Style) Then
                Return FormatDate(CDate(Expression), Style)
            End If
            Return Strings.Format(Expression, Style)
        End Function

        Private Function IsNamedFormat(ByVal s As String) As Boolean
            Select Case LCase(s)
                Case "general date", "long date", "medium date", "short date", "long time", "medium time", "short time", _
                     "general number", "currency", "fixed", "standard", "percent", "scientific", "yes/no", "true/false", "on/off"
                    Return True
            End Select
            Return False
        End Function

        Private Function FormatDate(ByVal d As Date, ByVal style As String) As String
            Dim lower As String = LCase(style)
            Dim twelveHour As Boolean = lower.Contains("am/pm") OrElse lower.Contains("a/p") OrElse lower.Contains("ampm")
            Dim ci As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
            Dim sb As New Text.StringBuilder
            Dim i As Integer = 0
            Dim lastWasHour As Boolean = False
            While i < style.Length
                Dim ch As Char = style(i)
                Dim lc As Char = Char.ToLowerInvariant(ch)
                Dim run As Integer = 1
                While i + run < style.Length AndAlso Char.ToLowerInvariant(style(i + run)) = lc AndAlso "dmyhns".IndexOf(lc) >= 0
                    run += 1
                End While
                Select Case lc
                    Case "d"c
                        sb.Append(NumberOrName(run, d.Day, ci.DateTimeFormat.GetAbbreviatedDayName(d.DayOfWeek), ci.DateTimeFormat.GetDayName(d.DayOfWeek)))
                        lastWasHour = False
                    Case "m"c
                        Dim isMinute As Boolean = run <= 2 AndAlso (lastWasHour OrElse NextIsSecond(style, i + run))
                        If isMinute Then
                            sb.Append(Digits(run, d.Minute))
                        Else
                            sb.Append(NumberOrName(run, d.Month, ci.DateTimeFormat.GetAbbreviatedMonthName(d.Month), ci.DateTimeFormat.GetMonthName(d.Month)))
                        End If
                        lastWasHour = False
                    Case "n"c
                        sb.Append(Digits(run, d.Minute))
                        lastWasHour = False
                    Case "y"c
                        Select Case run
                            Case 1 : sb.Append(d.DayOfYear)
                            Case 2 : sb.Append((d.Year Mod 100).ToString("00"))
                            Case Else : sb.Append(d.Year.ToString("0000"))
                        End Select
                        lastWasHour = False
                    Case "h"c
                        Dim h As Integer = d.Hour
                        If twelveHour Then
                            h = h Mod 12
                            If h = 0 Then h = 12
                        End If
                        sb.Append(Digits(run, h))
                        lastWasHour = True
                    Case "s"c
                        sb.Append(Digits(run, d.Second))
                        lastWasHour = False
                    Case "a"c
                        If String.Compare(style, i, "am/pm", 0, 5, True) = 0 Then
                            Dim t As String = If(d.Hour < 12, "AM", "PM")
                            sb.Append(If(style(i) = "a"c, t.ToLowerInvariant(), t))
                            run = 5
                        ElseIf String.Compare(style, i, "a/p", 0, 3, True) = 0 Then
                            Dim t As String = If(d.Hour < 12, "A", "P")
                            sb.Append(If(style(i) = "a"c, t.ToLowerInvariant(), t))
                            run = 3
                        Else
                            sb.Append(ch)
                        End If
                    Case "/"c
                        sb.Append(ci.DateTimeFormat.DateSeparator)
                    Case ":"c
                        sb.Append(ci.DateTimeFormat.TimeSeparator)
                    Case "\"c
                        If i + 1 < style.Length Then sb.Append(style(i + 1))
                        run = 2
                    Case """"c
                        Dim close As Integer = style.IndexOf(""""c, i + 1)
                        If close < 0 Then close = style.Length
                        sb.Append(style, i + 1, close - i - 1)
                        run = close - i + 1
                    Case Else
                        sb.Append(ch)
                End Select
                i += run
            End While
            Return sb.ToString()
        End Function

        ' One code letter gives the number as it is, two give it with two digits.
        Private Function Digits(ByVal run As Integer, ByVal v As Integer) As String
            Return If(run = 1, v.ToString(), v.ToString("00"))
        End Function

        ' d/dd/ddd/dddd and m/mm/mmm/mmmm: the number, then the abbreviated and the full name.
        Private Function NumberOrName(ByVal run As Integer, ByVal v As Integer, ByVal abbreviated As String, ByVal full As String) As String
            Select Case run
                Case 1, 2 : Return Digits(run, v)
                Case 3 : Return abbreviated
                Case Else : Return full
            End Select
        End Function

        ' Whether the next date code after position p (skipping separators) is seconds.
        Private Function NextIsSecond(ByVal style As String, ByVal p As Integer) As Boolean
            While p < style.Length AndAlso "dmyhnsa""\".IndexOf(Char.ToLowerInvariant(style(p))) < 0
                p += 1
            End While
            Return p < style.Length AndAlso Char.ToLowerInvariant(style(p)) = "s"c
        End Function

    End Module

End Namespace

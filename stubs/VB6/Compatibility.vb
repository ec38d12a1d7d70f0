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
            Return If(Items.Count = 0, -1S, Items.Keys.Last())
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
        ''' Formats a date by the VB6 rules for the codes the callers write ("hh:mm", "MM/dd/yyyy",
        ''' "yyyyMMddHHmmss"): letters are not case sensitive, so h and hh give the 24-hour clock, and
        ''' m or mm right after an hour or before seconds are minutes, else the month; d is the day,
        ''' yyyy the year, s the seconds, / and : the culture's separators.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Dim d As Date = CDate(Expression)
            Dim dtf As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            Dim sb As New Text.StringBuilder
            Dim i As Integer = 0
            Dim lastWasHour As Boolean = False
            While i < Style.Length
                Dim lc As Char = Char.ToLowerInvariant(Style(i))
                Dim run As Integer = 1
                While i + run < Style.Length AndAlso Char.ToLowerInvariant(Style(i + run)) = lc AndAlso "dmyhs".IndexOf(lc) >= 0
                    run += 1
                End While
                Select Case lc
                    Case "d"c : sb.Append(Digits(run, d.Day))
                    Case "m"c : sb.Append(Digits(run, If(lastWasHour OrElse NextIsSecond(Style, i + run), d.Minute, d.Month)))
                    Case "y"c : sb.Append(d.Year.ToString("0000"))
                    Case "h"c : sb.Append(Digits(run, d.Hour))
                    Case "s"c : sb.Append(Digits(run, d.Second))
                    Case "/"c : sb.Append(dtf.DateSeparator)
                    Case ":"c : sb.Append(dtf.TimeSeparator)
                    Case Else : sb.Append(Style(i))
                End Select
                If "dmys".IndexOf(lc) >= 0 Then lastWasHour = False
                If lc = "h"c Then lastWasHour = True
                i += run
            End While
            Return sb.ToString()
        End Function

        ' One code letter gives the number as it is, two give it with two digits.
        Private Function Digits(ByVal run As Integer, ByVal v As Integer) As String
            Return If(run = 1, v.ToString(), v.ToString("00"))
        End Function

        ' Whether the next date code after position p (skipping separators) is seconds.
        Private Function NextIsSecond(ByVal style As String, ByVal p As Integer) As Boolean
            While p < style.Length AndAlso "dmyhs".IndexOf(Char.ToLowerInvariant(style(p))) < 0
                p += 1
            End While
            Return p < style.Length AndAlso Char.ToLowerInvariant(style(p)) = "s"c
        End Function

    End Module

End Namespace

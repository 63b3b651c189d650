' Stand-in for the common framework's date manager (gobj日付管理): the closing-day month and the
' fiscal half year that hold a date.
Public Class cls日付管理
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer
    Public mintEnd２半日付 As Integer

    ''' <summary>mintStart月日付 / mintEnd月日付: the closing-day month holding mintStartDate / mintEndDate.</summary>
    Public Function Fnc日付範囲取得() As Boolean
        mintStart月日付 = fnc日付(fnc締日付(fnc締め月(fnc日付変換(mintStartDate)).AddMonths(-1)).AddDays(1))
        mintEnd月日付 = fnc日付(fnc締日付(fnc締め月(fnc日付変換(mintEndDate))))
        Return True
    End Function

    ''' <summary>mintEnd２半日付: the last closing day of the fiscal half year holding mintEndDate.</summary>
    Public Function Fnc年月範囲取得() As Boolean
        Dim dte月 As Date = fnc締め月(fnc日付変換(mintEndDate))
        Dim int経過 As Integer = (dte月.Month - mint期首 + 12) Mod 12
        mintEnd２半日付 = fnc日付(fnc締日付(dte月.AddMonths(5 - int経過 Mod 6)))
        Return True
    End Function

    ''' <summary>The first day of the closing month that holds the date.</summary>
    Private Function fnc締め月(ByVal dte As Date) As Date
        Dim dte月 As New Date(dte.Year, dte.Month, 1)
        If dte > fnc締日付(dte月) Then Return dte月.AddMonths(1)
        Return dte月
    End Function

    ''' <summary>The closing day of a month: its last day when 締日 is 0 or past it.</summary>
    Private Function fnc締日付(ByVal dte月 As Date) As Date
        Dim dte末 As Date = New Date(dte月.Year, dte月.Month, 1).AddMonths(1).AddDays(-1)
        If mint締日 <= 0 OrElse mint締日 >= dte末.Day Then Return dte末
        Return New Date(dte月.Year, dte月.Month, mint締日)
    End Function

    Private Function fnc日付変換(ByVal intDate As Integer) As Date
        Return New Date(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
    End Function

    Private Function fnc日付(ByVal dte As Date) As Integer
        Return dte.Year * 10000 + dte.Month * 100 + dte.Day
    End Function
End Class

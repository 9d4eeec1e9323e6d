''' <summary>
''' Sorts strings in natural order. Each string is cut into alternating runs of digits and
''' non-digits, and runs at the same position are compared in turn: digit runs by numeric value and
''' other runs with String.CompareTo, so "file2" sorts before "file10". The first unequal run
''' decides the result, and if one string runs out first, the shorter one sorts first.
''' </summary>
Public Class AlphanumComparator
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim s1 As String = CStr(x)
        ' Nothing or an empty string sorts before any non-empty string.
        If s1 = Nothing Then
            Return If(CStr(y) = Nothing, 0, -1)
        End If
        Dim s2 As String = CStr(y)
        If s2 = Nothing Then
            Return 1
        End If

        Dim len1 As Integer = s1.Length
        Dim len2 As Integer = s2.Length
        Dim marker1 As Integer = 0
        Dim marker2 As Integer = 0

        Do While marker1 < len1 And marker2 < len2
            Dim ch1 As Char = s1.Chars(marker1)
            Dim ch2 As Char = s2.Chars(marker2)
            ' Each run buffer is sized one larger than its whole string, so any run fits; unused
            ' slots stay as the null char.
            Dim space1(len1) As Char
            Dim loc1 As Integer = 0
            Dim space2(len2) As Char
            Dim loc2 As Integer = 0
            Do
                space1(loc1) = ch1
                loc1 += 1
                marker1 += 1
                If marker1 >= len1 Then
                    Exit Do
                End If
                ch1 = s1.Chars(marker1)
            Loop While Char.IsDigit(ch1) = Char.IsDigit(space1(0))
            Do
                space2(loc2) = ch2
                loc2 += 1
                marker2 += 1
                If marker2 >= len2 Then
                    Exit Do
                End If
                ch2 = s2.Chars(marker2)
            Loop While Char.IsDigit(ch2) = Char.IsDigit(space2(0))
            Dim str1 As New String(space1)
            Dim str2 As New String(space2)
            Dim result As Integer
            If Char.IsDigit(space1(0)) And Char.IsDigit(space2(0)) Then
                ' Digit runs compare by value: leading zeros are dropped, the longer
                ' run is larger, and runs of equal length compare digit by digit.
                Dim znum1 As String = str1.Substring(0, loc1).TrimStart("0"c)
                ' Because of the trimming, "007" and "7" tie here; if nothing else differs, the
                ' length difference at the end then puts "7" first.
                Dim znum2 As String = str2.Substring(0, loc2).TrimStart("0"c)
                result = znum1.Length.CompareTo(znum2.Length)
                If result = 0 Then
                    result = String.CompareOrdinal(znum1, znum2)
                End If
            Else
                result = str1.CompareTo(str2)
            End If
            If result <> 0 Then
                Return result
            End If

        Loop
        ' Reached when one string's runs are used up and all compared runs were equal: "a1"
        ' against "a1b" gives 2 - 3 = -1.
        Return len1 - len2
    End Function

End Class

Public Class Form1

End Class

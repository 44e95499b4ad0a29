' Tests for RegexWrapper, each returning True on a pass. They cover IsMatch against an anchored
' digit pattern, Matches returning the matched strings, the ignore-case option, and the order in
' which options and the expression may be set. IgnoreCase1 calls SetIgnoreCase before
' SetExpression. SetOrder1 and SetOrder2 pass only when setting an option after the expression
' throws.
Imports NetFrameworkWrappers

Public Class RegexTest

    Public Function IsMatchTest1() As Boolean
        Dim results As Boolean = True

        Dim x As New RegexWrapper
        ' The anchors require the whole input to be digits, so "1234" is expected to match.
        x.SetExpression("^\d+$")
        Dim result As Boolean = x.IsMatch("1234")

        IsMatchTest1 = (result = results)

    End Function

    Public Function IsMatchTest2() As Boolean
        Dim results As Boolean = False

        Dim x As New RegexWrapper
        x.SetExpression("^\d+$")
        ' "abcd" has no digits, so the expected result is False and the test passes when IsMatch
        ' returns False.
        Dim result As Boolean = x.IsMatch("abcd")

        IsMatchTest2 = (result = results)
    End Function

    Public Function MatchesTest1() As Boolean

        ' New String(2) gives an upper bound of 2, so the array has three elements, one for each
        ' "a" in "abcabcabc".
        Dim x As String() = New String(2) {"a", "a", "a"}

        ' Test a basic regular expression
        Dim w As New RegexWrapper
        w.SetExpression("[a]")
        Dim result As String() = w.Matches("abcabcabc")
        ' Fewer or more matches than expected fails before any element is compared.
        If (result.Length <> x.Length) Then
            Return False
        End If

        Dim equal As Boolean = True
        ' Checks every position without stopping early, and any mismatch leaves equal False.
        For i As Integer = 0 To result.Length - 1
            If (x(i) <> result(i)) Then
                equal = False
            End If
        Next

        Return equal
    End Function

    ' Test the ignore case
    Public Function IgnoreCase1() As Boolean

        ' This test checks whether or not whether the version 2
        ' IgnoreCase option works.

        Dim x As String() = New String(2) {"a", "a", "a"}
        Dim w As New RegexWrapper
        ' Set before the expression, so the pattern [A] is expected to match the three lowercase
        ' a's and return each one as "a".
        w.SetIgnoreCase()
        w.SetExpression("[A]")
        Dim result As String() = w.Matches("abcabcabc")
        If (result.Length <> x.Length) Then
            Return False
        End If

        Dim equal As Boolean = True
        For i As Integer = 0 To result.Length - 1
            If (x(i) <> result(i)) Then
                equal = False
            End If
        Next

        Return equal

    End Function

    Public Function SetOrder1() As Boolean

        Try
            ' Call functions out of order
            Dim w1 As New RegexWrapper
            w1.SetExpression("[A]")
            w1.SetIgnoreCase()
        Catch ex As Exception
            ' Any exception type counts as the expected rejection. If both calls complete without
            ' one, control falls through to return False.
            Return True
        End Try

        Return False
    End Function

    Public Function SetOrder2() As Boolean

        Try
            ' Call functions out of order
            Dim w1 As New RegexWrapper
            w1.SetExpression("[A]")
            w1.SetCompiled()
        Catch ex As Exception
            Return True
        End Try

        Return False
    End Function


End Class

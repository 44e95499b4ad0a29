Option Strict On
Option Explicit On 

Imports System.Text.RegularExpressions

<System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class RegexWrapper
    Dim r As Regex
    Dim pattern As String = ""
    Dim options As RegexOptions = RegexOptions.None
    ''' <summary>
    ''' SetExpression builds r from the options collected so far, so SetIgnoreCase and SetCompiled
    ''' must come before it, and this flag makes them throw afterward. Options only accumulate, and
    ''' a later SetExpression reuses them.
    ''' </summary>
    Dim setExpressionCalled As Boolean = False

    Public Sub SetExpression(ByVal patternString As String)
        pattern = patternString
        r = New Regex(pattern, options)
        setExpressionCalled = True
    End Sub

    Public Sub SetIgnoreCase()
        If setExpressionCalled Then
            Throw New System.ApplicationException("SetIgnoreCase must be called before calling SetExpression")
        Else
            options = options Or RegexOptions.IgnoreCase
        End If
    End Sub

    Public Sub SetCompiled()
        If setExpressionCalled Then
            Throw New System.ApplicationException("SetCompiled must be called before calling SetExpression")
        Else
            options = options Or RegexOptions.Compiled
        End If
    End Sub

    ''' <summary>
    ''' Returns the whole-match text (group 0) of each match in order. No matches gives an empty
    ''' array, because s is dimensioned to -1. Before SetExpression, r is Nothing, so this and
    ''' IsMatch fail.
    ''' </summary>
    Public Function Matches(ByVal input As String) As String()
        Dim m As MatchCollection = r.Matches(input)
        Dim s(m.Count - 1) As String
        Dim i As Integer
        For i = 0 To m.Count - 1
            s(i) = m(i).Groups(0).Value
        Next i
        Return s
    End Function

    Public Function IsMatch(ByVal input As String) As Boolean
        Return r.IsMatch(input)
    End Function
End Class

' Evaluates an arithmetic and logical expression string to a Double, using a hand-written lexer
' and a priority-driven recursive parser. e_eval stores the text, primes the first token with
' e_nxt and calls e_prs at the lowest priority. e_prs then pulls tokens through e_nxt and e_match
' and applies e_function to calls. All routines share e_input, e_tok, e_spelling and e_error, so
' evaluations must not overlap. Errors are reported with MsgBox, and only the first one is shown,
' because every report is skipped once e_error is set.
Option Explicit On

Imports System.Runtime.InteropServices

Module modEvaluationExpression

    ' local
    Dim e_input As String
    ''' <summary>
    ''' Current token kind: "num", "id", a lowercase keyword, the operator text itself, or an empty
    ''' string at end of input.
    ''' </summary>
    Dim e_tok As String
    Dim e_spelling As String
    ''' <summary>
    ''' Holds True (-1) or False (0) as an Integer. Once it is set, later messages are suppressed
    ''' and the binary-operator loop in e_prs stops.
    ''' </summary>
    Dim e_error As Integer

    Public Function e_eval(ByVal s As String, ByRef Value As Double) As Integer
        e_error = False
        e_input = s
        e_nxt()
        Value = e_prs(1)
        ' A token left over means parsing stopped early, as with "2 3", and that is reported as a
        ' syntax error.
        If (Not (e_tok = "")) And (Not e_error) Then
            MsgBox("syntax error, token = '" & e_spelling & "'")
            e_error = True
        End If
        ' Not of the Integer flag gives -1 on success and 0 on failure.
        e_eval = Not e_error
    End Function

    ' *
    ' *  parse
    ' *
    Public Function e_prs(ByVal p As Integer) As Double
        Dim f As String

        ' p is the lowest operator priority this call may consume. Each binary operator below
        ' parses its right side at a higher priority, which makes chains such as 8-3-2 group from
        ' the left and give 3.
        If (e_tok = "num") Then
            e_prs = Val(e_spelling)
            e_nxt()
        ElseIf (e_tok = "-") Then
            e_nxt()
            ' Unary minus takes its operand at priority 11, so only ^ binds tighter: -2^2 gives
            ' -4.
            e_prs = -e_prs(11)
        ElseIf (e_tok = "not") Then
            e_nxt()
            ' The operand is read at priority 6, so comparisons bind inside not: not 1=2 gives Not
            ' 0, which is -1.
            e_prs = Not CLng(e_prs(6))
        ElseIf (e_tok = "(") Then
            e_nxt()
            ' parens reset the priority to lowest
            e_prs = e_prs(1)
            e_match(")")
        ElseIf (e_tok = "id") Then
            f = e_spelling
            e_nxt()
            ' A name must be followed by exactly one parenthesised argument. A bare name fails at
            ' this match.
            e_match("(")
            e_prs = e_prs(1)
            'set the priority back to the start
            e_match(")")
            e_prs = e_function(f, e_prs)
        Else
            If Not e_error Then
                MsgBox("syntax error, token = '" & e_spelling & "'")
                e_error = True
            End If
        End If

        ' binary operator ***********************************************

        Do While Not e_error
            ' Trace of 1+2*3 from p=1: the + branch parses its right side at 8, and that call
            ' reads 2. It takes * because 8<=10, multiplies by 3 and returns 6, and then 1+6 gives
            ' 7.
            If (p <= 11) And (e_tok = "^") Then
                e_nxt()
                e_prs = e_prs ^ e_prs(12)
            ElseIf (p <= 10) And (e_tok = "*") Then
                e_nxt()
                e_prs = e_prs * e_prs(11)
            ElseIf (p <= 10) And (e_tok = "/") Then
                e_nxt()
                e_prs = e_prs / e_prs(11)
            ElseIf (p <= 9) And (e_tok = "\") Then
                e_nxt()
                e_prs = CLng(e_prs) \ CLng(e_prs(10))
            ElseIf (p <= 8) And (e_tok = "mod") Then
                e_nxt()
                e_prs = e_prs Mod e_prs(9)
            ElseIf (p <= 7) And (e_tok = "+") Then
                e_nxt()
                e_prs = e_prs + e_prs(8)
            ElseIf (p <= 7) And (e_tok = "-") Then
                e_nxt()
                e_prs = e_prs - e_prs(8)
            ElseIf (p <= 6) And (e_tok = "=") Then
                e_nxt()
                ' Comparisons store a Boolean in a Double, so true becomes -1 and false becomes 0,
                ' matching the results of the bitwise and, or and xor.
                e_prs = (e_prs = e_prs(7))
            ElseIf (p <= 6) And (e_tok = "<") Then
                e_nxt()
                e_prs = (e_prs < e_prs(7))
            ElseIf (p <= 6) And (e_tok = ">") Then
                e_nxt()
                e_prs = (e_prs > e_prs(7))
            ElseIf (p <= 6) And (e_tok = "<>") Then
                e_nxt()
                e_prs = (e_prs <> e_prs(7))
            ElseIf (p <= 6) And (e_tok = "<=") Then
                e_nxt()
                e_prs = (e_prs <= e_prs(7))
            ElseIf (p <= 6) And (e_tok = ">=") Then
                e_nxt()
                e_prs = (e_prs >= e_prs(7))
            ElseIf (p <= 5) And (e_tok = "and") Then
                e_nxt()
                e_prs = CLng(e_prs) And CLng(e_prs(6))
            ElseIf (p <= 4) And (e_tok = "or") Then
                e_nxt()
                e_prs = CLng(e_prs) Or CLng(e_prs(5))
            ElseIf (p <= 3) And (e_tok = "xor") Then
                e_nxt()
                e_prs = CLng(e_prs) Xor CLng(e_prs(4))
            ElseIf (p <= 2) And (e_tok = "eqv") Then
                e_nxt()
                e_prs = (e_prs = e_prs(3))
            ElseIf (p <= 1) And (e_tok = "imp") Then
                e_nxt()
                ' Not applies to the left operand only, and the result is then Or'd with the right
                ' operand.
                e_prs = Not CLng(e_prs) Or CLng(e_prs(2))
            Else
                Exit Do
            End If
        Loop
        Return e_prs
    End Function

    ' *   functions
    Public Function e_function(ByVal fun As String, ByVal arg As Double) As Double
        ' Names match case-insensitively. An unknown name sets e_error and leaves the result at 0.
        Select Case LCase(fun)
            Case "abs"
                Return Math.Abs(arg)
            Case "atn"
                Return Math.Atan(arg)
            Case "cos"
                Return Math.Cos(arg)
            Case "exp"
                Return Math.Exp(arg)
            Case "fix"
                Return Fix(arg)
            Case "int"
                Return Int(arg)
            Case "log"
                Return Math.Log(arg)
            Case "rnd"
                Return Rnd(arg)
            Case "sgn"
                Return Math.Sign(arg)
            Case "sin"
                Return Math.Sin(arg)
            Case "sqr"
                Return Math.Sqrt(arg)
            Case "tan"
                Return Math.Tan(arg)
            Case "ceiling"
                ' ceiling is routed through roundUp below rather than Math.Ceiling.
                Return roundUp(arg)
            Case Else
                If Not e_error Then
                    MsgBox(("undefined function '" & fun & "'"))
                    e_error = True
                End If
        End Select
    End Function

    Public Sub e_nxt()
        Dim n As Integer
        Dim c As String
        Dim s As String
        ' lexical analyser

        e_tok = ""
        e_spelling = ""
skipspace:
        ' Left and Mid on an exhausted string give empty text. That text fails every test below
        ' and becomes the empty end-of-input token.
        c = Left(e_input, 1)
        e_input = Mid(e_input, 2)

        If (((c = " ") = True) Or ((c = vbTab) = True) Or ((c = vbCr) = True) Or ((c = vbLf) = True)) Then
            GoTo skipspace
        End If

        s = LCase(c)
        If (((s >= "0") = True) And ((s <= "9") = True)) Or (s = ".") = True Then
            GoTo parse_Number
        Else
            GoTo chk_Identifier
        End If
parse_Number:
        e_tok = "num"
        Do
            e_spelling = e_spelling & c
            c = Left(e_input, 1)
            e_input = Mid(e_input, 2)
        Loop Until Not ((c >= "0") And (c <= "9") Or (c = "."))
        ' The character that ended the token is pushed back onto the input for the next call.
        e_input = c & e_input
        GoTo exit_sub

chk_Identifier:
        If (((s >= "a") = True) And ((s <= "z") = True)) Or (s = "_") = True Then
            GoTo parse_Identifier
        Else
            GoTo chk_bool_Operator
        End If

parse_Identifier:
        e_tok = "id"
        Do
            e_spelling = e_spelling & c
            c = LCase(Left(e_input, 1))
            e_input = Mid(e_input, 2)
            ' n holds the Integer form of each comparison, -1 or 0, so Or combines the results
            ' like Booleans.
            n = ((c >= "a") And (c <= "z"))
            n = n Or (c = "_")
            n = n Or ((c >= "0") And (c <= "9"))
        Loop Until (n = False)
        e_input = c & e_input
        n = True
        '"and", "eqv", "imp", "mod", "not", "or", "xor"
        Select Case LCase(e_spelling)
            Case "and"
            Case "eqv"
            Case "imp"
            Case "mod"
            Case "not"
            Case "or"
            Case "xor"
            Case Else
                n = False
        End Select
        If n Then
            e_tok = LCase(e_spelling)
        End If
        GoTo exit_sub

chk_bool_Operator:
        ' A < or > followed by = or > is joined into one two-character token, such as <= or <>.
        If (s = "<") Or (s = ">") Then
            e_tok = c
            c = Left(e_input, 1)
            If (((c = "=") = True) Or ((c = ">") = True)) Then
                e_tok = e_tok & c
                e_input = Mid(e_input, 2)
            End If
        Else
            e_tok = c
        End If
exit_sub:
        ' get spelling of token
        If e_spelling = "" Then e_spelling = e_tok
    End Sub

    Public Sub e_match(ByVal token As String)
        ' A mismatch is reported only once, but the token is consumed either way, so parsing
        ' continues until the caller checks e_error.
        If Not e_error And (e_tok <> token) Then
            MsgBox(("expected " & token & ", got '" & e_spelling & "'"))
            e_error = True
        End If
        e_nxt()
        ' this only needed for functions
    End Sub

    ''' <summary>
    ''' Rounds a fraction up to the next whole number, e.g. 2.1 gives 3 and -2.5 gives -2. Whole
    ''' numbers are returned unchanged.
    ''' </summary>
    Public Function roundUp(ByVal dblValue As Double) As Double
        On Error GoTo Error_Handler
        If dblValue <> Int(dblValue) Then
            roundUp = Int(dblValue) + 1
        Else
            roundUp = dblValue
        End If
Exit_Function:
        Exit Function
Error_Handler:
        ' On any error the message is shown and the function returns its default of 0.
        MsgBox(Err.Description, vbInformation, "Round Up")
        Resume Exit_Function
    End Function

End Module

' Checks the syntax of a user-entered SQL-style filter by walking it as a state machine. The
' shared constructor builds the regexes from the operator lists and uses reflection to find one
' Match method per ValidatorState; each instance binds those methods to itself as delegates.
' Validate resets the cursor, rewrites known function calls, then loops: it skips whitespace and
' calls the method for the current state, which consumes text at gPosition and sets the next
' state. Any mismatch throws ArgumentException with a position. The state that remains at the end,
' together with the bracket depth, decides whether the text ended too soon.
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Represents a sanity checker for SQL criteria.
''' This checker does not validate values against fields in any way.
''' The main purpose of this class is to validate the syntax of user-entered 
''' criteria and prevent malicious queries.
''' </summary>
Public Class CriteriaValidator

    #Region "Constructor"
    Shared Sub New()
        gMatchMethodInfos = New Dictionary(Of ValidatorState, System.Reflection.MethodInfo)
        
        ' Symbolic operators go into {0} as they are. Word operators go into {1} with each space
        ' turned into \s+, so "NOT   IN" still matches.
        Dim lComparisonOperatorBuilder As New Text.StringBuilder
        Dim lAlphaNumericComparisonOperatorBuilder As New Text.StringBuilder
        ' List order matters because regex alternation takes the first alternative that fits. ">="
        ' comes before ">" and "NOT IN" before "IN", so "a >= 1" yields ">=" and not ">".
        For Each lComparisonOperator As String In gComparisonOperators
            If Not Char.IsLetter(lComparisonOperator(0)) Then
                lComparisonOperatorBuilder.Append(lComparisonOperator)
                lComparisonOperatorBuilder.Append("|"c)
            Else
                lAlphaNumericComparisonOperatorBuilder.Append(lComparisonOperator.Replace(" ", "\s+"))
                lAlphaNumericComparisonOperatorBuilder.Append("|"c)
            End If
        Next
        ' Drops the trailing "|" left by the loop. This relies on each operator list having at
        ' least one symbolic and one word entry.
        lAlphaNumericComparisonOperatorBuilder.Remove(lAlphaNumericComparisonOperatorBuilder.Length - 1, 1)
        lComparisonOperatorBuilder.Remove(lComparisonOperatorBuilder.Length - 1, 1)
        gLeftValueRegex = New Regex(String.Format(gLeftValueRegexBase, lComparisonOperatorBuilder.ToString, lAlphaNumericComparisonOperatorBuilder.ToString), RegexOptions.IgnoreCase)
        gComparisonOperatorRegex = New Regex(String.Format(gComparisonOperatorRegexBase, lComparisonOperatorBuilder.ToString, lAlphaNumericComparisonOperatorBuilder.ToString), RegexOptions.IgnoreCase)

        Dim lLogicOperatorBuilder As New Text.StringBuilder
        For Each lLogicOperator As String In gLogicOperators
            lLogicOperatorBuilder.Append(lLogicOperator)
            lLogicOperatorBuilder.Append("|"c)
        Next
        lLogicOperatorBuilder.Remove(lLogicOperatorBuilder.Length - 1, 1)
        ' Each logic operator must be followed by whitespace or "(", so a name like "ORDERS" is
        ' not split into OR plus "DERS".
        gLogicOperatorRegex = New Regex(String.Format(gLogicOperatorRegexBase, lLogicOperatorBuilder.ToString), RegexOptions.IgnoreCase)

        Dim lOperatorBuilder As New Text.StringBuilder
        For Each lOperator As String In gOperators
            lOperatorBuilder.Append(lOperator)
            lOperatorBuilder.Append("|"c)
        Next
        lOperatorBuilder.Remove(lOperatorBuilder.Length - 1, 1)
        ' The entries in gOperators are already regex-escaped ("\+", "\*"), so they are joined
        ' without further escaping.
        gRightValueRegex = New Regex(String.Format(gRightValueRegexBase, lOperatorBuilder.ToString), RegexOptions.IgnoreCase)
        gOperatorRegex = New Regex(String.Format(gOperatorRegexBase, lOperatorBuilder.ToString), RegexOptions.IgnoreCase)
        
        Dim lMatchMethodInfo As System.Reflection.MethodInfo
        For Each lState As ValidatorState In [Enum].GetValues(GetType(ValidatorState))
            ' BindingFlags.NonPublic includes Protected members, so this finds the Protected Match
            ' methods. A state with no method of that name is left out, and Validate throws if it
            ' ever reaches that state.
            lMatchMethodInfo = GetType(CriteriaValidator).GetMethod("Match" & lState.ToString(), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If lMatchMethodInfo IsNot Nothing Then gMatchMethodInfos.Add(lState, lMatchMethodInfo)
        Next
    End Sub

    Public Sub New()
        For Each lState As KeyValuePair(Of ValidatorState, System.Reflection.MethodInfo) In gMatchMethodInfos
            ' Each delegate is bound to this instance, so the Match methods read and write this
            ' object's cursor fields.
            gMatchMethods(lState.Key) = CType(System.Delegate.CreateDelegate(GetType(MatchDelegate), Me, lState.Value), MatchDelegate)
        Next
    End Sub
    #End Region

    #Region "Constants"
    ''' <summary>
    ''' Has no parameters or result, because the state methods talk to each other only through
    ''' gPosition, gState and the other fields.
    ''' </summary>
    Private Delegate Sub MatchDelegate()

    '* Regexes used in expression parsing
    Private Shared gLeftValueRegexBase As Object = "^(?<lvalue>(?:(?:NOT\s+)?(?:[\w\+-\.]*|[[\w\+-\.]*\])|(?:NOT\s+)?\((?:[\w\+-\.]*|[[\w\+-\.]*\])\)))(?:(?:\s*(?:{0}))|(?:\s+(?:{1})(\s+|\()))" ' looks for everything like an identifier
    Private Shared gLeftValueRegex As Regex
    ''' <summary>
    ''' Matches an optionally signed word or bracketed name, followed by any number of arithmetic
    ''' operator and operand pairs. For example, "Price * 1.2 + [Tax]" is consumed in one match.
    ''' </summary>
    Private Shared gRightValueRegexBase As Object = "^([\+-]?(?:[\w\.]+|(?:\[[\w\.]+\]))(?:\s*(?:{0})\s*(?:[\w\.]+|(?:\[[\w\.]+\])))*)"
    Private Shared gRightValueRegex As Regex
    ''' <summary>
    ''' Matches both BETWEEN bounds at once. Each bound is a letter-led name, a bracketed name or
    ''' digits, as in "10 AND 20".
    ''' </summary>
    Private Shared gBetweenRightValueRegex As New Regex("^[\+-]?(?:[a-z][\w\.]*|(?:\[[a-z][\w\.]*\])|\d+)\s+AND\s+[\+-]?(?:[a-z][\w\.]*|(?:\[[a-z][\w\.]*\])|\d+)", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' For word operators, the whitespace or "(" that follows is outside the op group, so it is not
    ''' consumed. This leaves the "(" of IN for MatchSetOpeningBracket.
    ''' </summary>
    Private Shared gComparisonOperatorRegexBase As Object = "^(?:(?:(?<op>{0}))|(?:(?<op>{1})(\s+|\()))"
    Private Shared gComparisonOperatorRegex As Regex
    Private Shared gLogicOperatorRegexBase As Object = "^(?:(?<op>{0})(\s+|\())"
    Private Shared gLogicOperatorRegex As Regex
    ''' <summary>
    ''' Anchored at the cursor; it is used after a quoted literal to allow concatenation such as 'a'
    ''' + Name.
    ''' </summary>
    Private Shared gOperatorRegexBase As Object = "^(?:{0})"
    Private Shared gOperatorRegex As Regex

    Private Shared ReadOnly gComparisonOperators() As String = {"=", "<>", "!=", ">=", "<=", "!<", "!>", ">", "<", "NOT IN", "IN", "NOT LIKE", "LIKE", "IS NOT", "IS", "NOT BETWEEN", "BETWEEN"}
    Private Shared ReadOnly gLogicOperators() As String = {"AND", "OR"}
    Private Shared ReadOnly gOperators() As String = {"\+", "-", "/", "\*", "%", "&", "\^"}
    ''' <summary>
    ''' Tested at the start of each unquoted value with (?!\w), so "UPDATE" is rejected but
    ''' "UPDATED" is allowed.
    ''' </summary>
    Private Shared ReadOnly gKeywords() As String = {"SELECT", "CREATE", "ALTER", "UPDATE", "INSERT", "DROP"}
    #End Region

    #Region " Match Methods "
    ''' <summary>
    ''' Reflected matching methods for the different validation states
    ''' </summary>
    Private Shared gMatchMethodInfos As Dictionary(Of ValidatorState, System.Reflection.MethodInfo)

    ''' <summary>
    ''' Delegate dictionary for the reflected matching methods for the different validation states.
    ''' </summary>
    ''' <remarks>New matching behaviours may be dynamically added here</remarks>
    Private gMatchMethods As New Dictionary(Of ValidatorState, MatchDelegate)
    #End Region


    #Region " Methods "

    ''' <summary>
    ''' Validates a criteria expression, throwing an exception if not valid
    ''' </summary>
    ''' <param name="pCriteria">Criteria expression to validate</param>
    ''' <exception cref="ArgumentException">The criteria is not a valid SQL expression</exception>
    Public Sub Validate(ByVal pCriteria As String)
        ' The cursor fields are instance state shared by all Match methods, so every call starts
        ' by resetting them.
        gPosition = 0            
        gCriteria = pCriteria
        gBracketDepth = 0

        ' Runs before the loop so that supported function calls are already reduced to literals or
        ' field names that the grammar accepts.
        Preprocess()

        Dim lLastPosition As Integer = 0
        gState = ValidatorState.OpeningBracket
        While gPosition < gCriteria.Length
            ' Saved before the spaces are skipped, so the end-of-input messages point at where the
            ' last step began.
            lLastPosition = gPosition
            SkipSpaces()

            ' Trailing whitespace ends the loop here, because the state methods read
            ' gCriteria.Chars(gPosition) and would fail at the end of the text.
            If gPosition = gCriteria.Length Then Exit While

            If gMatchMethods.ContainsKey(gState) Then
                gMatchMethods(gState).Invoke()
            Else
                Throw New ArgumentOutOfRangeException("state", "Internal criteria validation exception.")
            End If
        End While

        ' fetching aux. information for better error messages
        lLastPosition += 1

        ' handles premature string termination
        If gState = ValidatorState.ComparisonOperator Then
            Throw New ArgumentException(String.Format("Comparison operator expected at position {0}", lLastPosition), "criteria")
        ElseIf gState = ValidatorState.LeftValue OrElse (gState = ValidatorState.OpeningBracket AndAlso gCriteria.Trim().Length > 0) Then
            Throw New ArgumentException(String.Format("Left value expected at position {0}", lLastPosition), "criteria")
        ElseIf gState = ValidatorState.RightValue OrElse gState = ValidatorState.BetweenRightValue OrElse gState = ValidatorState.SetMemberType OrElse gState = ValidatorState.SetMember Then
            Throw New ArgumentException(String.Format("Right value expected at position {0}", lLastPosition), "criteria")
        ElseIf gState = ValidatorState.SetOpeningBracket Then
            Throw New ArgumentException(String.Format("'(' expected at position {0}", lLastPosition), "criteria")
        ElseIf gState = ValidatorState.SetClosingBracket Then
            Throw New ArgumentException(String.Format("',' or ')' expected at position {0}", lLastPosition), "criteria")
        End If

        ' Checked after the state, so "(a = 1" passes the state test and fails here.
        If gBracketDepth > 0 Then
            Throw New ArgumentException(String.Format("')' expected at position {0}", gPosition), "criteria")
        End If
    End Sub

    ''' <summary>
    ''' Keep track of current bracket depth
    ''' </summary>
    Private gBracketDepth As Integer = 0

    ''' <summary>
    ''' Current state of the validator
    ''' </summary>
    Private gState As ValidatorState = ValidatorState.OpeningBracket

    ''' <summary>
    ''' Current set member type
    ''' </summary>
    Private gSetMemberType As SetMemberType

    ''' <summary>
    ''' Current position in the criteria expression being validated
    ''' </summary>
    Private gPosition As Integer

    ''' <summary>
    ''' Criteria expressionb eing validated
    ''' </summary>
    Private gCriteria As String

    ''' <summary>
    ''' Skips any spaces
    ''' </summary>
    Protected Sub SkipSpaces()
        ' Every state method expects the cursor on a non-space character; Validate calls this
        ' before each step.
        While gPosition < gCriteria.Length AndAlso Char.IsWhiteSpace(gCriteria.Chars(gPosition))
            gPosition += 1
        End While
    End Sub

    ''' <summary>
    ''' checks for sql keywords
    ''' </summary>
    Protected Sub MatchKeywords()
        ' Raises instead of returning a result. It runs only at the start of left values and
        ' unquoted right values.
        Dim lRemainder As String = gCriteria.Substring(gPosition)
        For Each lKeyword As String In gKeywords
            If Regex.IsMatch(lRemainder, "^" & lKeyword & "(?!\w)", RegexOptions.IgnoreCase) Then Throw New ArgumentException(String.Format("{0} is now allowed in criteria", lKeyword), "criteria")
        Next
    End Sub
    Protected Sub MatchOpeningBracket()
        ' The left-value test comes first so that "(Col) = 1" is read as a parenthesised
        ' identifier and not as a group opener. Each '(' consumed here raises the depth that
        ' MatchClosingBracket later lowers.
        While gPosition < gCriteria.Length AndAlso Not gLeftValueRegex.IsMatch(gCriteria.Substring(gPosition)) AndAlso gCriteria.Chars(gPosition).Equals("("c)
            gBracketDepth += 1
            gPosition += 1
        End While
        gState = ValidatorState.LeftValue
    End Sub

    Protected Sub MatchLeftValue()
        MatchKeywords()
        Dim lMatchCollection As MatchCollection = gLeftValueRegex.Matches(gCriteria.Substring(gPosition))
        If lMatchCollection.Count > 0 Then
            ' The regex is anchored, so the first match is the only possible one.
            gPosition += lMatchCollection(0).Groups.Item("lvalue").Value.Length
            gState = ValidatorState.ComparisonOperator
        Else
            Throw New ArgumentException(String.Format("Left value expected at position {0}", gPosition), "criteria")
        End If
    End Sub

    Protected Sub MatchComparisonOperator()
        Dim lMatchCollection As MatchCollection = gComparisonOperatorRegex.Matches(gCriteria.Substring(gPosition))
        If lMatchCollection.Count > 0 Then
            Dim lComparisonOperator As String = lMatchCollection(0).Groups.Item("op").Value
            ' The op group includes any internal whitespace, so "NOT  IN" is consumed in full.
            gPosition += lComparisonOperator.Length
            ' IN leads to a parenthesised set and BETWEEN to a pair of bounds. Every other
            ' operator, including LIKE and IS, takes a single right value.
            If lComparisonOperator.Equals("IN", StringComparison.OrdinalIgnoreCase) OrElse Regex.IsMatch(lComparisonOperator, "^NOT\s+IN$", RegexOptions.IgnoreCase) Then
                gState = ValidatorState.SetOpeningBracket
            ElseIf lComparisonOperator.EndsWith("BETWEEN", StringComparison.OrdinalIgnoreCase) Then
                gState = ValidatorState.BetweenRightValue
            Else
                gState = ValidatorState.RightValue
            End If
        Else
            Throw New ArgumentException(String.Format("Comparison operator expected at position {0}", gPosition), "criteria")
        End If
    End Sub

    Protected Sub MatchRightValue()
        MatchValue(False)
    End Sub

    ''' <summary>
    ''' Shared by plain right values and set members. pIsInSet picks both the allowed value kind and
    ''' the state to go to next.
    ''' </summary>
    Protected Sub MatchValue(ByVal pIsInSet As Boolean)
        Dim lApostrophePosition As Integer
        If gCriteria.Chars(gPosition).Equals(Chr(39)) Then ' '
            ' A quote inside a set whose first member was unquoted skips this block. The regex
            ' path below cannot match a quote, so that member is rejected.
            If Not pIsInSet OrElse pIsInSet AndAlso gSetMemberType = SetMemberType.String Then
                ' right value is a single quoted string literal
                lApostrophePosition = gPosition - 1
                Do
                    ' Searches after the opening quote and skips doubled quotes. In 'it''s' the
                    ' quote at index 3 starts a "''" pair, so the search resumes at 5 and stops at
                    ' the closing quote at 6, leaving gPosition at 7.
                    lApostrophePosition = gCriteria.IndexOf(Chr(39), lApostrophePosition + 2)
                Loop While lApostrophePosition <> -1 AndAlso (lApostrophePosition < gCriteria.Length AndAlso lApostrophePosition = gCriteria.IndexOf("''", lApostrophePosition))
                If lApostrophePosition <> -1 Then
                    gPosition = lApostrophePosition + 1
                    SkipSpaces()

                    Dim lMatch As System.Text.RegularExpressions.Match = gOperatorRegex.Match(gCriteria.Substring(gPosition))
                    If lMatch.Success Then
                        gPosition += lMatch.Length
                        ' An operator after the literal means another operand follows, so the same
                        ' kind of value is parsed again.
                        gState = If(pIsInSet, ValidatorState.SetMember, ValidatorState.RightValue)
                    Else
                        gState = If(pIsInSet, ValidatorState.SetClosingBracket, ValidatorState.ClosingBracket)
                    End If
                    Exit Sub
                Else
                    Throw New ArgumentException(String.Format("Closing apostrophe expected at position {0}", gCriteria.Length), "criteria")
                End If
            End If
        End If

        ' Keywords are checked only for unquoted values, so a quoted 'DROP' is accepted as text.
        MatchKeywords()
       
        Dim lValueMatch As System.Text.RegularExpressions.Match = gRightValueRegex.Match(gCriteria.Substring(gPosition))
        If lValueMatch.Success Then
            gPosition += lValueMatch.Length
            ' The regex already consumed any operator chain, so the value is complete here.
            gState = If(pIsInSet, ValidatorState.SetClosingBracket, ValidatorState.ClosingBracket)
        Else
            Throw New ArgumentException(String.Format("Right value expected at position {0}", gPosition), "criteria")
        End If
    End Sub

    Protected Sub MatchSetOpeningBracket()
        If gCriteria.Chars(gPosition).Equals("("c) Then
            gPosition += 1
            ' This set '(' is not counted in gBracketDepth, and its ')' is consumed by
            ' MatchSetClosingBracket.
            gState = ValidatorState.SetMemberType
        Else
            Throw New ArgumentException(String.Format("'(' expected at position {0}", gPosition), "criteria")
        End If
    End Sub

    Protected Sub MatchSetMemberType()
        ' Looks at the first member without consuming it. Every later member in the same set must
        ' then be the same kind, quoted or unquoted.
        gSetMemberType = If(gCriteria.Chars(gPosition).Equals(Chr(39)), SetMemberType.String, SetMemberType.Value)
        gState = ValidatorState.SetMember
    End Sub

    Protected Sub MatchSetMember()
        MatchValue(True)
    End Sub

    Protected Sub MatchSetClosingBracket()
        ' A comma returns to SetMember and ')' closes the set. Any further ')' belongs to outer
        ' groups and is handled by MatchClosingBracket.
        If gCriteria(gPosition) = ","c Then
            gPosition += 1
            gState = ValidatorState.SetMember
        ElseIf gCriteria(gPosition) = ")"c Then
            gPosition += 1
            gState = ValidatorState.ClosingBracket
        Else
            Throw New ArgumentException(String.Format("',' or ')' expected at position {0}", gPosition), "criteria")
        End If
    End Sub

    Protected Sub MatchBetweenRightValue()
        ' Both bounds and their AND are consumed in one step, so that AND is never taken as a
        ' logic operator.
        Dim lMatch As System.Text.RegularExpressions.Match = gBetweenRightValueRegex.Match(gCriteria.Substring(gPosition))
        If lMatch.Success Then
            gPosition += lMatch.Length
            gState = ValidatorState.ClosingBracket
        Else
            Throw New ArgumentException(String.Format("Right value expected at position {0}", gPosition), "criteria")
        End If
    End Sub

    Protected Sub MatchClosingBracket()
        ' Accepts zero or more ')'. The state always moves on to LogicOperator, even when no
        ' bracket is present.
        While gPosition < gCriteria.Length AndAlso gCriteria.Chars(gPosition).Equals(")"c)                
            gBracketDepth -= 1
            ' A negative depth means more ')' than the '(' counted by MatchOpeningBracket.
            If gBracketDepth < 0 Then Throw New ArgumentException(String.Format("Unexpected ')' at position {0}", gPosition), "criteria")
            gPosition += 1
        End While
        gState = ValidatorState.LogicOperator
    End Sub

    Protected Sub MatchLogicOperator()
        Dim lMatchCollection As MatchCollection = gLogicOperatorRegex.Matches(gCriteria.Substring(gPosition))
        If lMatchCollection.Count > 0 Then
            Dim lLogicOperator As String = lMatchCollection(0).Groups.Item("op").Value
            ' Only the operator is consumed, leaving a following '(' for MatchOpeningBracket.
            gPosition += lLogicOperator.Length
            gState = ValidatorState.OpeningBracket
        Else
            Throw New ArgumentException(String.Format("Logic operator expected at position {0}", gPosition), "criteria")
        End If
    End Sub

    Protected Sub Preprocess()
        ' The grammar has no function calls, so each supported call is replaced by a neutral
        ' literal ('' or 0) or by its field name. For example, CHARINDEX('x', Name, 1) > 0 becomes
        ' Name LIKE '%x%'.
        gCriteria = Regex.Replace(gCriteria, "NEWID\(\)", "''", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "SUSER_SNAME\(\)", "''", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "ISNUMERIC\([\sA-Z0-9_\[\]]*\)", "0", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "ABS\([\sA-Z0-9_\[\]]*\)", "0", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "LEFT\([\sA-Z0-9_\[\]]*[,][\s0-5]*\)", "''", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "RIGHT\([\sA-Z0-9_\[\]]*[,][\s0-5]*\)", "''", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "SUBSTRING\([\sA-Z0-9_\[\]]*[,][\s0-5]*[,][\s0-9]*\)", "''", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "GET([UTC]*)DATE\(\)", "0", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "GET([UTC]*)DATE\(\)(\s*)([-]|[+])\s*([0-9]?[0-9]?[0-9])", "0", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "CAST\((?<fieldname>[A-Z]*)\s*AS\s*\w*\s*\([\w\s,]*\)\)", "${fieldname}", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "CONVERT\(([A-Z]*),\s*(?<fieldname>[A-Z]*)\)", "${fieldname}", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "CHARINDEX\(\s*'(?<fieldcriteria>[A-Z]*)'\s*,\s*(?<fieldname>[A-Z]*)\s*,\s*([0-9]*)([ ]*)\)\s*>\s*([0-9]*)", "${fieldname} LIKE '%${fieldcriteria}%'", RegexOptions.IgnoreCase)
        gCriteria = Regex.Replace(gCriteria, "ISNULL\(\s*(?<fieldname>(?:[\w]+|'[\w]*')*)\s*,\s*(?:[\w]+|'[\w]*')\s*\)", "${fieldname}", RegexOptions.IgnoreCase)
        ' dates. 
        gCriteria = Regex.Replace(gCriteria, "\#([0-9]{4}-[0-9]{2}-[0-9]{2})\#", "'$1'")
        ' A NOT before a group is removed, because MatchOpeningBracket accepts only a plain '('.
        gCriteria = Regex.Replace(gCriteria, "NOT\s+\(", "(", RegexOptions.IgnoreCase)
        ' The N prefix of a Unicode literal is dropped, so the value again starts with a quote.
        gCriteria = Regex.Replace(gCriteria, "LIKE\s+N'", "like '", RegexOptions.IgnoreCase)
    End Sub

    #End Region
End Class

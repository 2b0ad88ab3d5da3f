' Stand-in for the muParser .NET wrapper (namespace muWrapper), written from the project's callers:
' SurfaceTools/GridCalculator.vb (ETG_CalcRasters, ETG_CalcRastersA), the raster calculator form
' frmETG_RasterCalc and the GP tools ETS_GPRasterCalculator and ETS_GPReplaceNoData, which get a
' Parser from the project's ParserFactory / GetParser. It holds only what they use: Parser with
' SetExpr, DefineVar, Eval and the decimal and argument separators, ParserVariable with its Value,
' and ParserException for errors in an expression.
'
' The evaluator is a small recursive descent parser over the muParser syntax a raster calculator
' needs. From lowest to highest precedence:
'   a ? b : c       conditional (right associative; only the chosen branch is evaluated)
'   ||              logical or
'   &&              logical and
'   < > <= >= == != comparisons
'   + -             addition, subtraction
'   * /             multiplication, division
'   - +             sign (so -2^2 is -4)
'   ^               power (right associative, so 2^3^2 is 512)
' plus numbers, parentheses, variables, the constants _pi and _e, and the functions sin cos tan asin
' acos atan sinh cosh tanh log2 log10 log ln exp sqrt sign rint abs and min max sum avg (any number
' of arguments). Logical and comparison results are 1 or 0; any value other than 0 counts as true.
'
' Names are matched without regard to case: the callers define "A".."D" and "dNodata" but hand
' SetExpr the expression in lower case (LCase), so a case-sensitive lookup would find none of them.
'
' Errors in the expression surface as ParserException when Eval compiles the expression, as in
' muParser, which parses on the first evaluation after SetExpr or DefineVar. Positions count from 0.

Namespace muWrapper

    ''' <summary>
    ''' A value the parser reads by reference: the expression sees whatever Value holds at Eval time.
    ''' </summary>
    Public Class ParserVariable
        Public Property Value As Double
    End Class

    ''' <summary>
    ''' An error in an expression: the message, the expression, the token at fault and its position.
    ''' </summary>
    Public Class ParserException
        Inherits Exception

        Private ReadOnly mExpr As String
        Private ReadOnly mToken As String
        Private ReadOnly mPos As Integer

        Public Sub New(ByVal sMessage As String, ByVal sExpr As String, ByVal sToken As String, ByVal nPos As Integer)
            MyBase.New(sMessage)
            mExpr = sExpr
            mToken = sToken
            mPos = nPos
        End Sub

        Public ReadOnly Property Expression() As String
            Get
                Return mExpr
            End Get
        End Property

        Public ReadOnly Property Token() As String
            Get
                Return mToken
            End Get
        End Property

        Public ReadOnly Property Position() As Integer
            Get
                Return mPos
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Expression parser: SetExpr gives the expression, DefineVar binds names to ParserVariable
    ''' objects, Eval computes the value.
    ''' </summary>
    Public Class Parser

        Private mExpr As String = ""
        Private mDecSep As Char = "."c
        Private mArgSep As Char = ","c
        ''' <summary>
        ''' Names here match without regard to case, unlike muParser, where variable, function and
        ''' constant names are case-sensitive, so "A" and "a" name the same variable in this stub.
        ''' </summary>
        Private ReadOnly mVars As New Dictionary(Of String, ParserVariable)(StringComparer.OrdinalIgnoreCase)
        ' The compiled expression; Nothing until Eval compiles it again.
        Private mRoot As Node
        ' The read position while compiling.
        Private mPos As Integer

        Public Sub SetExpr(ByVal sExpr As String)
            If sExpr Is Nothing Then sExpr = ""
            mExpr = sExpr
            mRoot = Nothing
        End Sub

        Public Sub DefineVar(ByVal sName As String, ByVal pVar As ParserVariable)
            If pVar Is Nothing Then
                Throw New ParserException("Variable """ & sName & """ has no ParserVariable.", mExpr, sName, -1)
            End If
            If Not IsValidName(sName) Then
                Throw New ParserException("Invalid variable name """ & sName & """.", mExpr, sName, -1)
            End If
            mVars(sName) = pVar
            mRoot = Nothing
        End Sub

        ''' <summary>Sets the character that separates the decimals of a number (default ".").</summary>
        Public Sub SetDecSep(ByVal cSep As Char)
            mDecSep = cSep
            mRoot = Nothing
        End Sub

        ''' <summary>Sets the character that separates function arguments (default ",").</summary>
        Public Sub SetArgSep(ByVal cSep As Char)
            mArgSep = cSep
            mRoot = Nothing
        End Sub

        Public Function Eval() As Double
            If mRoot Is Nothing Then mRoot = Compile()
            Return mRoot.Evaluate()
        End Function

#Region "Compiling"

        Private Function Compile() As Node
            mPos = 0
            SkipSpaces()
            If mPos >= mExpr.Length Then Fail("Empty expression", "")
            Dim pNode As Node = ParseConditional()
            SkipSpaces()
            If mPos < mExpr.Length Then
                If mExpr(mPos) = ")"c Then Fail("Unexpected closing parenthesis", ")")
                Fail("Unexpected token", CurrentToken())
            End If
            Return pNode
        End Function

        ' a ? b : c
        Private Function ParseConditional() As Node
            Dim pCond As Node = ParseOr()
            If Not Accept("?") Then Return pCond
            Dim pTrue As Node = ParseConditional()
            If Not Accept(":") Then Fail("Missing "":"" of the conditional", CurrentToken())
            Dim pFalse As Node = ParseConditional()
            Return New CondNode(pCond, pTrue, pFalse)
        End Function

        Private Function ParseOr() As Node
            Dim pLeft As Node = ParseAnd()
            While Accept("||")
                pLeft = New BinNode(BinOp.OrElse_, pLeft, ParseAnd())
            End While
            Return pLeft
        End Function

        Private Function ParseAnd() As Node
            Dim pLeft As Node = ParseCompare()
            While Accept("&&")
                pLeft = New BinNode(BinOp.AndAlso_, pLeft, ParseCompare())
            End While
            Return pLeft
        End Function

        Private Function ParseCompare() As Node
            Dim pLeft As Node = ParseAdd()
            Do
                ' The two-character operators are tried first so "<=" is not read as "<".
                If Accept("<=") Then
                    pLeft = New BinNode(BinOp.LessEq, pLeft, ParseAdd())
                ElseIf Accept(">=") Then
                    pLeft = New BinNode(BinOp.GreaterEq, pLeft, ParseAdd())
                ElseIf Accept("==") Then
                    pLeft = New BinNode(BinOp.Equal, pLeft, ParseAdd())
                ElseIf Accept("!=") Then
                    pLeft = New BinNode(BinOp.NotEqual, pLeft, ParseAdd())
                ElseIf Accept("<") Then
                    pLeft = New BinNode(BinOp.Less, pLeft, ParseAdd())
                ElseIf Accept(">") Then
                    pLeft = New BinNode(BinOp.Greater, pLeft, ParseAdd())
                Else
                    Return pLeft
                End If
            Loop
        End Function

        Private Function ParseAdd() As Node
            Dim pLeft As Node = ParseMul()
            Do
                If Accept("+") Then
                    pLeft = New BinNode(BinOp.Add, pLeft, ParseMul())
                ElseIf Accept("-") Then
                    pLeft = New BinNode(BinOp.Subtract, pLeft, ParseMul())
                Else
                    Return pLeft
                End If
            Loop
        End Function

        Private Function ParseMul() As Node
            Dim pLeft As Node = ParseUnary()
            Do
                If Accept("*") Then
                    pLeft = New BinNode(BinOp.Multiply, pLeft, ParseUnary())
                ElseIf Accept("/") Then
                    pLeft = New BinNode(BinOp.Divide, pLeft, ParseUnary())
                Else
                    Return pLeft
                End If
            Loop
        End Function

        ' The sign binds more loosely than the power: -2^2 is -(2^2).
        Private Function ParseUnary() As Node
            If Accept("-") Then Return New NegNode(ParseUnary())
            If Accept("+") Then Return ParseUnary()
            Return ParsePower()
        End Function

        ' The exponent may carry a sign (2^-1) and may itself be a power (2^3^2 = 2^9).
        Private Function ParsePower() As Node
            Dim pBase As Node = ParsePrimary()
            If Accept("^") Then Return New BinNode(BinOp.Power, pBase, ParseUnary())
            Return pBase
        End Function

        Private Function ParsePrimary() As Node
            SkipSpaces()
            If mPos >= mExpr.Length Then Fail("Unexpected end of expression", "")
            Dim c As Char = mExpr(mPos)

            If c = "("c Then
                Dim nOpen As Integer = mPos
                mPos += 1
                Dim pInner As Node = ParseConditional()
                If Not Accept(")") Then FailAt("Missing closing parenthesis", "(", nOpen)
                Return pInner
            End If

            If Char.IsDigit(c) OrElse (c = mDecSep AndAlso mPos + 1 < mExpr.Length AndAlso Char.IsDigit(mExpr(mPos + 1))) Then
                Return New NumNode(ReadNumber())
            End If

            If IsNameStart(c) Then
                Dim nStart As Integer = mPos
                Dim sName As String = ReadName()
                Dim pFunc As FuncDef = Nothing
                If Functions.TryGetValue(sName, pFunc) Then Return ParseCall(sName, pFunc, nStart)
                Dim pVar As ParserVariable = Nothing
                If mVars.TryGetValue(sName, pVar) Then Return New VarNode(pVar)
                Dim dConst As Double
                If Constants.TryGetValue(sName, dConst) Then Return New NumNode(dConst)
                FailAt("Unknown name", sName, nStart)
            End If

            If c = ")"c Then Fail("Unexpected closing parenthesis", ")")
            Fail("Unexpected token", CurrentToken())
            Return Nothing
        End Function

        Private Function ParseCall(ByVal sName As String, ByVal pFunc As FuncDef, ByVal nStart As Integer) As Node
            If Not Accept("(") Then FailAt("Missing parenthesis after function", sName, nStart)
            Dim pArgs As New List(Of Node)
            If Not Accept(")") Then
                Do
                    pArgs.Add(ParseConditional())
                    If Accept(")") Then Exit Do
                    If Not Accept(mArgSep.ToString()) Then
                        If mPos >= mExpr.Length Then FailAt("Missing closing parenthesis", sName, nStart)
                        Fail("Unexpected token", CurrentToken())
                    End If
                Loop
            End If
            If pArgs.Count < pFunc.MinArgs Then FailAt("Too few arguments for function", sName, nStart)
            If pFunc.MaxArgs >= 0 AndAlso pArgs.Count > pFunc.MaxArgs Then
                FailAt("Too many arguments for function", sName, nStart)
            End If
            Return New FuncNode(pFunc.Fn, pArgs.ToArray())
        End Function

        ' Digits, an optional decimal separator with digits, an optional exponent (1e-3).
        Private Function ReadNumber() As Double
            Dim nStart As Integer = mPos
            Dim sb As New System.Text.StringBuilder
            While mPos < mExpr.Length AndAlso Char.IsDigit(mExpr(mPos))
                sb.Append(mExpr(mPos)) : mPos += 1
            End While
            If mPos < mExpr.Length AndAlso mExpr(mPos) = mDecSep Then
                sb.Append("."c) : mPos += 1
                While mPos < mExpr.Length AndAlso Char.IsDigit(mExpr(mPos))
                    sb.Append(mExpr(mPos)) : mPos += 1
                End While
            End If
            If mPos < mExpr.Length AndAlso (mExpr(mPos) = "e"c OrElse mExpr(mPos) = "E"c) Then
                Dim n As Integer = mPos + 1
                If n < mExpr.Length AndAlso (mExpr(n) = "+"c OrElse mExpr(n) = "-"c) Then n += 1
                If n < mExpr.Length AndAlso Char.IsDigit(mExpr(n)) Then
                    sb.Append("e"c).Append(mExpr.Substring(mPos + 1, n - mPos - 1))
                    mPos = n
                    While mPos < mExpr.Length AndAlso Char.IsDigit(mExpr(mPos))
                        sb.Append(mExpr(mPos)) : mPos += 1
                    End While
                End If
            End If
            Dim dVal As Double
            If Not Double.TryParse(sb.ToString(), Globalization.NumberStyles.Float, _
                    Globalization.CultureInfo.InvariantCulture, dVal) Then
                FailAt("Invalid number", mExpr.Substring(nStart, mPos - nStart), nStart)
            End If
            Return dVal
        End Function

        Private Function ReadName() As String
            Dim nStart As Integer = mPos
            While mPos < mExpr.Length AndAlso IsNameChar(mExpr(mPos))
                mPos += 1
            End While
            Return mExpr.Substring(nStart, mPos - nStart)
        End Function

        ' Skips blanks and takes sOp if it comes next.
        Private Function Accept(ByVal sOp As String) As Boolean
            SkipSpaces()
            If mPos + sOp.Length <= mExpr.Length AndAlso String.CompareOrdinal(mExpr, mPos, sOp, 0, sOp.Length) = 0 Then
                mPos += sOp.Length
                Return True
            End If
            Return False
        End Function

        Private Sub SkipSpaces()
            While mPos < mExpr.Length AndAlso Char.IsWhiteSpace(mExpr(mPos))
                mPos += 1
            End While
        End Sub

        ' The token at the read position: a name or number as a whole, else one character.
        Private Function CurrentToken() As String
            If mPos >= mExpr.Length Then Return ""
            Dim n As Integer = mPos
            If IsNameChar(mExpr(n)) Then
                While n < mExpr.Length AndAlso IsNameChar(mExpr(n))
                    n += 1
                End While
                Return mExpr.Substring(mPos, n - mPos)
            End If
            Return mExpr(mPos).ToString()
        End Function

        Private Sub Fail(ByVal sWhat As String, ByVal sToken As String)
            FailAt(sWhat, sToken, mPos)
        End Sub

        Private Sub FailAt(ByVal sWhat As String, ByVal sToken As String, ByVal nPos As Integer)
            Dim sMsg As String = sWhat
            If sToken <> "" Then sMsg &= " """ & sToken & """"
            sMsg &= " at position " & nPos.ToString() & "."
            Throw New ParserException(sMsg, mExpr, sToken, nPos)
        End Sub

        Private Shared Function IsNameStart(ByVal c As Char) As Boolean
            Return c = "_"c OrElse (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "A"c AndAlso c <= "Z"c)
        End Function

        Private Shared Function IsNameChar(ByVal c As Char) As Boolean
            Return IsNameStart(c) OrElse (c >= "0"c AndAlso c <= "9"c)
        End Function

        Private Shared Function IsValidName(ByVal sName As String) As Boolean
            If String.IsNullOrEmpty(sName) OrElse Not IsNameStart(sName(0)) Then Return False
            For Each c As Char In sName
                If Not IsNameChar(c) Then Return False
            Next
            Return True
        End Function

#End Region

#Region "Functions and constants"

        Private Class FuncDef
            Public Fn As Func(Of Double(), Double)
            Public MinArgs As Integer
            Public MaxArgs As Integer   ' -1: any number

            Public Sub New(ByVal pFn As Func(Of Double(), Double), ByVal nMin As Integer, ByVal nMax As Integer)
                Fn = pFn : MinArgs = nMin : MaxArgs = nMax
            End Sub
        End Class

        Private Shared ReadOnly Functions As Dictionary(Of String, FuncDef) = MakeFunctions()

        Private Shared ReadOnly Constants As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase) From {
            {"_pi", Math.PI}, {"_e", Math.E}}

        ''' <summary>
        ''' The table stops at sin through tanh, log2 to abs and min max sum avg, so asinh, acosh
        ''' and atanh, which muParser defines as built-in functions, give "Unknown name" here.
        ''' </summary>
        Private Shared Function MakeFunctions() As Dictionary(Of String, FuncDef)
            Dim d As New Dictionary(Of String, FuncDef)(StringComparer.OrdinalIgnoreCase)
            Dim one = Sub(sName As String, f As Func(Of Double, Double))
                          d(sName) = New FuncDef(Function(a) f(a(0)), 1, 1)
                      End Sub
            one("sin", AddressOf Math.Sin)
            one("cos", AddressOf Math.Cos)
            one("tan", AddressOf Math.Tan)
            one("asin", AddressOf Math.Asin)
            one("acos", AddressOf Math.Acos)
            one("atan", AddressOf Math.Atan)
            one("sinh", AddressOf Math.Sinh)
            one("cosh", AddressOf Math.Cosh)
            one("tanh", AddressOf Math.Tanh)
            one("log2", Function(x) Math.Log(x) / Math.Log(2.0))
            one("log10", AddressOf Math.Log10)
            one("log", Function(x) Math.Log(x))
            one("ln", Function(x) Math.Log(x))
            one("exp", AddressOf Math.Exp)
            one("sqrt", AddressOf Math.Sqrt)
            one("sign", Function(x) If(x > 0, 1.0, If(x < 0, -1.0, 0.0)))
            one("rint", Function(x) Math.Floor(x + 0.5))
            one("abs", AddressOf Math.Abs)
            d("min") = New FuncDef(Function(a) a.Min(), 1, -1)
            d("max") = New FuncDef(Function(a) a.Max(), 1, -1)
            d("sum") = New FuncDef(Function(a) a.Sum(), 1, -1)
            d("avg") = New FuncDef(Function(a) a.Sum() / a.Length, 1, -1)
            Return d
        End Function

#End Region

#Region "Expression tree"

        Private MustInherit Class Node
            Public MustOverride Function Evaluate() As Double
        End Class

        Private NotInheritable Class NumNode
            Inherits Node
            Private ReadOnly mVal As Double
            Public Sub New(ByVal dVal As Double)
                mVal = dVal
            End Sub
            Public Overrides Function Evaluate() As Double
                Return mVal
            End Function
        End Class

        ' Reads the variable's Value at each evaluation.
        Private NotInheritable Class VarNode
            Inherits Node
            Private ReadOnly mVar As ParserVariable
            Public Sub New(ByVal pVar As ParserVariable)
                mVar = pVar
            End Sub
            Public Overrides Function Evaluate() As Double
                Return mVar.Value
            End Function
        End Class

        Private NotInheritable Class NegNode
            Inherits Node
            Private ReadOnly mArg As Node
            Public Sub New(ByVal pArg As Node)
                mArg = pArg
            End Sub
            Public Overrides Function Evaluate() As Double
                Return -mArg.Evaluate()
            End Function
        End Class

        Private Enum BinOp
            Add
            Subtract
            Multiply
            Divide
            Power
            Less
            Greater
            LessEq
            GreaterEq
            Equal
            NotEqual
            AndAlso_
            OrElse_
        End Enum

        Private NotInheritable Class BinNode
            Inherits Node
            Private ReadOnly mOp As BinOp
            Private ReadOnly mLeft As Node
            Private ReadOnly mRight As Node
            Public Sub New(ByVal nOp As BinOp, ByVal pLeft As Node, ByVal pRight As Node)
                mOp = nOp : mLeft = pLeft : mRight = pRight
            End Sub
            Public Overrides Function Evaluate() As Double
                Dim a As Double = mLeft.Evaluate()
                Select Case mOp
                    Case BinOp.AndAlso_
                        Return If(a <> 0 AndAlso mRight.Evaluate() <> 0, 1.0, 0.0)
                    Case BinOp.OrElse_
                        Return If(a <> 0 OrElse mRight.Evaluate() <> 0, 1.0, 0.0)
                End Select
                Dim b As Double = mRight.Evaluate()
                Select Case mOp
                    Case BinOp.Add : Return a + b
                    Case BinOp.Subtract : Return a - b
                    Case BinOp.Multiply : Return a * b
                    Case BinOp.Divide : Return a / b
                    Case BinOp.Power : Return Math.Pow(a, b)
                    Case BinOp.Less : Return If(a < b, 1.0, 0.0)
                    Case BinOp.Greater : Return If(a > b, 1.0, 0.0)
                    Case BinOp.LessEq : Return If(a <= b, 1.0, 0.0)
                    Case BinOp.GreaterEq : Return If(a >= b, 1.0, 0.0)
                    Case BinOp.Equal : Return If(a = b, 1.0, 0.0)
                    Case Else : Return If(a <> b, 1.0, 0.0)
                End Select
            End Function
        End Class

        Private NotInheritable Class CondNode
            Inherits Node
            Private ReadOnly mCond As Node
            Private ReadOnly mTrue As Node
            Private ReadOnly mFalse As Node
            Public Sub New(ByVal pCond As Node, ByVal pTrue As Node, ByVal pFalse As Node)
                mCond = pCond : mTrue = pTrue : mFalse = pFalse
            End Sub
            Public Overrides Function Evaluate() As Double
                If mCond.Evaluate() <> 0 Then Return mTrue.Evaluate()
                Return mFalse.Evaluate()
            End Function
        End Class

        Private NotInheritable Class FuncNode
            Inherits Node
            Private ReadOnly mFn As Func(Of Double(), Double)
            Private ReadOnly mArgs As Node()
            Public Sub New(ByVal pFn As Func(Of Double(), Double), ByVal pArgs As Node())
                mFn = pFn : mArgs = pArgs
            End Sub
            Public Overrides Function Evaluate() As Double
                Dim a(mArgs.Length - 1) As Double
                For i As Integer = 0 To mArgs.Length - 1
                    a(i) = mArgs(i).Evaluate()
                Next
                Return mFn(a)
            End Function
        End Class

#End Region

    End Class

End Namespace

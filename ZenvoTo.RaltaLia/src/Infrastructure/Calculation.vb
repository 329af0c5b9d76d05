' Recomputes the formula cells of a RaltaLia grid and stores each numeric result as that cell's
' value. Calculate clears the stored values of all formula cells, then evaluates each one that is
' still empty through a nested Calc object. Calc rewrites the formula text and replaces each
' function call with its computed number. It passes the remaining arithmetic to EvalCalc, or to a
' VBScript ScriptControl for formulas prefixed with vbs. Function arguments and referenced cells
' are evaluated by further Calc objects, and a referenced formula cell's result is written into
' DicValue as soon as it is computed, so later reads reuse it. Every Calc constructor increments
' NestWarning, which Calculate resets before each top-level cell and which throws once it passes
' 1000.
Imports System.Reflection

Namespace Infrastructure
    Friend Class Calculation
        Private CKG As RaltaLia
        Private CkgKsFunc As ZenneRen

        ''' <summary>
        ''' Backing field of NestWarning; reset to 0 by Calculate before each top-level cell and
        ''' incremented once per Calc construction, so it counts all Calc objects built for one
        ''' cell, not the current depth.
        ''' </summary>
        Private NestWarningA As Integer
        ''' <summary>
        ''' The setter stores the value first, then throws with resource text Err49 once it exceeds
        ''' 1000; e.g. the 1001st Calc built while evaluating one cell fails, which is what stops a
        ''' formula chain that leads back to a cell still being computed.
        ''' </summary>
        Private Property NestWarning() As Integer
            Get
                Return NestWarningA
            End Get
            Set(ByVal value As Integer)
                NestWarningA = value
                If NestWarningA > 1000 Then
                    Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err49"))
                End If
            End Set
        End Property

        ''' <summary>
        ''' One formula cell captured before evaluation: its decoded row and column plus the raw
        ''' expression text.
        ''' </summary>
        Private Structure ExpressionData
            Friend row As Integer
            Friend col As Integer
            Friend ExpressionStr As String
        End Structure

        ''' <summary>
        ''' Runs only when formulas exist and either values or expressions changed since the last
        ''' run; both IsEditedForCalc flags are cleared only at the end, so an exception from any
        ''' formula leaves them set and the next call runs again.
        ''' </summary>
        Friend Sub Calculate()
            If CKG.DicValExpression.Count = 0 Then
                Exit Sub
            ElseIf CKG.DicValue.IsEditedForCalc = False AndAlso CKG.DicValExpression.IsEditedForCalc = False Then
                Exit Sub
            End If

            Dim CalcData As ExpressionData()
            Dim i As Integer
            ' Column i of this two-row array pairs a cell key (row 0, read with CLng) with that
            ' cell's expression text (row 1); GetUpperBound(1) is the last pair's index.
            Dim Exp As Object(,) = CKG.DicValExpression.KeyValuePair
            Dim calcA As Calc
            Dim col As Integer
            Dim row As Integer
            ReDim CalcData(Exp.GetUpperBound(1))
            ' First pass copies every formula and removes its cell's old value from DicValue, so
            ' no stale result is read when another formula refers to that cell; such a cell is
            ' recomputed from its expression through Cell instead.
            For i = 0 To Exp.GetUpperBound(1)
                ' Decodes the Int64 key into row and col, which come back through ByRef arguments.
                CkgKsFunc.FromKeyInt64(CLng(Exp(0, i)), row, col)
                CalcData(i).row = row
                CalcData(i).col = col
                CalcData(i).ExpressionStr = Exp(1, i).ToString

                'DO NOT CHANGE =====
                CKG.DicValue.Delete(row, col)
                '===================
            Next

            ' Second pass: a cell is skipped when its value is no longer empty, which happens when
            ' an earlier formula reached it through Cell and that method already stored its
            ' result.
            For i = 0 To CalcData.GetUpperBound(0)
                '計算式を計算してDicValuesを更新
                If CKG.DicValue.GetValue(CalcData(i).row, CalcData(i).col) = "" Then
                    ' The shared counter is reset per top-level cell, so the limit of 1000 Calc
                    ' objects applies to each cell separately.
                    CKG.DrawingA.CalculationA.NestWarning = 0
                    calcA = New Calc(CalcData(i).ExpressionStr, CalcData(i).row, CalcData(i).col, CKG)
                    ' CStr formats the Double with the current culture; Cell later reads such
                    ' values back with IsNumeric and CDbl, which use the same culture.
                    CKG.DicValue.Edit(CalcData(i).row, CalcData(i).col, CStr(calcA.CalcExp))
                End If
            Next
            calcA = Nothing

            CKG.DicValue.IsEditedForCalc = False
            CKG.DicValExpression.IsEditedForCalc = False
        End Sub

        ''' <summary>
        ''' Takes the grid owner and keeps its ZenneRen helper for key decoding.
        ''' </summary>
        Friend Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
            CkgKsFunc = RaltaLiaA.ZenneRen
        End Sub

        ''' <summary>
        ''' Evaluates one formula for one cell; rowA and colA are the cell that owns the formula and
        ''' feed currow, curcol and the self-reference checks.
        ''' </summary>
        Private Class Calc
            Private CKG As RaltaLia
            Private CkgKsFunc As ZenneRen

            Private ExpStrC As String
            Private rowA As Integer
            Private colA As Integer

            'Constructure
            Friend Sub New(ByVal Expression As String, ByVal row As Integer, ByVal col As Integer, ByVal RaltaLiaA As RaltaLia)
                ' Creating any Calc counts toward NestWarning, including those made for function
                ' arguments and referenced cells, so both deep nesting and many references use up
                ' the limit.
                CKG = RaltaLiaA
                CkgKsFunc = RaltaLiaA.ZenneRen
                ExpStrC = Expression
                rowA = row
                colA = col
                'NestWarningプロパティをインクリメント（もしNestWarningプロパティが1000を超えたら循環参照のためのエラーを投げる）
                CKG.DrawingA.CalculationA.NestWarning += 1
            End Sub

            ''' <summary>
            ''' Turns the formula into plain arithmetic in four stages: normalise and substitute
            ''' keywords, split into operand and function segments, replace each function segment
            ''' with its value, then evaluate the string; every parse or evaluation failure becomes
            ''' InvalidAccessException with the cell position appended.
            ''' </summary>
            Friend Function CalcExp() As Double
                Dim Nest As Integer
                Dim Step1Exp As String(,)
                Dim result As Double
                Dim IsNest As Boolean = False
                Step1Exp = New String(1, -1) {}
                ' Lowercasing makes keywords and function names case-insensitive; the full-width
                ' space becomes an ordinary space so the keyword handling below treats both alike.
                ExpStrC = ExpStrC.ToLower()
                ExpStrC = ExpStrC.Replace("　", " ")
                Dim useScript As Boolean
                ' A leading vbs selects the script evaluator for this formula's final arithmetic
                ' only; the prefix is removed before parsing, and nested Calc objects for
                ' arguments receive text without it.
                If ExpStrC.StartsWith("vbs") Then
                    useScript = True
                    ExpStrC = ExpStrC.Substring(3)
                Else
                    useScript = False
                End If

                ' Each operator, bracket, digit and comma gets a tab on both sides and the whole
                ' string is wrapped in tabs, so a keyword standing next to any of them ends up
                ' bounded by tabs.
                ExpStrC = vbTab + ExpStrC + vbTab
                ExpStrC = ExpStrC.Replace("(", vbTab & "(" & vbTab)
                ExpStrC = ExpStrC.Replace(")", vbTab & ")" & vbTab)
                ExpStrC = ExpStrC.Replace("+", vbTab & "+" & vbTab)
                ExpStrC = ExpStrC.Replace("-", vbTab & "-" & vbTab)
                ExpStrC = ExpStrC.Replace("*", vbTab & "*" & vbTab)
                ExpStrC = ExpStrC.Replace("/", vbTab & "/" & vbTab)
                ExpStrC = ExpStrC.Replace("^", vbTab & "^" & vbTab)
                ExpStrC = ExpStrC.Replace("0", vbTab & "0" & vbTab)
                ExpStrC = ExpStrC.Replace("1", vbTab & "1" & vbTab)
                ExpStrC = ExpStrC.Replace("2", vbTab & "2" & vbTab)
                ExpStrC = ExpStrC.Replace("3", vbTab & "3" & vbTab)
                ExpStrC = ExpStrC.Replace("4", vbTab & "4" & vbTab)
                ExpStrC = ExpStrC.Replace("5", vbTab & "5" & vbTab)
                ExpStrC = ExpStrC.Replace("6", vbTab & "6" & vbTab)
                ExpStrC = ExpStrC.Replace("7", vbTab & "7" & vbTab)
                ExpStrC = ExpStrC.Replace("8", vbTab & "8" & vbTab)
                ExpStrC = ExpStrC.Replace("9", vbTab & "9" & vbTab)
                ExpStrC = ExpStrC.Replace(",", vbTab & "," & vbTab)
                ' A space before or after a keyword also becomes a tab; all other spaces are then
                ' dropped, so a keyword joined to other letters, such as the e in exp, stays
                ' unbounded and is left untouched below.
                ExpStrC = ExpStrC.Replace(" mod", vbTab & "mod")
                ExpStrC = ExpStrC.Replace(" currow", vbTab & "currow")
                ExpStrC = ExpStrC.Replace(" curcol", vbTab & "curcol")
                ExpStrC = ExpStrC.Replace(" rows", vbTab & "rows")
                ExpStrC = ExpStrC.Replace(" cols", vbTab & "cols")
                ExpStrC = ExpStrC.Replace(" pi", vbTab & "pi")
                ExpStrC = ExpStrC.Replace(" e", vbTab & "e")
                ExpStrC = ExpStrC.Replace("mod ", "mod" & vbTab)
                ExpStrC = ExpStrC.Replace("currow ", "currow" & vbTab)
                ExpStrC = ExpStrC.Replace("curcol ", "curcol" & vbTab)
                ExpStrC = ExpStrC.Replace("rows ", "rows" & vbTab)
                ExpStrC = ExpStrC.Replace("cols ", "cols" & vbTab)
                ExpStrC = ExpStrC.Replace("pi ", "pi" & vbTab)
                ExpStrC = ExpStrC.Replace("e ", "e" & vbTab)
                ExpStrC = ExpStrC.Replace(" ", "")
                ' Only tab-bounded keywords are replaced: mod becomes the single character M,
                ' currow and curcol this cell's row and column, rows and cols the grid size, pi
                ' and e their invariant-culture decimal text.
                ExpStrC = ExpStrC.Replace(vbTab & "mod" & vbTab, vbTab & "M" & vbTab)
                ExpStrC = ExpStrC.Replace(vbTab & "currow" & vbTab, vbTab & rowA.ToString & vbTab)
                ExpStrC = ExpStrC.Replace(vbTab & "curcol" & vbTab, vbTab & colA.ToString & vbTab)
                ExpStrC = ExpStrC.Replace(vbTab & "rows" & vbTab, vbTab & CKG.Rows.ToString & vbTab)
                ExpStrC = ExpStrC.Replace(vbTab & "cols" & vbTab, vbTab & CKG.Cols.ToString & vbTab)
                ExpStrC = ExpStrC.Replace(vbTab & "pi" & vbTab, vbTab & Math.PI.ToString(System.Globalization.CultureInfo.InvariantCulture) & vbTab)
                ExpStrC = ExpStrC.Replace(vbTab & "e" & vbTab, vbTab & Math.E.ToString(System.Globalization.CultureInfo.InvariantCulture) & vbTab)
                ' Worked example for row 4: Sum(0, 0, currow - 1, 3) mod 2 becomes
                ' sum(0,0,4-1,3)M2 once the tabs are removed.
                ExpStrC = ExpStrC.Replace(vbTab, "")
                Dim i As Integer = 0
                ' Splits the string into Step1Exp segments: row 0 holds the text, row 1 the kind,
                ' o for a run of operand characters and f for a function name with its bracketed
                ' arguments; the example above gives f sum(0,0,4-1,3) then o M2.
                While i <= ExpStrC.Length - 1
                    Dim str As String = ExpStrC.Substring(i, 1)
                    ' Nest counts only brackets met in operand runs; brackets inside a function
                    ' segment are consumed by the inner loop, which stops only once they balance.
                    Select Case str
                        Case "("
                            Nest += 1
                        Case ")"
                            Nest -= 1
                    End Select
                    Select Case str
                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", ".", "(", ")", "+", "-", "*", "/", "^", "M"

                            ' IsNest is true while inside an operand run, so consecutive operand
                            ' characters join one segment and a new slot is added only at a run's
                            ' start.
                            If Not IsNest Then
                                ReDim Preserve Step1Exp(1, Step1Exp.GetUpperBound(1) + 1)
                                Step1Exp(1, Step1Exp.GetUpperBound(1)) &= "o"
                            End If
                            Step1Exp(0, Step1Exp.GetUpperBound(1)) &= str
                            IsNest = True
                            i += 1
                        Case Else
                            ' Any other character starts a function segment; SubNest stays -1
                            ' until the first opening bracket, then tracks depth, and the loop
                            ' ends when that bracket is closed.
                            Dim SubNest As Integer = -1
                            ReDim Preserve Step1Exp(1, Step1Exp.GetUpperBound(1) + 1)
                            Step1Exp(1, Step1Exp.GetUpperBound(1)) &= "f"

                            Do Until SubNest = 0
                                Try
                                    str = ExpStrC.Substring(i, 1)
                                Catch ex As Exception

                                    ' Reached when the text runs out before the function's
                                    ' brackets close, including a name that is never followed by
                                    ' an opening bracket.
                                    Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err50") & "Row: " & rowA.ToString & " Col: " & colA.ToString)
                                End Try

                                Select Case str
                                    Case "("
                                        If SubNest = -1 Then
                                            SubNest = 1
                                        Else
                                            SubNest += 1
                                        End If
                                    Case ")"
                                        SubNest -= 1
                                End Select
                                Step1Exp(0, Step1Exp.GetUpperBound(1)) &= str
                                i += 1
                            Loop


                            ' The next operand character must open a fresh segment rather than
                            ' append to this function segment.
                            IsNest = False
                    End Select
                End While

                ' Unbalanced brackets outside function calls, e.g. (1+2, leave Nest non-zero.
                If Nest <> 0 Then
                    'エラー// 括弧がペアになっていません

                    Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err50") &
                                                                 "Row: " & rowA.ToString & " Col: " & colA.ToString)
                End If
                ExpStrC = ""
                Dim j As Integer
                ' Rebuilds the formula segment by segment, replacing each function segment with
                ' its value in invariant culture so the decimal separator stays a dot.
                For j = 0 To Step1Exp.GetUpperBound(1)
                    If Step1Exp(1, j) = "f" Then
                        ' A function segment may not touch another function segment or a digit on
                        ' either side, e.g. sin(1)cos(2) or 2sin(1); operators, M and brackets may
                        ' touch it.
                        If j > 0 AndAlso Step1Exp(1, j - 1) = "f" Then
                            'エラー// 関数の前に関数はおけません

                            Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err51") &
                                        "Row: " & rowA.ToString & " Col: " & colA.ToString)
                        ElseIf j < Step1Exp.GetUpperBound(1) AndAlso Step1Exp(1, j + 1) = "f" Then
                            'エラー// 関数の後に関数はおけません

                            Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err51") &
                                        "Row: " & rowA.ToString & " Col: " & colA.ToString)
                        ElseIf j > 0 AndAlso IsNumeric(Step1Exp(0, j - 1).Substring(Step1Exp(0, j - 1).Length - 1)) Then
                            'エラー// 関数の前に数字はおけません
                            Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err51") &
                                        "Row: " & rowA.ToString & " Col: " & colA.ToString)
                        ElseIf j < Step1Exp.GetUpperBound(1) AndAlso IsNumeric(Step1Exp(0, j + 1).Substring(0, 1)) Then
                            'エラー// 関数の後に数字はおけません
                            Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err51") &
                                        "Row: " & rowA.ToString & " Col: " & colA.ToString)
                        Else
                            'エラー見つけない
                            Step1Exp(0, j) = CalcFunction(Step1Exp(0, j), rowA, colA, useScript).ToString(System.Globalization.CultureInfo.InvariantCulture)
                        End If
                    End If
                    ExpStrC &= Step1Exp(0, j)
                Next

                ExpStrC = ExpStrC.Replace(" ", "")

                'DO NOT CHANGE =====
                Try
                    ' Any exception from either evaluator, including a script component that
                    ' cannot be created, is reported as Err52 with the cell position.
                    result = Eval(ExpStrC, useScript)
                Catch ex As Exception
                    'エラー// 計算式がおかしい

                    Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err52") &
                                    "Row: " & rowA.ToString & " Col: " & colA.ToString)
                End Try
                '===================

                Return result
            End Function

            'Function============================================================================
            Private Function CalcFunction(ByVal ExpStr As String, ByVal row As Integer, ByVal col As Integer, ByVal isVBS As Boolean) As Double
                ' Five argument slots are read although at most four are used, so an extra
                ' argument shows up as a non-empty slot and the arity checks reject the call.
                Dim Arg As String() = {"", "", "", "", ""}
                Dim ArgVal As Double() = {0.0, 0.0, 0.0, 0.0}
                Dim IsCellNum As Boolean
                Dim CalcA As Calc
                Dim Step1Exp As String(,)
                Step1Exp = New String(1, -1) {}
                Dim ExpStrC As String = ""
                ' The segment starts with the name and ends with the bracket that closes its first
                ' opening one, so text before the first bracket is the name and the last character
                ' is dropped as that bracket.
                Dim FuncName As String = ExpStr.Substring(0, ExpStr.IndexOf("(")).Replace(" ", "")
                ExpStr = ExpStr.Substring(ExpStr.IndexOf("(") + 1)
                ExpStr = ExpStr.Substring(0, ExpStr.Length - 1)
                Dim j As Integer
                Dim i As Integer
                ' Commas inside nested brackets become tabs so the split below cuts only at this
                ' call's own commas; e.g. pow(cell(0,1),2) yields cell(0,1) and 2 once the tabs
                ' are turned back into commas.
                Dim Nest As Integer = -1
                Dim str As String = ""
                For j = 0 To ExpStr.Length - 1
                    str = ExpStr.Substring(j, 1)
                    Select Case str
                        Case "("
                            If Nest = -1 Then
                                Nest = 1
                            Else
                                Nest += 1
                            End If
                        Case ")"
                            Nest -= 1
                    End Select
                    If str = "," Then
                        If Nest > 0 Then
                            ExpStrC &= vbTab
                        Else
                            ExpStrC &= str
                        End If
                    Else
                        ExpStrC &= str
                    End If
                Next
                For i = 0 To 4
                    Arg(i) = CkgKsFunc.GetElement(ExpStrC, ",", i)
                    Arg(i) = Arg(i).Replace(vbTab, ",")
                Next

                Select Case FuncName
                    ' Exactly one argument is accepted; each argument is evaluated as a full
                    ' formula by a nested Calc, so it may contain operators or further function
                    ' calls.
                    Case "abs", "acos", "asin", "atan", "ceiling", "cos", "cosh", "exp", "floor", "log", "log10", "round", "sin", "sinh", "sqrt", "tan", "tanh", "truncate"
                        If Arg(0) = "" OrElse Arg(1) <> "" OrElse Arg(2) <> "" OrElse Arg(3) <> "" OrElse Arg(4) <> "" Then
                            Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err53") & "Row: " & row.ToString & " Col: " & col.ToString)

                        Else
                            ' The outer pass already turned mod into M, and the nested Calc
                            ' lowercases its text, where m is not an operand character; restoring
                            ' mod lets it be recognised again.
                            Arg(0) = Arg(0).Replace("M", "mod")
                            CalcA = New Calc(Arg(0), row, col, CKG)
                            ArgVal(0) = CalcA.CalcExp
                            CalcA = Nothing
                        End If
                    Case "atan2", "bigmul", "ieeeremainder", "pow"
                        If Arg(0) = "" OrElse Arg(1) = "" OrElse Arg(2) <> "" OrElse Arg(3) <> "" OrElse Arg(4) <> "" Then
                            Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err53") & "Row: " & row.ToString & " Col: " & col.ToString & ": " & FuncName)
                        Else
                            For i = 0 To 1
                                Arg(i) = Arg(i).Replace("M", "mod")
                                CalcA = New Calc(Arg(i), row, col, CKG)
                                ArgVal(i) = CalcA.CalcExp
                                CalcA = Nothing
                            Next
                        End If
                    Case "cell"

                        If Arg(0) = "" OrElse Arg(1) = "" OrElse Arg(2) <> "" OrElse Arg(3) <> "" OrElse Arg(4) <> "" Then
                            Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err53") & "Row: " & row.ToString & " Col: " & col.ToString & ": " & FuncName)

                        Else
                            For i = 0 To 1
                                Arg(i) = Arg(i).Replace("M", "mod")
                                CalcA = New Calc(Arg(i), row, col, CKG)
                                ArgVal(i) = CalcA.CalcExp
                                CalcA = Nothing
                            Next
                            ' A cell may not refer to itself, and the target must lie within 0 to
                            ' Rows-1 and 0 to Cols-1; both tests use the evaluated, unrounded
                            ' argument values.
                            If (ArgVal(0) = row AndAlso ArgVal(1) = col) Then
                                Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err048") & " Row: " &
                                                                             row.ToString & " Col: " & col.ToString & ": " & FuncName)
                            ElseIf ArgVal(0) >= CKG.Rows OrElse ArgVal(1) >= CKG.Cols OrElse ArgVal(0) < 0 OrElse ArgVal(1) < 0 Then
                                Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err54") &
                                        "Row: " & row.ToString & " Col: " & col.ToString & ": " & FuncName)
                            End If
                        End If

                    Case "sum", "max", "min", "average", "stdiv", "count"
                        If Arg(0) = "" OrElse Arg(1) = "" OrElse Arg(2) = "" OrElse Arg(3) = "" OrElse Arg(4) <> "" Then
                            Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err53") & "Row: " & row.ToString & " Col: " & col.ToString & ": " & FuncName)
                        Else
                            For i = 0 To 3
                                Arg(i) = Arg(i).Replace("M", "mod")
                                CalcA = New Calc(Arg(i), row, col, CKG)
                                ArgVal(i) = CalcA.CalcExp
                                CalcA = Nothing
                            Next
                            ' The four values are row1, col1, row2, col2 of two corners; only
                            ' those corners are compared with the calling cell before the bounds
                            ' check.
                            If (ArgVal(0) = row AndAlso ArgVal(1) = col) OrElse (ArgVal(2) = row AndAlso ArgVal(3) = col) Then
                                Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err048") & " Row: " &
                                                                             row.ToString & " Col: " & col.ToString & ": " & FuncName)
                            ElseIf ArgVal(0) >= CKG.Rows OrElse ArgVal(1) >= CKG.Cols OrElse ArgVal(2) >= CKG.Rows OrElse ArgVal(3) >= CKG.Cols _
                              OrElse ArgVal(0) < 0 OrElse ArgVal(1) < 0 OrElse ArgVal(2) < 0 OrElse ArgVal(3) < 0 Then
                                Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err54") &
                                        "Row: " & row.ToString & " Col: " & col.ToString & ": " & FuncName)
                            End If
                        End If
                    ' Unknown names fail here, before any argument is evaluated.
                    Case Else
                        Throw New Exceptions.InvalidAccessException(CKG.ResMan.GetString("Err55") &
                                        "Row: " & row.ToString & " Col: " & col.ToString & ": " & FuncName)
                End Select


                ' Cell and range arguments are converted with CInt, which rounds halves to even,
                ' e.g. 2.5 to 2.
                Select Case FuncName
                    Case "abs", "acos", "asin", "atan", "ceiling", "cos", "cosh", "exp", "floor", "log", "log10", "round", "sin", "sinh", "sqrt", "tan", "tanh", "truncate"
                        Return MathCalc(FuncName, ArgVal(0))
                    Case "atan2", "bigmul", "ieeeremainder", "pow"
                        Return MathCalc(FuncName, ArgVal(0), ArgVal(1))
                    Case "cell"
                        ' The numeric flag from Cell is not used here; a non-numeric or empty cell
                        ' reads as 0.
                        Return Cell(CInt(ArgVal(0)), CInt(ArgVal(1)), IsCellNum)
                    Case "sum"
                        Return Sum(CInt(ArgVal(0)), CInt(ArgVal(1)), CInt(ArgVal(2)), CInt(ArgVal(3)))
                    Case "average"
                        Return Average(CInt(ArgVal(0)), CInt(ArgVal(1)), CInt(ArgVal(2)), CInt(ArgVal(3)))
                    Case "max"
                        Return Max(CInt(ArgVal(0)), CInt(ArgVal(1)), CInt(ArgVal(2)), CInt(ArgVal(3)))
                    Case "min"
                        Return Min(CInt(ArgVal(0)), CInt(ArgVal(1)), CInt(ArgVal(2)), CInt(ArgVal(3)))
                    Case "stdiv"
                        Return StDiv(CInt(ArgVal(0)), CInt(ArgVal(1)), CInt(ArgVal(2)), CInt(ArgVal(3)))
                    Case "count"
                        Return Count(CInt(ArgVal(0)), CInt(ArgVal(1)), CInt(ArgVal(2)), CInt(ArgVal(3)))
                    Case Else
                        Throw New InvalidOperationException("An unexpected error has occured.")
                End Select
            End Function

            'Math============================================================================
            Private Function MathCalc(ByVal FunctionName As String, ByVal value As Double) As Double

                ' Maps the one-argument names onto System.Math; Math.Round rounds halves to the
                ' nearest even number, so round(2.5) is 2 and round(3.5) is 4.
                Select Case FunctionName
                    Case "abs"
                        Return Math.Abs(value)
                    Case "acos"
                        Return Math.Acos(value)
                    Case "asin"
                        Return Math.Asin(value)
                    Case "atan"
                        Return Math.Atan(value)
                    Case "ceiling"
                        Return Math.Ceiling(value)
                    Case "cos"
                        Return Math.Cos(value)
                    Case "cosh"
                        Return Math.Cosh(value)
                    Case "exp"
                        Return Math.Exp(value)
                    Case "floor"
                        Return Math.Floor(value)
                    Case "log"
                        Return Math.Log(value)
                    Case "log10"
                        Return Math.Log10(value)
                    Case "round"
                        Return Math.Round(value)
                    Case "sin"
                        Return Math.Sin(value)
                    Case "sinh"
                        Return Math.Sinh(value)
                    Case "sqrt"
                        Return Math.Sqrt(value)
                    Case "tan"
                        Return Math.Tan(value)
                    Case "tanh"
                        Return Math.Tanh(value)
                    Case "truncate"
                        Return Math.Truncate(value)
                    Case Else
                        Throw New InvalidOperationException("An unexpected error has occured.")
                End Select
            End Function

            ''' <summary>
            ''' bigmul converts both values with CInt, which throws OverflowException outside the
            ''' Int32 range, and returns their Int64 product as a Double.
            ''' </summary>
            Private Function MathCalc(ByVal FunctionName As String, ByVal value1 As Double, ByVal value2 As Double) As Double


                Select Case FunctionName
                    Case "atan2"
                        Return Math.Atan2(value1, value2)
                    Case "bigmul"
                        Return Math.BigMul(CInt(value1), CInt(value2))
                    Case "ieeeremainder"
                        Return Math.IEEERemainder(value1, value2)
                    Case "pow"
                        Return Math.Pow(value1, value2)
                    Case Else
                        Throw New InvalidOperationException("An unexpected error has occured.")
                End Select
            End Function

            ''' <summary>
            ''' Counts numeric cells in the inclusive rectangle; when row1 &gt; row2 or col1 &gt;
            ''' col2 the loops do not run and the count is 0.
            ''' </summary>
            Private Function Count(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Double
                Dim i As Integer
                Dim j As Integer
                Dim BlnIsNum As Boolean
                Dim countValue As Double = 0.0
                For i = row1 To row2
                    For j = col1 To col2
                        Me.Cell(i, j, BlnIsNum)
                        If BlnIsNum Then
                            countValue += 1
                        End If
                    Next
                Next
                Return countValue
            End Function
            ''' <summary>
            ''' Sample standard deviation over numeric cells, dividing by count minus 1; with one
            ''' numeric cell this is 0/0 and the result is NaN; formula cells read repeatedly are
            ''' computed only on the first read.
            ''' </summary>
            Private Function StDiv(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Double

                Dim total As Double = 0.0
                Dim val As Double
                Dim countValue As Double = Count(row1, col1, row2, col2)
                Dim averageValue As Double = Average(row1, col1, row2, col2)
                Dim i As Integer
                Dim j As Integer
                Dim BlnIsNum As Boolean
                For i = row1 To row2
                    For j = col1 To col2
                        val = Me.Cell(i, j, BlnIsNum)
                        If BlnIsNum Then
                            total += (val - averageValue) ^ 2
                        End If
                    Next
                Next
                Return Math.Sqrt(total / (countValue - 1))
            End Function
            ''' <summary>
            ''' found makes the first numeric cell the starting maximum, so a range holding only -5
            ''' and -2 yields -2 rather than the initial 0; with no numeric cell 0 is returned.
            ''' </summary>
            Private Function Max(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Double
                Dim i As Integer
                Dim j As Integer
                Dim BlnIsNum As Boolean
                Dim maxValue As Double = 0.0
                Dim val As Double = 0.0
                Dim found As Boolean = False
                For i = row1 To row2
                    For j = col1 To col2
                        val = Me.Cell(i, j, BlnIsNum)
                        If BlnIsNum AndAlso (Not found OrElse maxValue < val) Then
                            maxValue = val
                            found = True
                        End If
                    Next
                Next
                Return maxValue
            End Function
            ''' <summary>
            ''' Mirrors Max: the first numeric cell seeds the minimum, and 0 is returned when no
            ''' cell is numeric.
            ''' </summary>
            Private Function Min(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Double
                Dim i As Integer
                Dim j As Integer
                Dim BlnIsNum As Boolean
                Dim minValue As Double = 0.0
                Dim val As Double = 0.0
                Dim found As Boolean = False
                For i = row1 To row2
                    For j = col1 To col2
                        val = Me.Cell(i, j, BlnIsNum)
                        If BlnIsNum AndAlso (Not found OrElse minValue > val) Then
                            minValue = val
                            found = True
                        End If
                    Next
                Next
                Return minValue
            End Function
            Private Function Average(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Double
                ' Non-numeric cells add 0 to Sum and are not counted, so they drop out of the
                ' mean; with no numeric cell this is 0/0, which gives NaN for Double rather than
                ' an exception.
                Return Sum(row1, col1, row2, col2) / Count(row1, col1, row2, col2)
            End Function
            ''' <summary>
            ''' Adds every cell's value; Cell returns 0 for non-numeric cells, so the numeric flag
            ''' is not needed.
            ''' </summary>
            Private Function Sum(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Double
                Dim i As Integer
                Dim j As Integer
                Dim BlnIsNum As Boolean
                Dim sumValue As Double = 0.0
                For i = row1 To row2
                    For j = col1 To col2
                        sumValue += Me.Cell(i, j, BlnIsNum)
                    Next
                Next
                Return sumValue
            End Function
            ''' <summary>
            ''' Reads one cell's value, evaluating its formula on demand when the stored value is
            ''' empty, and reports through IsNum whether the text is numeric.
            ''' </summary>
            Private Function Cell(ByVal row1 As Integer, ByVal col1 As Integer, ByRef IsNum As Boolean) As Double

                Dim strValue As String
                Dim strExpression As String


                strValue = CKG.DicValue.GetValue(row1, col1)
                If strValue = "" Then

                    strExpression = CKG.DicValExpression.GetValue(row1, col1)
                    If strExpression <> "" Then
                        ' Recursion through referenced formulas happens here; each level adds to
                        ' NestWarning, which ends a chain that returns to a cell whose value was
                        ' cleared and is still being computed.
                        Dim calcA As Calc = New Calc(strExpression, row1, col1, CKG)
                        strValue = CStr(calcA.CalcExp)
                        calcA = Nothing
                    End If
                    ' A computed result is stored so later reads and Calculate's second pass do
                    ' not compute this cell again; a cell with neither value nor formula is
                    ' written back empty.
                    CKG.DicValue.Edit(row1, col1, strValue.ToString)

                End If
                ' IsNumeric and CDbl use the current culture, matching the CStr used when results
                ' are stored.
                If IsNumeric(strValue) Then
                    IsNum = True
                    Return CDbl(strValue)
                Else
                    IsNum = False
                    Return 0.0
                End If
            End Function
            'Eval===========================================================================
            Private Function Eval(ByVal Expression As String, ByVal isVBS As Boolean) As Double

                ' Script path: M goes back to mod, VBScript's modulo operator, and a new
                ' ScriptControl is created through late binding on every call.
                If isVBS Then
                    Expression = Expression.Replace("M", "mod")
                    Dim sc As Object
                    Dim t As Type

                    ' GetTypeFromProgID returns Nothing when the component is not registered;
                    ' CreateInstance then throws, which CalcExp reports as Err52.
                    t = System.Type.GetTypeFromProgID("MSScriptControl.ScriptControl")
                    sc = Activator.CreateInstance(t)
                    t.InvokeMember("Language", _
                                    Reflection.BindingFlags.SetProperty, _
                                    Nothing, _
                                    sc, _
                                    New Object() {"vbscript"})
                    ' The script result is converted with CDbl, so a non-numeric result also
                    ' throws here.
                    Return CDbl(t.InvokeMember("Eval", _
                                    Reflection.BindingFlags.InvokeMethod, _
                                    Nothing, _
                                    sc, _
                                    New Object() {Expression}))
                Else

                    ' All other formulas go to the ZenneRen helper's EvalCalc, with the text still
                    ' holding M where the formula had mod.
                    Return CkgKsFunc.EvalCalc(Expression)

                End If

            End Function
        End Class
    End Class
End Namespace

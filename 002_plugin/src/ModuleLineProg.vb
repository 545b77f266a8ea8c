''' <summary>
''' Models and solves linear and quadratic optimisation problems. LineProgVar and LineProgExpress
''' use operator overloads to build linear expressions, each a map from variable object to
''' coefficient plus a constant. LineProgSolver collects constraints and one objective. Solve then
''' works out which variables are known to be non-negative, gives every variable one or two solver
''' columns, and hands the columns, constraints and objective to the handle-based calls in
''' ModuleFun2; afterwards it writes each variable's value back. Callers create the solver, add
''' constraints, call SetMaxEpress, then Solve, read results and call Dispose. The module also
''' offers two randomised local searches over 0/1 vectors and QuadProgNLP, which turns a constrained
''' quadratic program into penalty terms for ClassNonOptimizer.
''' </summary>
Public Module ModuleLineProg
    ''' <summary>
    ''' Relation of a constraint. These Byte values travel unchanged into lineProg_AddConstraint, so
    ''' renumbering them changes what that call receives.
    ''' </summary>
    Public Enum LineProgEquation_E As Byte
        LessEqual_E = 0
        GreaterEqual_E = 1
        Equal_E = 2
        Less_E = 3
        Greater_E = 4
    End Enum
    ''' <summary>
    ''' Kind of a variable. GetAllVar copies this value into the per-column Byte array given to
    ''' lineProg_SetVarCount, once per column the variable owns.
    ''' </summary>
    Public Enum LineProgVar_E As Byte
        Float_E
        Integer_E
        Binary_E
    End Enum
    ''' <summary>
    ''' Solve compares the result of lineProg_Solve with these values. BestSolution_E triggers the
    ''' read-back of variable values, NoBoundary_E sets the maximum to +infinity, and every other
    ''' value sets it to -infinity.
    ''' </summary>
    Public Enum LineProgResType_E As Byte
        NoSolution_E = 0
        BestSolution_E = 1
        NoBoundary_E = 2
        Continue_E = 3
    End Enum

    ''' <summary>
    ''' One stored constraint. express is held by reference, so it is the caller's object, and
    ''' constant is the right-hand side the solver receives.
    ''' </summary>
    Private Class LineProgEqu  '约束等号
        Public express As LineProgExpress
        Public constant As Double '约束表达式中 常数项。
        Public equType As LineProgEquation_E '等于符号
    End Class

    ''' <summary>
    ''' A decision variable. value is written by Solve and read by CalcExpress and Value. The ids
    ''' are solver column positions that GetAllVar assigns.
    ''' </summary>
    Public Class LineProgVar 'lp变量
        Public type As LineProgVar_E = LineProgVar_E.Float_E

        Public value As Double = 0
        Public name As String = ""
        ''' <summary>
        ''' id1_ is the column of the variable, or of its positive part. id2_ stays -1 until
        ''' GetAllVar gives a free variable a second column for its negative part.
        ''' </summary>
        Private id1_ As Integer = 0
        Private id2_ As Integer = -1
        ''' <summary>
        ''' True means the variable is treated as non-negative and gets one column. False means its
        ''' value is rebuilt as column id1_ minus column id2_. NormVar rewrites this flag on every
        ''' Solve.
        ''' </summary>
        Private vIsOverZero_ As Boolean = False

        Public Sub New(Optional isOverZero As Boolean = False)
            type = LineProgVar_E.Float_E
            vIsOverZero_ = isOverZero
        End Sub
        ''' <summary>
        ''' This overload leaves vIsOverZero_ False, so a typed variable starts out free and needs
        ''' two columns unless NormVar or SetZero marks it non-negative.
        ''' </summary>
        Public Sub New(tp As LineProgVar_E)
            type = tp
        End Sub
        Public Function IsOverZero() As Boolean
            Return vIsOverZero_
        End Function
        ''' <summary>
        ''' The argument is the non-negative flag, not a value for the variable.
        ''' </summary>
        Public Sub SetZero(isOverZero As Boolean)
            vIsOverZero_ = isOverZero
        End Sub
        Public Sub SetId1(id As Integer)
            id1_ = id
        End Sub
        Public Sub SetId2(id As Integer)
            id2_ = id
        End Sub
        Public Function GetId1() As Integer
            Return id1_
        End Function
        Public Function GetId2() As Integer
            Return id2_
        End Function
        ''' <summary>
        ''' Each product builds a new expression with one term and no constant, so 3 * v and v * 3
        ''' both give {v: 3}.
        ''' </summary>
        Public Overloads Shared Operator *(ByVal x As LineProgVar, ByVal y As Double) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            express.mapExpress.Add(x, y)
            Return express
        End Operator
        Public Overloads Shared Operator *(ByVal x As Double, ByVal y As LineProgVar) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            express.mapExpress.Add(y, x)
            Return express
        End Operator
        ''' <summary>
        ''' Stores the reciprocal as the coefficient, so v / 4 gives {v: 0.25}. Under Double
        ''' arithmetic a zero divisor gives an infinite coefficient.
        ''' </summary>
        Public Overloads Shared Operator /(ByVal x As LineProgVar, ByVal y As Double) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            express.mapExpress.Add(x, 1 / y)
            Return express
        End Operator
        ''' <summary>
        ''' Adding a number gives coefficient 1 and makes the number the constant, so v + 3 gives
        ''' {v: 1} with constant 3.
        ''' </summary>
        Public Overloads Shared Operator +(ByVal x As LineProgVar, ByVal y As Double) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            express.mapExpress.Add(x, 1)
            express.constant = y
            Return express
        End Operator
        Public Overloads Shared Operator +(ByVal x As Double, ByVal y As LineProgVar) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            express.mapExpress.Add(y, 1)
            express.constant = x
            Return express
        End Operator
        Public Overloads Shared Operator -(ByVal x As LineProgVar, ByVal y As Double) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            express.mapExpress.Add(x, 1)
            express.constant = -y
            Return express
        End Operator
        ''' <summary>
        ''' Gives the variable coefficient -1 and keeps the number as the constant, so 5 - v gives
        ''' {v: -1} with constant 5.
        ''' </summary>
        Public Overloads Shared Operator -(ByVal x As Double, ByVal y As LineProgVar) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            express.mapExpress.Add(y, -1)
            express.constant = x
            Return express
        End Operator
        ''' <summary>
        ''' Copies y into a new map, so y is left unchanged, then merges x into it. v + (2*v + 1)
        ''' gives {v: 3} with constant 1. Keys compare by object reference, so two different
        ''' variables with the same name stay separate terms.
        ''' </summary>
        Public Overloads Shared Operator +(ByVal x As LineProgVar, ByVal y As LineProgExpress) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of LineProgVar, Double) In y.mapExpress
                express.mapExpress.Add(item.Key, item.Value)
            Next
            express.constant = y.constant
            If express.mapExpress.ContainsKey(x) = True Then
                express.mapExpress(x) += 1
            Else
                express.mapExpress.Add(x, 1)
            End If
            Return express
        End Operator
        Public Overloads Shared Operator +(ByVal x As LineProgExpress, ByVal y As LineProgVar) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of LineProgVar, Double) In x.mapExpress
                express.mapExpress.Add(item.Key, item.Value)
            Next
            express.constant = x.constant
            If express.mapExpress.ContainsKey(y) = True Then
                express.mapExpress(y) += 1
            Else
                express.mapExpress.Add(y, 1)
            End If
            Return express
        End Operator
        ''' <summary>
        ''' Negates every term and the constant of y, then adds +1 for x. v - (2*v + 4) gives {v:
        ''' -1} with constant -4.
        ''' </summary>
        Public Overloads Shared Operator -(ByVal x As LineProgVar, ByVal y As LineProgExpress) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of LineProgVar, Double) In y.mapExpress
                express.mapExpress.Add(item.Key, -item.Value)
            Next
            express.constant = -y.constant
            If express.mapExpress.ContainsKey(x) = True Then
                express.mapExpress(x) += 1
            Else
                express.mapExpress.Add(x, 1)
            End If
            Return express
        End Operator
        ''' <summary>
        ''' Lowers an existing coefficient by one. A coefficient that reaches 0 stays in the map as
        ''' a zero term, and GetMulParam will still send it to the solver.
        ''' </summary>
        Public Overloads Shared Operator -(ByVal x As LineProgExpress, ByVal y As LineProgVar) As LineProgExpress
            Dim express As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of LineProgVar, Double) In x.mapExpress
                express.mapExpress.Add(item.Key, item.Value)
            Next
            express.constant = x.constant
            If express.mapExpress.ContainsKey(y) = True Then
                express.mapExpress(y) -= 1
            Else
                express.mapExpress.Add(y, -1)
            End If
            Return express
        End Operator
    End Class
    ''' <summary>
    ''' A linear form: the sum of coefficient times variable, plus constant. Every operator here
    ''' returns a new instance and none copies type, so a computed expression always carries
    ''' LessEqual_E until the caller sets type.
    ''' </summary>
    Public Class LineProgExpress '表达式
        Public mapExpress As New Dictionary(Of LineProgVar, Double)          ' 常数项，目标函数在这一项是没用的，等号的时候，表示等号右边的数。表示右边的等号
        Public constant As Double = 0
        Public type As LineProgEquation_E = LineProgEquation_E.LessEqual_E   '当表达式左边的数，那么标志是表达式左边的等号。
        ''' <summary>
        ''' Uses each variable's current value, so the result only means something after Solve or
        ''' the caller has set those values. Value computes the same sum.
        ''' </summary>
        Public Function CalcExpress() As Double
            Dim value As Double = constant
            For Each item As KeyValuePair(Of LineProgVar, Double) In mapExpress
                value += item.Key.value * item.Value
            Next
            Return value
        End Function
        ''' <summary>
        ''' Renders the expression as text. Constant 3 with {x: 1, y: -2} gives "3+x-2*y". The
        ''' constant is left out when needConst is False or its size is at most 1e-14, and
        ''' coefficients within 1e-14 of 1 or -1 are written without a number. With no terms the
        ''' result is only the constant.
        ''' </summary>
        Public Function GetStrExpress(Optional needConst As Boolean = True) As String
            Dim sb As New System.Text.StringBuilder
            If mapExpress.Count = 0 Then
                Return constant.ToString()
            Else
                Dim haveAddOne As Boolean = False
                If needConst = True AndAlso Math.Abs(constant) > 0.00000000000001 Then
                    sb.Append(constant.ToString())
                    haveAddOne = True
                End If
                For Each item As KeyValuePair(Of LineProgVar, Double) In mapExpress
                    ' A negative coefficient prints its own minus sign through ToString, so no "+"
                    ' separator is written before it.
                    If item.Value < 0 Then
                        If Math.Abs(item.Value + 1) < 0.00000000000001 Then
                            sb.Append("-" + item.Key.name)
                        Else
                            sb.Append(item.Value.ToString() + "*" + item.Key.name)
                        End If
                    Else
                        ' haveAddOne records that something is already written, so a "+" is placed
                        ' only between items, never at the start.
                        If haveAddOne = True Then
                            sb.Append("+")
                        End If
                        If Math.Abs(item.Value - 1) < 0.00000000000001 Then
                            sb.Append(item.Key.name)
                        Else
                            sb.Append(item.Value.ToString() + "*" + item.Key.name)
                        End If
                    End If
                    haveAddOne = True
                Next
                If haveAddOne = False Then
                    Return "0"
                Else
                    Return sb.ToString()
                End If
            End If
        End Function
        ''' <summary>
        ''' Turns a strict inequality into a non-strict one by moving the bound by one. The shift
        ''' only applies when type is Less_E or Greater_E, the constant is whole to within 1e-16,
        ''' and every term is on an Integer_E or Binary_E variable with a whole coefficient. For
        ''' example 2*a + b with a and b integers, constant 5 and Less_E returns 4, because 2a + b
        ''' &lt; 5 holds exactly when 2a + b &lt;= 4.
        ''' </summary>
        Public Function GetNormConst() As Double
            ' Visual Basic And binds tighter than Or, so this reads as (type is neither Less_E nor
            ' Greater_E) Or (constant is not whole).
            If type <> LineProgEquation_E.Less_E And type <> LineProgEquation_E.Greater_E Or Math.Abs(constant - Math.Round(constant)) > 0.0000000000000001 Then
                Return constant
            End If
            For Each item As KeyValuePair(Of LineProgVar, Double) In mapExpress
                If item.Key.type = LineProgVar_E.Binary_E Or item.Key.type = LineProgVar_E.Integer_E Then '这些才有意义调整右边的常数。
                    If Math.Abs(Math.Round(item.Value) - item.Value) > 0.0000000000000001 Then
                        Return constant
                    End If
                Else '其他情况表达式连续的
                    ' A single continuous term means the left side can take values between whole
                    ' numbers, so a shift by one would not be equivalent. The constant is returned
                    ' as it is.
                    Return constant
                End If
            Next
            ' An expression with no terms passes the loop and is still shifted.
            If type = LineProgEquation_E.Less_E Then
                Return constant - 1
            End If

            Return constant + 1

        End Function
        ''' <summary>
        ''' Returns True when the expression has no terms.
        ''' </summary>
        Public Function AllVarIsType(tp As LineProgVar_E) As Boolean
            For Each item As KeyValuePair(Of LineProgVar, Double) In mapExpress
                If item.Key.type <> tp Then
                    Return False
                End If
            Next
            Return True
        End Function
        Public Function Value() As Double
            Dim v As Double = constant
            For Each item As KeyValuePair(Of LineProgVar, Double) In mapExpress
                v += item.Key.value * item.Value
            Next
            Return v
        End Function
        ''' <summary>
        ''' Flattens the terms into parallel id and coefficient arrays for the ModuleFun2 calls. A
        ''' free variable adds two entries, (id1, m) and (id2, -m), because its value is column id1
        ''' minus column id2. Free a on columns 0,1 with coefficient 3 and non-negative b on column
        ''' 2 with -1 give ids [0,1,2] and muls [3,-3,-1]. The constant is not included, and the ids
        ''' are only valid after GetAllVar.
        ''' </summary>
        Public Sub GetMulParam(ByRef varId As Integer(), ByRef varMul As Double())
            Dim listId As List(Of Integer) = New List(Of Integer)
            Dim listMul As List(Of Double) = New List(Of Double)
            For Each item As KeyValuePair(Of LineProgVar, Double) In mapExpress
                listId.Add(item.Key.GetId1())
                listMul.Add(item.Value)
                If item.Key.IsOverZero() = False Then
                    listId.Add(item.Key.GetId2())
                    listMul.Add(-item.Value)
                End If
            Next
            varId = listId.ToArray()
            varMul = listMul.ToArray()
        End Sub

        ''' <summary>
        ''' Copies the terms and shifts only the constant, so (2*v + 1) + 3 gives {v: 2} with
        ''' constant 4.
        ''' </summary>
        Public Overloads Shared Operator +(ByVal x As LineProgExpress, ByVal y As Double) As LineProgExpress
            Dim z As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In x.mapExpress
                z.mapExpress.Add(item.Key, item.Value)
            Next
            z.constant = x.constant + y
            Return z
        End Operator
        Public Overloads Shared Operator +(ByVal x As Double, ByVal y As LineProgExpress) As LineProgExpress
            Dim z As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In y.mapExpress
                z.mapExpress.Add(item.Key, item.Value)
            Next
            z.constant = y.constant + x
            Return z
        End Operator
        Public Overloads Shared Operator -(ByVal x As LineProgExpress, ByVal y As Double) As LineProgExpress
            Dim z As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In x.mapExpress
                z.mapExpress.Add(item.Key, item.Value)
            Next
            z.constant = x.constant - y
            Return z
        End Operator
        ''' <summary>
        ''' Negates every term of y and gives constant x minus y's constant, so 10 - (2*v + 1) gives
        ''' {v: -2} with constant 9.
        ''' </summary>
        Public Overloads Shared Operator -(ByVal x As Double, ByVal y As LineProgExpress) As LineProgExpress
            Dim z As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In y.mapExpress
                z.mapExpress.Add(item.Key, -item.Value)
            Next
            z.constant = x - y.constant
            Return z
        End Operator
        ''' <summary>
        ''' Starts from x and subtracts each term of y, merging shared variables. A coefficient can
        ''' reach 0 and stay in the map as a term.
        ''' </summary>
        Public Overloads Shared Operator -(ByVal x As LineProgExpress, ByVal y As LineProgExpress) As LineProgExpress
            Dim z As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In x.mapExpress
                z.mapExpress.Add(item.Key, item.Value)
            Next
            z.constant = x.constant - y.constant
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In y.mapExpress
                If z.mapExpress.ContainsKey(item.Key) = True Then
                    z.mapExpress(item.Key) -= item.Value
                Else
                    z.mapExpress.Add(item.Key, -item.Value)
                End If
            Next
            Return z
        End Operator
        ''' <summary>
        ''' Scales the constant along with every coefficient. Multiplying by 0 keeps all terms, each
        ''' with coefficient 0.
        ''' </summary>
        Public Overloads Shared Operator *(ByVal x As LineProgExpress, ByVal y As Double) As LineProgExpress
            Dim z As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In x.mapExpress
                z.mapExpress.Add(item.Key, item.Value * y)
            Next
            z.constant = x.constant * y
            Return z
        End Operator
        Public Overloads Shared Operator *(ByVal x As Double, ByVal y As LineProgExpress) As LineProgExpress
            Dim z As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In y.mapExpress
                z.mapExpress.Add(item.Key, item.Value * x)
            Next
            z.constant = y.constant * x
            Return z
        End Operator
        Public Overloads Shared Operator /(ByVal x As LineProgExpress, ByVal y As Double) As LineProgExpress
            Dim z As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In x.mapExpress
                z.mapExpress.Add(item.Key, item.Value / y)
            Next
            z.constant = x.constant / y
            Return z
        End Operator
        ''' <summary>
        ''' Sums coefficients of variables both sides share and adds the terms only one side has.
        ''' Neither operand is changed.
        ''' </summary>
        Public Overloads Shared Operator +(ByVal x As LineProgExpress, ByVal y As LineProgExpress) As LineProgExpress
            Dim z As LineProgExpress = New LineProgExpress()
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In x.mapExpress
                z.mapExpress.Add(item.Key, item.Value)
            Next
            z.constant = x.constant + y.constant
            For Each item As KeyValuePair(Of ModuleLineProg.LineProgVar, Double) In y.mapExpress
                If z.mapExpress.ContainsKey(item.Key) = True Then
                    z.mapExpress(item.Key) += item.Value
                Else
                    z.mapExpress.Add(item.Key, item.Value)
                End If
            Next
            Return z
        End Operator
    End Class

    ''' <summary>
    ''' Collects constraints and an objective, then on Solve maps them to solver columns and reads
    ''' the solution back. Constraints and the objective are kept by reference until Solve, so
    ''' changes the caller makes to those expressions before Solve are included.
    ''' </summary>
    Public Class LineProgSolver
        ''' <summary>
        ''' Handle from lineProg_CreateSolver. It is used by every solver call and released by
        ''' Dispose.
        ''' </summary>
        Dim handle_ As IntPtr
        Private vecEqu_ As List(Of LineProgEqu)
        Private maxExpress_ As LineProgExpress
        Private var_ As HashSet(Of LineProgVar)
        Private maxValue_ As Double
        ''' <summary>
        ''' realVarNum_ is the number of solver columns. It counts one per non-negative variable and
        ''' two per free one, and it sizes the array GetVar reads back.
        ''' </summary>
        Private realVarNum_ As Integer
        Public Sub New()
            vecEqu_ = New List(Of LineProgEqu)
            var_ = New HashSet(Of LineProgVar)
            ' GetMaxValue returns -infinity until a Solve has succeeded.
            maxValue_ = Double.NegativeInfinity
            realVarNum_ = 0
            handle_ = ModuleFun2.lineProg_CreateSolver()
        End Sub
        ''' <summary>
        ''' Adds f tp constant with f's own constant moved to the right side, so (x + 2) &lt;= 5 is
        ''' stored with right-hand side 3. Less_E and Greater_E are kept as given here, with no
        ''' normalisation.
        ''' </summary>
        Public Sub AddConstraint(ByRef f As LineProgExpress, tp As LineProgEquation_E, constant As Double)
            Dim item As LineProgEqu = New LineProgEqu
            item.equType = tp
            item.express = f
            item.constant = constant - f.constant
            vecEqu_.Add(item)
        End Sub
        ''' <summary>
        ''' In this overload f's own constant is the bound. Less_E and Greater_E are stored as their
        ''' non-strict forms, and GetNormConst moves the bound by one when the data allow it. When
        ''' it does not, the strict relation is kept with the same bound.
        ''' </summary>
        Public Sub AddConstraint(ByRef f As LineProgExpress, tp As LineProgEquation_E)
            Dim item As LineProgEqu = New LineProgEqu
            If tp = LineProgEquation_E.Less_E Then
                item.equType = LineProgEquation_E.LessEqual_E
            ElseIf tp = LineProgEquation_E.Greater_E Then
                item.equType = LineProgEquation_E.GreaterEqual_E
            Else
                item.equType = tp
            End If

            item.express = f
            item.constant = f.GetNormConst()
            vecEqu_.Add(item)
            Return
        End Sub
        ''' <summary>
        ''' Adds a bound on a single variable with coefficient 1, so AddConstraint(v,
        ''' GreaterEqual_E, 0) stores v &gt;= 0. NormVar can later use it to mark v non-negative.
        ''' </summary>
        Public Sub AddConstraint(ByRef f As LineProgVar, tp As LineProgEquation_E, constant As Double)
            Dim item As LineProgEqu = New LineProgEqu
            item.equType = tp
            item.express = New LineProgExpress
            item.express.mapExpress.Add(f, 1)
            item.constant = constant
            vecEqu_.Add(item)
        End Sub

        ''' <summary>
        ''' Keeps a reference to the objective. Its constant is not sent to the solver; Solve adds
        ''' it back to the reported maximum.
        ''' </summary>
        Public Sub SetMaxEpress(ByRef f As LineProgExpress)
            maxExpress_ = f
        End Sub

        ''' <summary>
        ''' Looks only at constraints with one term and uses each to decide whether that variable
        ''' can be given one non-negative column. The flag lives on the shared variable object, so a
        ''' later constraint in the list overwrites what an earlier one set. A variable with no
        ''' single-term constraint keeps its constructor or SetZero flag.
        ''' </summary>
        Private Sub NormVar()
            For Each item As LineProgEqu In vecEqu_
                If item.express.mapExpress.Count = 1 Then
                    Dim v As LineProgVar = item.express.mapExpress.ElementAt(0).Key
                    Dim m As Double = item.express.mapExpress.ElementAt(0).Value
                    ' m*v <= c with m < 0 means v >= c/m, and c/m is at least 0 exactly when c <=
                    ' 0. For example -2v <= -4 gives v >= 2, so the variable is marked
                    ' non-negative. With m > 0 the constraint gives no lower bound and the flag is
                    ' left alone.
                    If item.equType = LineProgEquation_E.LessEqual_E Or item.equType = LineProgEquation_E.Less_E Then
                        If m < 0 Then
                            If (-item.constant) < 0 Then
                                v.SetZero(False) '不需要变量为0.
                            Else
                                v.SetZero(True)
                            End If
                        End If
                    ElseIf item.equType = LineProgEquation_E.GreaterEqual_E Or item.equType = LineProgEquation_E.Greater_E Then
                        ' m*v >= c with m > 0 means v >= c/m. The variable is marked non-negative
                        ' when c >= 0, for example 3v >= 6. A negative c allows negative values,
                        ' so the variable stays free.
                        If m > 0 Then
                            If item.constant < 0 Then
                                v.SetZero(False) '不需要变量为0.
                            Else
                                v.SetZero(True)
                            End If
                        End If
                    Else '等于式子
                        ' An equality fixes v = c/m. That value is also written into v.value, and
                        ' its sign decides the flag: 2v = -4 gives -2, so v stays free.
                        v.value = item.constant / m
                        If v.value < 0 Then
                            v.SetZero(False) '不需要变量为0.
                        Else
                            v.SetZero(True)
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' With no objective, or one without terms, Solve returns NoSolution_E without calling the
        ''' ModuleFun2 solver.
        ''' </summary>
        Public Function Solve() As LineProgResType_E
            If maxExpress_ Is Nothing Then
                Return LineProgResType_E.NoSolution_E
            End If
            If maxExpress_.mapExpress.Count = 0 Then
                Return LineProgResType_E.NoSolution_E
            End If
            ' The order matters. NormVar fixes the flags that decide how many columns each
            ' variable takes. GetAllVar assigns the column ids. The two push steps then read those
            ' ids through GetMulParam.
            NormVar()
            GetAllVar()
            AddConstraint()
            AddMaxExpress()
            Dim result As LineProgResType_E = ModuleFun2.lineProg_Solve(handle_)
            If result = LineProgResType_E.BestSolution_E Then
                GetVar()
                ' The objective's constant never reached the solver, so it is added to the
                ' returned maximum here.
                maxValue_ = maxExpress_.constant + ModuleFun2.lineProg_GetMaxValue(handle_)
            Else

                ' On any result other than BestSolution_E the variable values are left as they
                ' were. Continue_E and NoSolution_E both report -infinity.
                If result = LineProgResType_E.NoBoundary_E Then
                    maxValue_ = Double.PositiveInfinity
                Else
                    maxValue_ = Double.NegativeInfinity
                End If
            End If
            Return result
        End Function
        Public Function GetMaxValue() As Double
            Return maxValue_
        End Function
        ''' <summary>
        ''' Rebuilds each variable from the column vector. With x = [3, 1, 5], a free variable on
        ''' columns 0 and 1 gets 3 - 1 = 2 and a non-negative one on column 2 gets 5.
        ''' </summary>
        Private Sub GetVar()
            If realVarNum_ < 1 Then
                Return
            End If
            Dim x As Double() = New Double(realVarNum_ - 1) {}
            ' Only the first element is passed by reference; the array is sized to realVarNum_ so
            ' every id1 and id2 indexes inside it.
            ModuleFun2.lineProg_GetVar(handle_, x(0))
            For Each item As LineProgVar In var_
                If item.IsOverZero() = True Then
                    item.value = x(item.GetId1())
                Else
                    item.value = x(item.GetId1()) - x(item.GetId2())
                End If
            Next
        End Sub
        ''' <summary>
        ''' Gathers every variable that appears in a constraint or the objective into a HashSet,
        ''' which drops repeats by object reference. It then counts the columns and numbers them
        ''' from 0.
        ''' </summary>
        Private Sub GetAllVar()
            var_.Clear()
            Dim varNum As Integer = 0
            For Each item As LineProgEqu In vecEqu_
                For Each item2 As KeyValuePair(Of LineProgVar, Double) In item.express.mapExpress
                    var_.Add(item2.Key)
                Next
            Next
            For Each item As KeyValuePair(Of LineProgVar, Double) In maxExpress_.mapExpress
                var_.Add(item.Key)
            Next
            varNum = 0
            ' Free a and non-negative b give varNum = 2 + 1 = 3 columns.
            For Each v As LineProgVar In var_
                If v.IsOverZero() = True Then '不需要分成大于0， 小于0.
                    varNum += 1 '只记录了大于0的情况。
                Else
                    varNum += 2  '记录了大于0 和 小于0 2种情况。
                End If
            Next
            realVarNum_ = varNum
            varNum -= 1
            Dim currId As Integer = 0
            ' tp has varNum + 1 entries, one per column. Solve has already checked that the
            ' objective has a term, so there is at least one column and tp(0) exists.
            Dim tp As Byte() = New Byte(varNum) {}
            ' Walks the same HashSet in the same order as the counting loop with nothing changed
            ' in between, so ids run from 0 to realVarNum_ - 1. A free variable gets two adjacent
            ' ids, both tagged with its type: a on 0 and 1, b on 2, and tp becomes [a.type,
            ' a.type, b.type].
            For Each item As LineProgVar In var_
                If item.IsOverZero() = True Then '不需要分成大于0， 小于0.
                    item.SetId1(currId)
                    tp(currId) = item.type
                    currId += 1 '只记录了大于0的情况。
                Else
                    item.SetId1(currId)
                    tp(currId) = item.type
                    currId += 1 '只记录了大于0的情况。
                    item.SetId2(currId)
                    tp(currId) = item.type
                    currId += 1  '记录了大于0 和 小于0 2种情况。
                End If
            Next
            ' At this point currId equals realVarNum_.
            ModuleFun2.lineProg_SetVarCount(handle_, tp(0), currId) '设置变量数据。
            Return
        End Sub
        ''' <summary>
        ''' Sends the constraints in insertion order, one call each. GetMulParam replaces the
        ''' one-element arrays on every pass. A constraint whose expression has no terms yields
        ''' empty arrays, and id(0) then raises IndexOutOfRangeException.
        ''' </summary>
        Private Sub AddConstraint()
            Dim id As Integer() = New Integer(0) {}

            Dim mul As Double() = New Double(0) {}
            For Each item As LineProgEqu In vecEqu_
                item.express.GetMulParam(id, mul)
                ModuleFun2.lineProg_AddConstraint(handle_, id(0), mul(0), mul.Length, item.equType, item.constant)
            Next
        End Sub
        ''' <summary>
        ''' Sends the objective the same way as a constraint. Its constant is left out here and
        ''' added back in Solve.
        ''' </summary>
        Private Sub AddMaxExpress()
            Dim id As Integer() = New Integer(0) {}
            Dim mul As Double() = New Double(0) {}
            maxExpress_.GetMulParam(id, mul)
            ModuleFun2.lineProg_SetMaxExpress(handle_, id(0), mul(0), mul.Length)
        End Sub
        ''' <summary>
        ''' Zeroing the handle makes a second Dispose do nothing; the solver cannot be used after
        ''' it.
        ''' </summary>
        Public Sub Dispose()
            If handle_ <> IntPtr.Zero Then
                api_FreeHandle(handle_)
                handle_ = IntPtr.Zero
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds a handle from quadProg_createSolver that Dispose releases.
    ''' </summary>
    Public Class QuadProgSolver
        Dim handle_ As IntPtr
        Dim varSize_ As Integer
        Public Sub New()
            handle_ = ModuleFun2.quadProg_createSolver()
        End Sub
        Public Sub Dispose()
            If handle_ <> IntPtr.Zero Then
                api_FreeHandle(handle_)
                handle_ = IntPtr.Zero
            End If
        End Sub
        Public Sub AddConstraint(ByRef f As ClassOptTool.OptConstraint)

        End Sub
        Public Sub SetMaxExpress(ByRef f As ClassOptTool.OptConstraint)

        End Sub
    End Class


    ''' <summary>
    ''' One 0/1 variable in the local searches below. zero True means the variable is 0 in the
    ''' current trial point, and best holds the saved point with the same meaning.
    ''' </summary>
    Private Class Int01_UDP_Var_t ' 变量
        Public index As Integer '变量id号
        Public zero As Boolean '变量等于0.
        Public best As Boolean ' 是否最优值
        ''' <summary>
        ''' Change in the objective, and in LineProg01_DP also the penalty, if the variable went
        ''' from 0 to 1 with the others held. sum and GRAD_VARS rebuild it.
        ''' </summary>
        Public dx As Double
    End Class
    ''' <summary>
    ''' One term mul * xi * xj. When xi and xj are the same variable it is a linear term, since x *
    ''' x = x for a 0/1 value.
    ''' </summary>
    Private Class Int01_UDP_Pair_t ' 变量乘积。
        Public mul As Double '系数
        Public xi As Int01_UDP_Var_t
        Public xj As Int01_UDP_Var_t
        Public is_the_same As Boolean '是否是平方项
    End Class
    ''' <summary>
    ''' Used for the objective, where items are quadratic pairs and sum is the last computed value.
    ''' Also used for each constraint row, where items hold one pair per nonzero coefficient with
    ''' only xi set, and b and equ give the right side.
    ''' </summary>
    Private Class Int01_DP_Express_t
        Public sum As Double
        Public items As New ArrayList     '每项都是 二次型的 乘法数对。
        Public map As New Dictionary(Of Int01_UDP_Var_t, ArrayList)        '每个变量 共有 的乘积，待添加。
        Public b As Double '常数项
        Public equ As Boolean '等号        
    End Class



    ''' <summary>
    ''' Minimises x'Qx + c'x over x in {0,1}^n with random restarts, gradient-sign flips and greedy
    ''' single flips. It writes the best point found into x and returns its value. n comes from
    ''' x.Length, so Q must be at least n by n and c at least n long. The same seed gives the same
    ''' run.
    ''' </summary>
    Public Function LineProg01_UDP(ByRef Q As Double(,), ByRef c As Double(), ByRef x As Double(), seed As Integer) As Double
        Dim i As Integer
        Dim imax As Integer = x.Length - 1
        Dim items As New ArrayList
        Dim i_vars As New ArrayList
        Dim map As New Dictionary(Of Int01_UDP_Var_t, ArrayList) '每个变量共有的乘积项。
        Dim d As Double
        Dim p As Double
        ' N_iters serves as both the restart bound and the inner pass bound. Both loops start at
        ' 0, so each runs 17 times.
        Const N_iters As Integer = 16
        For i = 0 To imax
            Dim newVar As New Int01_UDP_Var_t()
            newVar.index = i
            newVar.zero = False
            newVar.best = False
            i_vars.Add(newVar)
            map.Add(newVar, New ArrayList)
        Next
        For i = 0 To imax
            ' Because x * x = x on 0/1 values, the diagonal of Q and the linear term merge: Q(i,i)
            ' = 2 with c(i) = -3 gives coefficient -1.
            d = Q(i, i) + c(i)
            If Math.Abs(d) > 0.0000000000000001 Then
                Dim pair As New Int01_UDP_Pair_t
                pair.mul = d
                pair.xi = i_vars(i)
                pair.xj = i_vars(i)
                pair.is_the_same = True
                items.Add(pair)
                map(i_vars(i)).Add(pair)
            End If
            For j As Integer = i + 1 To imax
                ' x_i * x_j is symmetric, so both triangle entries fold into one pair: Q(0,1) = 1
                ' and Q(1,0) = 3 give 4. Sums of size 1e-16 or less are dropped.
                d = Q(i, j) + Q(j, i)
                If Math.Abs(d) > 0.0000000000000001 Then
                    Dim pair As New Int01_UDP_Pair_t
                    pair.mul = d
                    pair.xi = i_vars(i)
                    pair.xj = i_vars(j)
                    pair.is_the_same = False
                    items.Add(pair)
                    map(i_vars(i)).Add(pair)
                    map(i_vars(j)).Add(pair)
                End If
            Next
        Next
        ' Returns the objective at the current zero flags and rebuilds every dx. With pairs (0,0,
        ' -1) and (0,1, 4) at x = [1,1], r = 3, dx0 = -1 + 4 = 3 and dx1 = 4, so setting either
        ' variable to 0 lowers the value.
        Dim sum As Func(Of Double) =
            Function() As Double
                Dim r As Double = 0.0
                For Each item As Int01_UDP_Pair_t In items
                    If item.xi.zero = False And item.xj.zero = False Then
                        r += item.mul
                    End If
                Next
                ' dx is built with +=, so it has to be cleared first.
                For Each item As Object In i_vars
                    item.dx = 0
                Next

                For Each item As Int01_UDP_Pair_t In items
                    If item.is_the_same = True Then
                        item.xi.dx += item.mul
                    Else
                        If item.xj.zero = False Then
                            item.xi.dx += item.mul
                        End If
                        If item.xi.zero = False Then
                            item.xj.dx += item.mul
                        End If
                    End If
                Next
                Return r
            End Function
        ' Tries each variable once, in dictionary order, on the saved best point. The variable's
        ' flag is kept flipped only if the sum of its pair terms strictly drops, and p is lowered
        ' by that drop. A variable whose only term is a linear 5 and which is currently 1 gives
        ' ssmi = 5 and sspi = 0, so it is set to 0 and p falls by 5.
        Dim try_to_update_with_i As Func(Of Boolean) =
            Function() As Boolean
                Dim usedful As Boolean = False
                For Each item As KeyValuePair(Of Int01_UDP_Var_t, ArrayList) In map
                    Dim ssmi As Double = 0.0
                    '删除原因的乘积项。
                    For Each yitem As Int01_UDP_Pair_t In item.Value
                        If yitem.xi.best = False And yitem.xj.best = False Then
                            ssmi += yitem.mul
                        End If
                    Next

                    item.Key.best = Not item.Key.best
                    Dim sspi As Double = 0.0
                    For Each yitem As Int01_UDP_Pair_t In item.Value
                        If yitem.xi.best = False And yitem.xj.best = False Then
                            sspi += yitem.mul
                        End If
                    Next
                    ' Ties are undone, so only strict gains count as progress.
                    If sspi >= ssmi Then
                        item.Key.best = Not item.Key.best
                    Else
                        usedful = True
                        p += (sspi - ssmi)
                    End If
                Next

                ' Copies the improved saved point into the trial point, so the next sum call
                ' measures it and refreshes dx.
                If usedful = True Then
                    For Each item As Int01_UDP_Var_t In i_vars
                        item.zero = item.best
                    Next
                End If
                Return usedful
            End Function
        Dim updated As Boolean = False
        Dim s As Double = 1.0E+300
        Dim rand As New Random(seed)
        ' Each restart draws a random start in which a variable is 0 with chance 127/256. The
        ' saved point starts equal to the trial point.
        For iter As Integer = 0 To N_iters
            For Each item As Int01_UDP_Var_t In i_vars
                item.zero = (rand.Next(0, 256) > 128)
                item.best = item.zero
            Next
            ' p is the value of the saved point. The greedy closure changes it as well.
            p = sum()
            While True
                For i = 0 To N_iters
                    updated = False
                    For Each item As Int01_UDP_Var_t In i_vars
                        ' Flips every variable whose dx passes the 0.01/n threshold in the
                        ' lowering direction, all in one pass. Because the flips are made together
                        ' the new value can be higher, which d <= p below checks.
                        If item.dx >= 0.01 / (imax + 1) And item.zero = False Then
                            item.zero = True
                            updated = True
                        ElseIf item.dx <= -0.01 / (imax + 1) And item.zero = True Then
                            item.zero = False
                            updated = True
                        End If
                    Next
                    ' With no gradient flip left, the greedy pass is tried. If that finds nothing
                    ' either, the point is a local minimum and the pass loop ends.
                    If updated = False Then
                        If try_to_update_with_i() = False Then
                            Exit For
                        End If
                        ' The greedy pass changed the trial point, so dx is rebuilt. Setting i = 0
                        ' resets the pass counter; Next then makes it 1.
                        sum()
                        i = 0
                    Else
                        ' A worse value (d > p) keeps the flipped point as the current trial but
                        ' does not replace the saved one.
                        d = sum()
                        If d <= p Then
                            ' An equal value on a point identical to the saved one means no
                            ' movement, so the greedy pass is asked to break the stall.
                            If Math.Abs(p - d) < 0.0000000000000001 Then
                                Dim sn As Boolean = True
                                For Each item As Int01_UDP_Var_t In i_vars
                                    If item.best <> item.zero Then
                                        sn = False
                                        Exit For
                                    End If
                                Next
                                If sn = True Then
                                    If try_to_update_with_i() = False Then
                                        Exit For
                                    End If
                                    sum()
                                    i = 0
                                    Continue For
                                End If
                            Else
                                p = d
                            End If
                            ' Accepts the trial point as the new saved point and resets the pass
                            ' counter.
                            i = 0
                            For Each item As Int01_UDP_Var_t In i_vars
                                item.best = item.zero
                            Next
                        End If
                    End If
                Next
                ' A For loop that runs through leaves i at N_iters + 1, so this holds only when
                ' Exit For fired with i at N_iters and updated still True. Every other exit ends
                ' the While.
                If i = N_iters And updated = True Then
                    If try_to_update_with_i() = False Then
                        Exit While
                    End If
                    sum()
                Else
                    Exit While
                End If
            End While
            ' Keeps the best restart. s starts at 1e300, so the first finite p writes x, taking 0
            ' for a variable with zero True and 1 otherwise.
            If p < s Then
                s = p
                For i = 0 To imax
                    If CType(i_vars(i), Int01_UDP_Var_t).zero = True Then
                        x(i) = 0
                    Else
                        x(i) = 1
                    End If
                Next
            End If
        Next
        Return s
    End Function
    ''' <summary>
    ''' Minimises x'Qx over x in {0,1}^n subject to rows of A x, each equal to b (equ True) or at
    ''' most b, using a quadratic penalty. x becomes an n by 1 array holding the best feasible point
    ''' and min its value. The return is True only if some restart ended on a feasible point.
    ''' </summary>
    Public Function LineProg01_DP(ByRef Q As Double(,), ByRef A As Double(,), ByRef b As Double(), ByRef equ As Boolean(), ByRef x(,) As Double, ByRef min As Double, seed As Integer) As Boolean
        Dim idx_max As Integer = Q.GetLength(0) - 1
        Dim idy_max As Integer = b.Length - 1
        Dim i, j, k As Integer
        ' ReDim drops the caller's contents, so on an early False return x is all zeros.
        ReDim x(idx_max, 0)

        Dim dsp As New Int01_DP_Express_t
        Dim i_vars As New ArrayList
        Dim c As Double
        Dim used As New Dictionary(Of Int01_UDP_Var_t, ArrayList)
        '初始化变量
        For k = 0 To idx_max
            Dim newVar As New Int01_UDP_Var_t
            newVar.index = k
            newVar.best = False
            newVar.zero = False
            i_vars.Add(newVar)
            dsp.map.Add(newVar, New ArrayList)
            used.Add(newVar, New ArrayList)
        Next
        '初始化目标函数
        For k = 0 To idx_max
            ' There is no separate linear term here; a linear cost must be placed on the diagonal
            ' of Q, which x * x = x turns into a linear term.
            c = Q(k, k)
            If Math.Abs(c) > 0.0000000000000001 Then
                Dim pair As New Int01_UDP_Pair_t
                pair.xi = i_vars(k)
                pair.xj = i_vars(k)
                pair.is_the_same = True
                pair.mul = c
                dsp.items.Add(pair)
                dsp.map(i_vars(k)).Add(pair)
            End If
            For k2 As Integer = k + 1 To idx_max
                c = Q(k, k2) + Q(k2, k)
                If Math.Abs(c) > 0.0000000000000001 Then
                    Dim pair As New Int01_UDP_Pair_t
                    pair.xi = i_vars(k)
                    pair.xj = i_vars(k2)
                    pair.is_the_same = False
                    pair.mul = c
                    dsp.items.Add(pair)
                    dsp.map(i_vars(k)).Add(pair)
                    dsp.map(i_vars(k2)).Add(pair)
                End If
            Next
        Next

        ' 初始化约束条件。
        Dim sdps As New ArrayList
        For sj As Integer = 0 To idy_max
            Dim xx As New Int01_DP_Express_t()
            '把多项式  Ax 压缩为 x（1 - x） 的形式。
            For sk As Integer = 0 To idx_max
                c = A(sj, sk)
                ' Each nonzero coefficient becomes a pair with only xi set, so a row's value is
                ' the sum of mul over variables at 1.
                If Math.Abs(c) >= 0.0000000000000001 Then
                    Dim pair As New Int01_UDP_Pair_t
                    pair.xi = i_vars(sk)
                    pair.mul = c
                    xx.items.Add(pair)
                    xx.map.Add(i_vars(sk), New ArrayList)
                    xx.map(i_vars(sk)).Add(pair)
                    used(i_vars(sk)).Add(pair)
                End If
            Next
            ' A row with no terms is decided now. An equality needs |b| <= 1e-16 and an inequality
            ' needs b >= -1e-16; otherwise the function returns False with min unchanged. A row
            ' that holds is dropped.
            If xx.items.Count = 0 Then
                If equ(sj) = True Then
                    If Math.Abs(b(sj)) > 0.0000000000000001 Then
                        Return False
                    End If
                Else
                    If b(sj) < -0.0000000000000001 Then
                        Return False
                    End If
                End If

            Else
                xx.b = b(sj)
                xx.equ = equ(sj)
                sdps.Add(xx)
            End If
        Next
        ' Computes the objective at the trial point and adds its share to dx. It does not clear
        ' dx; GRAD_VARS does that before calling it.
        Dim cash As Func(Of Double) =
            Function() As Double
                Dim sum As Double = 0.0
                For Each item As Int01_UDP_Pair_t In dsp.items
                    If item.xi.zero = False And item.xj.zero = False Then
                        sum += item.mul
                    End If
                Next

                For Each item As Int01_UDP_Pair_t In dsp.items
                    If item.is_the_same = True Then
                        item.xi.dx += item.mul
                    Else
                        If item.xi.zero = False Then
                            item.xj.dx += item.mul
                        End If
                        If item.xj.zero = False Then
                            item.xi.dx += item.mul
                        End If
                    End If
                Next
                dsp.sum = sum
                Return sum
            End Function
        ' Sums damp * violation squared over the rows that do not hold and adds each row's
        ' gradient to dx. For the row x0 + x1 <= 1 with both at 1 and damp 100, s = 2, the penalty
        ' is 100 and each dx gains 200.
        Dim penalty As Func(Of Double, Double) =
            Function(damp As Double) As Double
                Dim sum As Double = 0.0
                Dim s As Double = 0.0
                For Each item As Int01_DP_Express_t In sdps
                    s = 0.0
                    For Each pitem As Int01_UDP_Pair_t In item.items
                        If pitem.xi.zero = False Then
                            s += pitem.mul
                        End If
                    Next
                    If item.equ = True Then
                        ' An equality counts as met within 1e-8.
                        If Math.Abs(s - item.b) < 0.00000001 Then
                            Continue For
                        End If
                    ElseIf s <= item.b Then
                        Continue For
                    End If
                    ' The gradient of damp * (s - b)^2 for a variable is 2 * damp * (s - b) times
                    ' its coefficient. It is added whether or not the variable is currently 1.
                    sum = sum + damp * (s - item.b) ^ 2
                    s = (damp + damp) * (s - item.b)
                    For Each pitem As Int01_UDP_Pair_t In item.items
                        pitem.xi.dx += s * pitem.mul
                    Next
                Next
                Return sum
            End Function
        Dim dsL As Boolean = False
        ' Clears dx, then adds the objective and penalty parts. dsL, shared with the main loop,
        ' records whether the trial point is feasible.
        Dim GRAD_VARS As Func(Of Double) =
            Function() As Double
                For Each item As Int01_UDP_Var_t In i_vars
                    item.dx = 0
                Next

                Dim s As Double = cash()
                ' The penalty weight grows with the size of the objective: a value of -3 gives
                ' damp 400, so violations weigh more than the objective.
                Dim damp As Double = Math.Abs(s) * 100 + 100
                Dim pv As Double = penalty(damp)
                ' A near-zero penalty means every row holds, so the plain objective is returned.
                ' Otherwise the penalised value is returned.
                If Math.Abs(pv) < 0.000001 Then
                    dsL = True
                    Return s
                Else
                    dsL = False
                    Return pv + s
                End If
            End Function
        ' 1e20 marks "nothing found"; the final return tests min against 1e19.
        min = 1.0E+20
        Dim flag_best As Boolean

        Dim this As Double, last As Double
        Const N_iters As Integer = 16
        Dim rand As New Random(seed)
        For iter As Integer = 1 To N_iters
            For Each item As Int01_UDP_Var_t In i_vars
                item.zero = (rand.Next(0, 256) > 128)
                item.best = item.zero
            Next
            flag_best = False
            this = GRAD_VARS()
            If dsL = True Then
                flag_best = True
                For Each item As Int01_UDP_Var_t In i_vars
                    item.best = item.zero
                Next
            End If

            ' Each pass flips variables whose dx passes 0.001/n and re-evaluates the point. A pass
            ' with no flip ends the restart.
            For i = 1 To N_iters
                Dim sChange As Boolean = False
                For Each item As Int01_UDP_Var_t In i_vars
                    If item.dx >= 0.001 / (idx_max + 1) And item.zero = False Then
                        item.zero = True
                        sChange = True
                    ElseIf item.dx <= -0.001 / (idx_max + 1) And item.zero = True Then
                        item.zero = False
                        sChange = True
                    End If
                Next
                If sChange = False Then
                    Exit For
                End If
                last = GRAD_VARS()
                ' A feasible point is accepted if no feasible point is saved yet, or if it is no
                ' worse than the saved value.
                If dsL = True Then '分界点优化
                    If flag_best = False Or (flag_best = True And last <= this) Then
                        ' An equal value on a point identical to the saved one means no progress,
                        ' so the restart ends.
                        If Math.Abs(last - this) < 0.000001 Then
                            sChange = False
                            For Each item As Int01_UDP_Var_t In i_vars
                                If item.best <> item.zero Then
                                    sChange = True
                                    Exit For
                                End If
                            Next
                            If sChange = False Then '劣化到一定界限。不出现过度劣化情况了。
                                Exit For
                            End If

                        End If
                        ' Setting i = 1 resets the pass counter; Next makes it 2, so the search
                        ' keeps going after each accepted point.
                        i = 1
                        this = last
                        flag_best = True
                        For Each item As Int01_UDP_Var_t In i_vars
                            item.best = item.zero
                        Next
                    End If
                Else '严格优化器
                    ' An infeasible point is accepted only while no feasible point is saved and
                    ' only if its penalised value is strictly lower. flag_best stays False, so
                    ' such a point is never reported.
                    If flag_best = False And last < this Then '找到最优值了。
                        If Math.Abs(last - this) < 0.000001 Then    '比如，目标函数不变，只有时间耗损。。就不再往深处优化
                            sChange = False
                            For Each item As Int01_UDP_Var_t In i_vars
                                If item.best <> item.zero Then
                                    sChange = True
                                    Exit For
                                End If
                            Next
                            If sChange = False Then '劣化到一定界限。不出现过度劣化情况了。
                                Exit For
                            End If

                        End If
                        i = 1
                        this = last
                        For Each item As Int01_UDP_Var_t In i_vars
                            item.best = item.zero
                        Next
                    End If
                End If


            Next

            ' Only restarts that end with a feasible saved point can lower min. A variable whose
            ' saved flag is set becomes 0.
            If flag_best = True AndAlso this < min Then
                min = this
                For j = 0 To idx_max
                    If CType(i_vars(j), Int01_UDP_Var_t).best Then
                        x(j, 0) = 0
                    Else
                        x(j, 0) = 1
                    End If
                Next
            End If

        Next
        ' True exactly when some restart lowered min from its 1e20 start.
        Return min < 1.0E+19
    End Function

    ''' <summary>
    ''' Minimises x'Qx + g'x with rows of A x &lt;= c and B x = d by handing ClassNonOptimizer an
    ''' objective plus penalty terms, with Jacobians and bounds. minf receives the objective without
    ''' penalties. The return reports whether the final x meets every active constraint within eps.
    ''' </summary>
    Public Function QuadProgNLP(ByRef Q As Double(,), ByRef g As Double(), ByRef A As Double(,), ByRef c As Double(), ByRef B As Double(,), ByRef d As Double(), ByRef xtype As Double(), ByRef xmax As Double(), ByRef xmin As Double(), ByRef x As Double(), seed As Integer, Nbird As Integer, loop1 As Integer, loop2 As Integer, ByRef minf As Double) As Boolean
        Dim mf As Integer = 1
        Dim n As Integer = Q.GetLength(0) - 1
        Dim obj As New QuadProgNLP_c
        ReDim obj.Q(n, n)
        'Q矩阵正定(也就是，最小特征值为正数)
        'Q矩阵半正定(或者大于0)
        'Q矩阵不定
        obj.damp = 0.0
        ' Folds Q into its upper triangle: Q(0,1) = 1 and Q(1,0) = 3 give obj.Q(0,1) = 4. Summing
        ' over i <= j then gives the same x'Qx. damp meanwhile holds the largest entry's size.
        For i As Integer = 0 To n
            For j As Integer = i + 1 To n
                obj.Q(i, j) = Q(i, j) + Q(j, i)
                obj.damp = Math.Max(obj.damp, Math.Abs(obj.Q(i, j)))
            Next
            obj.Q(i, i) = Q(i, i)
            obj.damp = Math.Max(obj.damp, Math.Abs(obj.Q(i, i)))
        Next
        obj.g = g
        obj.c = c
        obj.B = B
        obj.d = d
        obj.A = A
        obj.less = True
        ' A single zero in c with an all-zero first row of A means there are no inequalities; any
        ' nonzero coefficient keeps them. The block for B and d below works the same way.
        If c.Length = 1 And c(0) = 0 Then
            obj.less = False
            For j As Integer = 0 To n
                If A(0, j) <> 0 Then
                    obj.less = True
                    Exit For
                End If
            Next
        End If
        obj.equ = True
        If d.Length = 1 And d(0) = 0 Then
            obj.equ = False
            For j As Integer = 0 To n
                If B(0, j) <> 0 Then
                    obj.equ = True
                    Exit For
                End If
            Next
        End If
        ' The tolerance follows the scale of Q: a largest entry of 4 gives eps = 4e-6, capped at
        ' 0.001.
        obj.eps = Math.Min(0.001, obj.damp * 0.000001)

        ' The penalty weight is the largest entry times the total row count, held between 1000 and
        ' 1e6: 4 with 3 rows gives 12, raised to 1000.
        obj.damp = Math.Min(1000000.0, Math.Max(obj.damp * (A.GetLength(0) + B.GetLength(0)), 1000.0))
        ' mf is the objective plus one output per active constraint row. It matches the f entries
        ' QuadProgNLP_Fun fills and the Jacobian rows QuadProgNLP_Diff fills.
        If obj.equ = True Then
            mf += d.Length
        End If
        If obj.less = True Then
            mf += c.Length
        End If
        ' An x of the wrong length is replaced by a zero vector of length n + 1.
        If x.Length <> n + 1 Then
            ReDim x(n)
        End If
        Dim data(,) As Double = New Double(0, 0) {}
        Dim solver As New ClassNonOptimizer

        ' The callbacks cast their other argument to QuadProgNLP_c, which fits obj being the
        ' object handed in here.
        solver.Init(0, data, n + 1, mf, loop1, loop2, 16, Nbird, 6, seed, 1.0E-16, -1.0E+300, xmax, xmin, xtype, False, False, False, 0.1, 0.2, 0.3, x, obj, AddressOf QuadProgNLP_Fun, AddressOf QuadProgNLP_Diff, Nothing, Nothing, AddressOf QuadProgNLP_Target)
        solver.Solve()
        solver.GetVar(x)
        ' This uses the Function overload, so minf holds the objective with no penalty.
        minf = QuadProgNLP_Fun(x, obj)
        Return QuadProgNLP_Flag(x, obj)

    End Function

    ''' <summary>
    ''' Shared context for the callbacks. It holds the folded Q, the constraint data as given, and
    ''' the flags, tolerance and weight QuadProgNLP derives.
    ''' </summary>
    Public Class QuadProgNLP_c
        Public Q(,) As Double
        Public g() As Double
        'x*A<=c
        Public A(,) As Double
        Public c() As Double
        'x*B=d
        Public B(,) As Double
        Public d() As Double
        'xtype支持3种类型
        '1 连续变量，变量范围 -1e-300 到 1e300
        '2 整数变量，变量范围 -1e-300 到 1e300
        '3 0 1 变量，只能取0或者1
        'XMAX指定整数变量的范围上限(值为 1e300 表示没有上限)
        'XMIN指定整数变量的范围下限(值为 -1e-300 表示没有下限)

        Public equ As Boolean '等号约束存在
        Public less As Boolean '不等号存在
        Public eps As Double '这是等号和不等号的容忍度
        Public damp As Double '惩罚因子,用于迫使等号和不等号严格满足
    End Class

    ''' <summary>
    ''' Evaluates the objective over i &lt;= j of the folded Q. The linear term is added only when g
    ''' has the same length as x, so a g of any other length is ignored.
    ''' </summary>
    Private Function QuadProgNLP_Fun(ByRef x() As Double, ByRef obj As QuadProgNLP_c) As Double
        Dim obj_var As QuadProgNLP_c = obj
        Dim func As Double = 0.0
        Dim idx_max As Integer = x.Length - 1
        For i As Integer = 0 To idx_max
            For j As Integer = i To idx_max
                func += obj_var.Q(i, j) * x(i) * x(j)
            Next
        Next

        If obj_var.g.Length = x.Length Then
            For j As Integer = 0 To idx_max
                func += obj_var.g(j) * x(j)
            Next
        End If
        Return func
    End Function

    ''' <summary>
    ''' Checks each equality row for |B x - d| &lt;= eps and each inequality row for A x &lt;= c +
    ''' eps, using row j of the matrix against x. It stops at the first row that fails.
    ''' </summary>
    Private Function QuadProgNLP_Flag(ByRef x() As Double, ByRef obj As QuadProgNLP_c) As Boolean
        Dim diff As Double = 0.0
        Dim obj_var As QuadProgNLP_c = obj
        Dim idx_max As Integer = x.Length - 1
        If obj_var.equ = True Then
            For j As Integer = 0 To obj_var.d.Length - 1
                diff = obj_var.B(j, 0) * x(0)
                For i As Integer = 1 To idx_max
                    diff += obj_var.B(j, i) * x(i)
                Next
                diff -= obj_var.d(j)
                diff = Math.Abs(diff)
                If diff > obj_var.eps Then
                    Return False
                End If
            Next
        End If
        If obj_var.less = True Then
            For j As Integer = 0 To obj_var.c.Length - 1
                diff = obj_var.A(j, 0) * x(0)
                For i As Integer = 1 To idx_max
                    diff += obj_var.A(j, i) * x(i)
                Next
                If diff > obj_var.c(j) + obj_var.eps Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fills the output vector in a fixed order: f(0) is the objective, then one penalty per
    ''' equality row, then one per inequality row. This order matches mf and the Jacobian rows.
    ''' </summary>
    Private Sub QuadProgNLP_Fun(ByRef x() As Double, ByRef data() As Double, ByRef other As Object, ByRef f() As Double)
        'FUN函数计算目标函数和约束函数,第一个确定计算目标函数,后面的根据约束函数的个数和条件确定
        Dim obj_var As QuadProgNLP_c = other
        Dim k As Integer = 0
        Dim func As Double = 0
        Dim diff As Double
        Dim idx_max As Integer = x.Length - 1
        For i As Integer = 0 To idx_max
            For j As Integer = i To idx_max
                func += obj_var.Q(i, j) * x(i) * x(j)
            Next
        Next

        If obj_var.g.Length = x.Length Then
            For j As Integer = 0 To idx_max
                func += obj_var.g(j) * x(j)
            Next
        End If


        f(0) = func
        ' func is reused to hold the penalty weight.
        func = obj_var.damp
        If obj_var.equ = True Then
            For j As Integer = 0 To obj_var.d.Length - 1
                diff = obj_var.B(j, 0) * x(0)
                For i As Integer = 1 To idx_max
                    diff += obj_var.B(j, i) * x(i)
                Next
                k += 1

                diff -= obj_var.d(j)
                diff = Math.Abs(diff)
                ' A residual below 1e-12 is squared without the weight.
                If diff < 0.000000000001 Then
                    f(k) = diff * diff
                Else
                    f(k) = func * diff * diff
                End If
            Next
        End If
        If obj_var.less = True Then
            For j As Integer = 0 To obj_var.c.Length - 1
                diff = obj_var.A(j, 0) * x(0)
                For i As Integer = 1 To idx_max
                    diff += obj_var.A(j, i) * x(i)
                Next
                k += 1
                ' A met inequality contributes 0. A violation of 0.1 with weight 1000 gives 10.
                If diff <= obj_var.c(j) Then
                    f(k) = 0.0
                Else
                    diff -= obj_var.c(j)
                    f(k) = func * diff * diff

                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Fills the Jacobian row by row in the same order as the outputs of QuadProgNLP_Fun.
    ''' </summary>
    Private Sub QuadProgNLP_Diff(ByRef x() As Double, ByRef data() As Double, ByRef other As Object, ByRef jacob(,) As Double)
        Dim obj_var As QuadProgNLP_c = other
        Dim k As Integer = 0
        Dim func As Double = 0
        Dim diff As Double
        Dim idx_max As Integer = x.Length - 1
        ' Clearing is needed because row 0 is built with += and rows of met inequalities are never
        ' written.
        For i As Integer = 0 To jacob.GetLength(0) - 1
            For j As Integer = 0 To idx_max
                jacob(i, j) = 0.0
            Next
        Next
        For i As Integer = 0 To idx_max
            For j As Integer = i To idx_max
                func += obj_var.Q(i, j) * x(i) * x(j)
                ' Q(i,j) x_i x_j adds Q(i,j) x_j to the i-th derivative and Q(i,j) x_i to the
                ' j-th. When i = j both lines add, giving 2 Q(i,i) x_i.
                jacob(0, i) += obj_var.Q(i, j) * x(j)
                jacob(0, j) += obj_var.Q(i, j) * x(i)
            Next
        Next

        If x.Length = obj_var.g.Length Then
            For j As Integer = 0 To idx_max
                jacob(0, j) += obj_var.g(j)
            Next
        End If


        func = obj_var.damp
        If obj_var.equ = True Then
            For j As Integer = 0 To obj_var.d.Length - 1
                diff = obj_var.B(j, 0) * x(0)
                For i As Integer = 1 To idx_max
                    diff += obj_var.B(j, i) * x(i)
                Next
                k += 1

                diff -= obj_var.d(j)
                ' Follows the split in QuadProgNLP_Fun: below 1e-12 the gradient is 2r times the
                ' row without the weight, otherwise 2 * damp * r times the row. r keeps its sign
                ' here.
                If Math.Abs(diff) < 0.000000000001 Then
                    diff += diff
                    For i As Integer = 0 To idx_max
                        jacob(k, i) = obj_var.B(j, i) * diff
                    Next
                Else
                    diff = func * diff * 2
                    For i As Integer = 0 To idx_max
                        jacob(k, i) = obj_var.B(j, i) * diff
                    Next
                End If
            Next
        End If
        If obj_var.less = True Then
            For j As Integer = 0 To obj_var.c.Length - 1
                diff = obj_var.A(j, 0) * x(0)
                For i As Integer = 1 To idx_max
                    diff += obj_var.A(j, i) * x(i)
                Next
                k += 1
                ' Only violated rows get a gradient; a met row stays all zero from the clearing
                ' above.
                If diff > obj_var.c(j) Then
                    diff -= obj_var.c(j)
                    diff = diff * 2 * func
                    For i As Integer = 0 To idx_max
                        jacob(k, i) = obj_var.A(j, i) * diff
                    Next
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Passes arfa through unchanged and reports derivative 1.
    ''' </summary>
    Private Sub QuadProgNLP_Target(ByRef arfa As Double, ByRef a As Double, ByRef da As Double)
        a = arfa
        da = 1
    End Sub
End Module

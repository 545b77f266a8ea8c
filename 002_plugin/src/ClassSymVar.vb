' Represents a symbolic math expression as a tree of ClassSymVar nodes. Each node holds a numeric
' type code, a coefficient d, child nodes x, a variable name v and two cached text forms. Norm
' dispatches on the type to NormAdd, NormMul, NormDiv, NormPower, NormMod or NormType, which
' flatten, combine, cancel and evaluate, then rebuild the text through ToExpress; many of those
' steps decide whether two subtrees are alike by comparing that text, so it must be current before
' they run. Diff and DiffType build normalized derivative trees, the Replace methods substitute
' into leaves, and ReadData, WriteData and ToLaTeX walk the tree recursively.
Imports System.IO
<Serializable()> _
Public Class ClassSymVar
    ''' <summary>
    ''' Tolerance used throughout for snapping results: a coefficient within 1e-12 of zero becomes
    ''' exactly 0, usually turning the node into the number 0, and Norm also snaps values this close
    ''' to 1 or -1, so later exact tests such as IsOne or d = 1 succeed after floating-point
    ''' round-off.
    ''' </summary>
    Const CONST_Error As Double = 0.000000000001
    Public type As Byte
    Public x() As ClassSymVar
    ''' <summary>
    ''' Coefficient of the whole node; for a type 0 node it is the number itself. Normalization
    ''' moves factor coefficients up into the parent's d, so children of normalized products and
    ''' quotients usually carry d = 1.
    ''' </summary>
    Public d As Double
    ''' <summary>
    ''' Cached text, rebuilt only by ToExpress: express includes d, expressoNOd leaves d out and is
    ''' the key used to find like terms and factors. For numbers expressoNOd is empty, for powers it
    ''' holds only the base text (see expressType5), and for modulo nodes it equals express.
    ''' </summary>
    Public v, express, expressoNOd As String

    ''' <summary>
    ''' Names of the type codes that ClassSymInit builds (the codes of ToExpress).
    ''' </summary>
    Public Enum Types As Byte
        ''' <summary>
        ''' The values match the literal codes used in Norm, Diff, ToExpress and ToLaTeX; the
        ''' structural codes 0 to 6 and some function codes handled there, such as 23 for sqrt, have
        ''' no member here and appear only as literals.
        ''' </summary>
        tdiv = 4
        tPower = 5
        tAbs = 10
        tArcCos = 11
        tArcSin = 12
        tArcTan = 13
        tCos = 14
        tCosh = 15
        tExp = 16
        tLn = 17
        tLog10 = 18
        tRound = 19
        tSign = 20
        tSin = 21
        tSinh = 22
        tTan = 24
        tTanh = 25
        tcot = 26
        tacot = 28
        tacoth = 29
        tArcSinh = 32
        tArcCosh = 33
        tArctanh = 34
        tcoth = 41
        tErf = 51
        tGamma = 52
        tdGamma = 53
    End Enum

    ''' <summary>
    ''' Every node starts with a one-slot child array whose slot is Nothing, so single-argument
    ''' function nodes built elsewhere (for example in DiffType) can assign x(0) directly without a
    ''' ReDim; numbers and variables keep this slot empty.
    ''' </summary>
    Sub New()
        ReDim Me.x(0)
    End Sub

    ''' <summary>
    ''' Number of children WriteData saves: none for numbers and variables, the whole array for sums
    ''' and products, two for quotient, power and modulo, and one for every other code, which covers
    ''' the one-argument functions. A variable therefore writes a count of 0 and is read back with
    ''' only its constructor slot.
    ''' </summary>
    Private Function getXisze() As Integer
        Select Case Me.type
            Case 0
                Return 0
            Case 1
                Return 0
            Case 2
                Return Me.x.Length
            Case 3
                Return Me.x.Length
            Case 4
                Return 2
            Case 5
                Return 2
            Case 6
                Return 2
            Case Else
                Return 1
        End Select
    End Function
    ''' <summary>
    ''' Reads one node in preorder: the type byte, d, v, express and expressoNOd, then, for any type
    ''' but 0, a child count followed by that many children, each read recursively into a new node.
    ''' The order of reads must match WriteData exactly; a count of 0 leaves the constructor's
    ''' single empty slot in x.
    ''' </summary>
    Sub ReadData(ByRef FR As FileStream)
        Dim i As Integer
        Dim j As Integer
        type = FR.ReadByte
        d = ReadDouble(FR)
        v = ReadString(FR)
        express = ReadString(FR)
        expressoNOd = ReadString(FR)
        If type = 0 Then
            Exit Sub
        End If
        j = ReadInteger(FR)
        If j = 0 Then
            Exit Sub
        End If
        j -= 1
        ReDim Me.x(j)
        For i = 0 To j
            Me.x(i) = New ClassSymVar
            Me.x(i).ReadData(FR)
        Next
    End Sub
    ''' <summary>
    ''' Writes the node in the order ReadData expects: type, d, v, express and expressoNOd, then for
    ''' non-numbers the count from getXisze and each child recursively. Because both text fields are
    ''' stored, a loaded tree already has its text without calling ToExpress.
    ''' </summary>
    Sub WriteData(ByRef FW As FileStream)
        Dim i As Integer
        Dim j As Integer
        FW.WriteByte(type)
        WriteDouble(d, FW)
        WriteString(v, FW)
        WriteString(express, FW)
        WriteString(expressoNOd, FW)
        If type = 0 Then
            Exit Sub
        End If
        j = getXisze()
        WriteInteger(j, FW)
        For i = 0 To j - 1
            Me.x(i).WriteData(FW)
        Next
    End Sub

    ''' <summary>
    ''' Returns k times the square of this node as a normalized power. A number gives the number
    ''' k*d*d and a variable gives (k*d^2)*v^2. A node with a one-element child array, which is how
    ''' function nodes are stored, squares its argument rather than itself; DiffType relies on this
    ''' to build terms like 1 - arg^2 from f(arg). Other compound nodes square a copy of themselves.
    ''' </summary>
    Function Square(ByVal k As Double) As ClassSymVar
        Dim y As New ClassSymVar
        If Me.type = 0 Then
            y.type = 0
            y.d = k * d * d
            Return y
        End If
        ReDim y.x(1)
        If Me.type = 1 Then
            y.x(0) = New ClassSymVar
            y.x(0).d = Me.d
            y.x(0).type = 1
            y.x(0).v = Me.v
            y.x(0).ToExpress()
        Else
            If Me.x.Length = 1 Then
                y.x(0) = Me.x(0).Copy
            Else
                y.x(0) = Me.Copy
            End If
        End If
        y.x(1) = One()
        y.x(1).d = 2
        y.x(1).ToExpress()
        ' The base's coefficient is moved out as its square, leaving the base with d = 1. Example:
        ' Square(-1) on the variable 3*t gives y.d = -1 * 3^2 = -9 and base t, that is -9*t^2,
        ' before Norm runs.
        y.d = k * y.x(0).d ^ 2
        If y.x(0).d <> 1 Then
            y.x(0).d = 1
            y.x(0).ToExpress()
        End If
        y.type = 5
        y.Norm()
        Return y
    End Function

    ''' <summary>
    ''' Only a type 0 node counts as zero here: a variable with d = 0 or a compound node whose value
    ''' happens to be zero returns False. IsOne and IsInvOne below apply the same rule to 1 and -1.
    ''' </summary>
    Function IsZero() As Boolean
        If Me.type = 0 Then
            Return 0 = d
        End If
        Return False
    End Function

    Function IsOne() As Boolean
        If Me.type = 0 Then
            Return d = 1
        End If
        Return False
    End Function
    'scrive un 1
    Function One() As ClassSymVar

        ' Builds a fresh node on each call without reading or changing Me, so callers can set its
        ' d to -1 or 2, as Diff and DiffType do, without affecting other uses.
        Dim y As New ClassSymVar
        y.type = 0
        y.d = 1
        y.expressoNOd = ""
        y.express = "1"
        Return y
    End Function
    'scrive un 0
    Function Zero() As ClassSymVar
        Dim y As New ClassSymVar
        y.type = 0
        y.d = 0
        y.express = "0"
        ' Like every number, zero gets an empty expressoNOd.
        y.expressoNOd = ""
        Return y
    End Function

    Function IsInvOne() As Boolean
        If Me.type = 0 Then
            Return d = -1
        End If
        Return False
    End Function

    ''' <summary>
    ''' Deep copy: each child is copied recursively, so the result shares no nodes with Me. The
    ''' variable name is copied only for type 1, and a number keeps the constructor's empty child
    ''' slot rather than Me's array.
    ''' </summary>
    Function Copy() As ClassSymVar
        Dim qe As New ClassSymVar
        Dim i As Integer
        Dim j As Integer
        qe.type = Me.type
        qe.d = Me.d
        qe.expressoNOd = Me.expressoNOd
        qe.express = Me.express
        If qe.type = 1 Then
            qe.v = Me.v
        ElseIf type <> 0 Then
            j = Me.x.Length - 1
            ReDim qe.x(j)
            For i = 0 To j
                qe.x(i) = Me.x(i).Copy
            Next
        End If
        Return qe
    End Function

    ''' <summary>
    ''' Renames variable a to b in every leaf and returns whether anything changed. A renamed leaf
    ''' rebuilds its text, and each compound node on the path renormalizes only if a child changed,
    ''' because the new name can make terms or factors alike; renaming u to t in t*u lets NormMul
    ''' merge it into t^2.
    ''' </summary>
    Function ReplaceSym(ByRef a As String, ByRef b As String) As Boolean
        Dim v As Boolean
        Dim i As Integer
        Select Case type
            Case 0
                Return False
            Case 1
                If Me.v = a Then
                    Me.v = b
                    Me.ToExpress()
                    Return True
                End If
                Return False
            Case Else
                v = False
                For i = 0 To Me.x.Length - 1
                    If Me.x(i).ReplaceSym(a, b) = True Then
                        v = True
                    End If
                Next
                If v = True Then Me.Norm()
                Return v
        End Select
    End Function

    ''' <summary>
    ''' Substitutes the number b for variable a: a matching leaf d*a becomes the number d*b, snapped
    ''' to 0 within CONST_Error. Parents of changed leaves renormalize, so numeric parts get
    ''' evaluated; exp(2*a) with b = 0 becomes the number 1 through NormType.
    ''' </summary>
    Function ReplaceDouble(ByRef a As String, ByRef b As Double) As Boolean
        Dim v As Boolean
        Dim i As Integer
        Select Case type
            Case 0
                Return False
            Case 1
                If Me.v = a Then
                    Me.d *= b
                    Me.type = 0
                    If Math.Abs(Me.d) <= CONST_Error Then
                        Me.d = 0
                    End If
                    Me.ToExpress()
                    Return True
                End If
                Return False
            Case Else
                v = False
                For i = 0 To Me.x.Length - 1
                    If Me.x(i).ReplaceDouble(a, b) = True Then
                        v = True
                    End If
                Next
                If v = True Then Me.Norm()
                Return v
        End Select
    End Function

    ''' <summary>
    ''' Substitutes expression b for variable a. A matching leaf d*a takes b's type and multiplies
    ''' its coefficient by b.d, so 3*a with b = 2*t becomes 6*t. A compound b supplies its children
    ''' through a deep copy, so later changes to this tree do not reach b. Returns whether any leaf
    ''' changed; changed parents renormalize.
    ''' </summary>
    Function ReplaceVar(ByRef a As String, ByRef b As ClassSymVar) As Boolean
        Dim v As Boolean
        Dim i As Integer
        Dim l As ClassSymVar
        Select Case type
            Case 0
                Return False
            Case 1
                If Me.v = a Then
                    Me.d *= b.d
                    If Math.Abs(Me.d) <= CONST_Error Then
                        Me.d = 0
                        ReDim Me.x(0)
                    Else
                        Me.type = b.type
                        If Me.type = 0 Then
                            ReDim Me.x(0)
                        ElseIf Me.type = 1 Then
                            Me.v = b.v
                            ReDim Me.x(0)
                        Else
                            l = b.Copy
                            Me.x = l.x
                        End If
                    End If
                    Me.ToExpress()
                    Return True
                End If
                Return False
            Case Else
                v = False
                For i = 0 To Me.x.Length - 1
                    If Me.x(i).ReplaceVar(a, b) = True Then
                        v = True
                    End If
                Next
                If v = True Then Me.Norm()
                Return v
        End Select
    End Function


    ''' <summary>
    ''' Normalizes a product in stages, several of which end the method after turning Me into
    ''' another type: flatten nested products, become a quotient if any factor is a quotient, fold
    ''' numbers and coefficients into Me.d, cancel trig pairs, merge factors sharing a base into
    ''' powers, distribute over a sum, and sort the factors by text. Matching depends on the
    ''' children's express and expressoNOd being current.
    ''' </summary>
    Public Sub NormMul()
        Dim j As Integer
        Dim i As Integer
        Dim k As Integer
        Dim td As Double
        Dim h As Integer
        Dim vx() As ClassSymVar
        Dim c As String
        Dim FF As Boolean
        Dim a As Integer
        Dim p As Integer
        Dim ce As ClassSymVar

        ' Flattening: first count the extra slots nested products need. Each nested product keeps
        ' its first factor in its old slot, appends the rest at the end and multiplies its
        ' coefficient into Me.d. Example: with Me.d = 2, the factors (3*a*b) and c become a, c, b
        ' with Me.d = 6.
        j = Me.x.Length - 1
        i = 0
        k = 0
        For a = 0 To j
            If Me.x(a).type = 3 Then
                i += Me.x(a).x.Length - 1
            End If
        Next

        If i > 0 Then
            ReDim Preserve Me.x(j + i)
            h = j
            For a = 0 To j
                If Me.x(a).type = 3 Then
                    i = Me.x(a).x.Length - 1
                    For p = 1 To i
                        h += 1
                        Me.x(h) = Me.x(a).x(p)
                    Next
                    Me.d *= Me.x(a).d

                    Me.x(a) = Me.x(a).x(0)
                End If
            Next
        End If

        ' If any factor is a quotient the whole product becomes one quotient: the other factors
        ' and the numerators form the numerator, and the denominators form the denominator, as a
        ' product when there are several. Example: a*(b/c)*(f/g) becomes (a*b*f)/(c*g); the
        ' quotients' coefficients join Me.d, and Norm then runs NormDiv on the result.
        i = 0
        j = Me.x.Length - 1
        For a = 0 To j
            If Me.x(a).type = 4 Then
                i += 1
            End If
        Next

        If i Then
            Dim v As ClassSymVar = Nothing
            If i > 1 Then
                i -= 1
                v = New ClassSymVar
                v.type = 3
                v.d = 1
                ReDim v.x(i)
                h = 0
                For a = 0 To j
                    If Me.x(a).type = 4 Then
                        v.x(h) = Me.x(a).x(1)
                        h += 1
                    End If
                Next
                v.Norm()
            Else
                For a = 0 To j
                    If Me.x(a).type = 4 Then
                        v = Me.x(a).x(1)
                        Exit For
                    End If
                Next
            End If
            Dim b As New ClassSymVar
            b.type = 3
            b.d = 1
            ReDim b.x(j)
            For a = 0 To j
                If Me.x(a).type = 4 Then
                    Me.d *= Me.x(a).d
                    b.x(a) = Me.x(a).x(0)
                Else
                    b.x(a) = Me.x(a)
                End If
            Next
            b.Norm()
            Me.type = 4
            ReDim Me.x(1)
            Me.x(0) = b
            Me.x(1) = v
            Me.Norm()
            Exit Sub
        End If


        ' Numeric factors are folded into Me.d and removed by moving the last live factor into
        ' their slot; j counts live factors and i stays put so the moved factor is tested next.
        ' Positive coefficients of other factors also move into Me.d here, and the loop after this
        ' one moves every remaining coefficient other than 1, negative ones included. A product
        ' that reaches zero becomes the number 0 at once.
        j = Me.x.Length
        i = 0
        Do While i < j
            If Me.x(i).type = 0 Then
                'numero
                Me.d *= Me.x(i).d
                If Math.Abs(Me.d) <= CONST_Error Then
                    Me.d = 0
                    Me.type = 0
                    ReDim Me.x(0)
                    Exit Sub
                End If
                j -= 1
                Me.x(i) = Me.x(j)
            ElseIf Me.x(i).d <> 1 Then
                If Me.x(i).d > 0 Then
                    Me.d *= Me.x(i).d
                    Me.x(i).d = 1
                    Me.x(i).ToExpress()
                End If
                i += 1
            Else
                i += 1
            End If
        Loop
        If Math.Abs(Me.d) <= CONST_Error Then
            Me.d = 0
            Me.type = 0
            ReDim Me.x(0)
            Exit Sub
        End If
        ' If only numbers were present, Me is now the number Me.d. With exactly one factor left,
        ' Me takes over that factor's type and its variable or children, multiplying in its
        ' coefficient.
        If j = 0 Then
            Me.type = 0
            ReDim Me.x(0)
            Exit Sub
        End If
        For i = 0 To j - 1
            If Me.x(i).d <> 1 Then
                Me.d *= Me.x(i).d
                Me.x(i).d = 1
                Me.x(i).ToExpress()
            End If
        Next
        If j = 1 Then
            Me.type = Me.x(0).type
            Me.d *= Me.x(0).d
            If Math.Abs(Me.d) <= CONST_Error Then
                Me.d = 0
                Me.type = 0
                ReDim Me.x(0)
                Exit Sub
            End If
            If Me.type = 1 Then
                Me.v = Me.x(0).v
                ReDim Me.x(0)
                Exit Sub
            End If
            If Me.type = 0 Then
                ReDim Me.x(0)
                Exit Sub
            End If
            Me.x = Me.x(0).x
            Exit Sub
        End If
        ' From here j is the last valid index rather than the count. The next loop cancels trig
        ' pairs with equal argument text: tan*cos becomes sin, cot*sin becomes cos, tanh*cosh
        ' becomes sinh, coth*sinh becomes cosh, and tan*cot or tanh*coth are both removed, leaving
        ' the number Me.d when they were the only factors. After a double removal i is stepped
        ' back so the refilled slot is examined again.
        j -= 1
        ReDim Preserve Me.x(j)
        'sin(x)/cos(x)=tan(x)
        i = 0
        Do While i <= j
            Select Case Me.x(i).type
                Case 24 'tan
                    For h = 0 To j
                        If Me.x(h).type = 14 Then 'cos
                            If Me.x(h).x(0).express = Me.x(i).x(0).express Then
                                Me.x(i).type = 21
                                Me.x(i).ToExpress()
                                Me.x(h) = Me.x(j)
                                j -= 1
                                ReDim Preserve Me.x(j)
                                Exit For
                            End If
                        ElseIf Me.x(h).type = 26 AndAlso Me.x(h).x(0).express = Me.x(i).x(0).express Then
                            If j = 1 Then
                                Me.type = 0
                                Exit Sub
                            End If
                            Me.x(Math.Max(i, h)) = Me.x(j)
                            Me.x(Math.Min(i, h)) = Me.x(j - 1)
                            j -= 2
                            ReDim Preserve Me.x(j)
                            If i > h Then
                                i = h - 1
                            Else
                                i -= 1
                            End If
                            Exit For
                        End If
                    Next
                Case 26 'cot
                    For h = 0 To j
                        If Me.x(h).type = 21 AndAlso Me.x(h).x(0).express = Me.x(i).x(0).express Then
                            Me.x(i).type = 14
                            Me.x(i).ToExpress()
                            Me.x(j) = Me.x(h)
                            j -= 1
                            ReDim Preserve Me.x(j)
                            Exit For
                        End If
                    Next
                Case 25 'tanh
                    For h = 0 To j
                        If Me.x(h).type = 15 Then 'cosh
                            If Me.x(h).x(0).express = Me.x(i).x(0).express Then
                                Me.x(i).type = 22
                                Me.x(i).ToExpress()
                                Me.x(j) = Me.x(h)
                                j -= 1
                                ReDim Preserve Me.x(j)
                                Exit For
                            End If
                        ElseIf Me.x(h).type = 41 AndAlso Me.x(h).x(0).express = Me.x(i).x(0).express Then
                            If j = 1 Then
                                Me.type = 0
                                Exit Sub
                            End If
                            Me.x(i) = Me.x(j - 1)
                            Me.x(h) = Me.x(j)
                            j -= 2
                            ReDim Preserve Me.x(j)
                            If i > h Then
                                i = h - 1
                            Else
                                i -= 1
                            End If
                            Exit For
                        End If
                    Next
                Case 41 'coth
                    For h = 0 To j
                        If Me.x(h).type = 22 AndAlso Me.x(h).x(0).express = Me.x(i).x(0).express Then
                            Me.x(i).type = 15
                            Me.x(i).ToExpress()
                            Me.x(j) = Me.x(h)
                            j -= 1
                            ReDim Preserve Me.x(j)
                            Exit For
                        End If
                    Next
            End Select
            i += 1
        Loop

        ' Merging factors that share a base. For factor i the key c is a power's base text or any
        ' other factor's expressoNOd. td sums numeric exponents and vx collects symbolic ones, k
        ' being vx's last index (-1 when empty). A plain factor starts with td = 1; a power starts
        ' with td = 0 and its own exponent, numeric or not, in vx(0). Quotient factors are
        ' skipped. Later matches are removed by moving the last factor in, their coefficients join
        ' Me.d, and FF records that a merge happened.
        ReDim vx(0)
        i = 0
        Do While i < j
            c = ""
            If Me.x(i).type = 4 Then 'x/y
                i += 1
            Else
                If Me.x(i).type = 5 Then '^
                    'x^5*x^3=x^8
                    'x^5/x^3=x^2
                    c = Me.x(i).x(0).express
                    k = 0
                    ReDim vx(0)
                    vx(0) = Me.x(i).x(1)
                    td = 0
                Else
                    c = Me.x(i).expressoNOd
                    td = 1
                    k = -1
                End If
                FF = False
                h = i + 1
                Do While h <= j
                    If Me.x(h).type = 5 Then
                        If c = Me.x(h).x(0).express Then
                            If Me.x(h).x(1).type = 0 Then
                                'x^0=1 non servirebbe
                                td += Me.x(h).x(1).d
                            Else
                                k += 1
                                ReDim Preserve vx(k)
                                vx(k) = Me.x(h).x(1)
                            End If
                            Me.d *= Me.x(h).d
                            Me.x(h) = Me.x(j)
                            j -= 1
                            FF = True 'evito di eseguire "h += 1"
                        Else
                            h += 1
                        End If
                    ElseIf Me.x(h).expressoNOd = c Then
                        td += 1
                        Me.d *= Me.x(h).d
                        Me.x(h) = Me.x(j)
                        j -= 1
                        FF = True
                    Else
                        h += 1
                    End If
                Loop
                ' Snapping td to exactly 0, 1 or -1 lets the exact tests below recognize exponents
                ' that cancel up to round-off.
                If Math.Abs(td) <= CONST_Error Then
                    td = 0
                ElseIf Math.Abs(td - 1) <= CONST_Error Then
                    td = 1
                ElseIf Math.Abs(td + 1) <= CONST_Error Then
                    td = -1
                End If
                ' With no symbolic exponent (k = -1, so factor i is not a power), td is the total
                ' count: 0 drops the factor, 1 keeps it, -1 turns the whole product into a
                ' quotient with the base as denominator, and any other value makes the factor
                ' base^td. Example: x*x*x gives td = 3 and x^3; x*x^-2 gives td = 1 - 2 = -1 and
                ' (rest)/x.
                If FF Then
                    'ho raccolto la variabile
                    If k = -1 Then
                        '------------------------------------------
                        'il fattore è una variabile es: x*x or 5*x
                        '------------------------------------------
                        If td = 0 Then
                            'x*x^0=x^0 or 5*x^0=5
                            Me.d *= Me.x(i).d
                            If j = 0 Then
                                Me.type = 0
                                ReDim Me.x(0)
                                Exit Sub
                            Else
                                Me.x(i) = Me.x(j)
                                ' The freed slot now holds another factor, so i is stepped back to
                                ' examine it after the increment at the end of the loop body.
                                i -= 1
                                j -= 1
                                ReDim Preserve Me.x(j)

                            End If

                        ElseIf td = 1 Then
                            'x*x=x^2  5*x=x
                            If Me.x(i).type = 5 Then
                                'x^3*t^3*x^1*x^5*x^n=x^(8+xn)*x
                                Me.d *= Me.x(i).d
                                Me.x(i) = Me.x(i).x(0).Copy
                                Me.x(i).d = 1
                                Me.x(i).ToExpress()
                            End If
                        ElseIf td = -1 Then
                            'x*x^-1=1  or  x^2*x^-1=x  x^n*x^-1=
                            Me.d *= Me.x(i).d
                            Me.x(i).d = 1
                            Me.x(i).ToExpress()
                            Dim den As ClassSymVar
                            If Me.x(i).type = 5 Then
                                den = Me.x(i).x(0)
                            Else
                                den = Me.x(i)
                            End If
                            ' The numerator is the product of the other factors with this one
                            ' replaced by 1, normalized before the quotient is assembled, or just
                            ' 1 when no other factor remains.
                            If j = 0 Then
                                ReDim Me.x(1)
                                Me.x(0) = Me.One
                            Else
                                Dim x3 As New ClassSymVar
                                ReDim x3.x(j)
                                x3.type = 3
                                x3.d = 1
                                For h = 0 To j
                                    If h = i Then
                                        x3.x(h) = Me.One
                                    Else
                                        x3.x(h) = Me.x(h)
                                    End If
                                Next
                                x3.Norm()
                                ReDim Me.x(1)
                                Me.x(0) = x3
                            End If
                            Me.type = 4
                            Me.x(1) = den
                            Exit Sub

                        Else  'x^t
                            'x*x^5=x^6
                            Me.d *= Me.x(i).d
                            Me.x(i).d = 1
                            Me.x(i).ToExpress()
                            Dim k3 As New ClassSymVar
                            k3.type = 5
                            k3.d = 1
                            ReDim k3.x(1)
                            k3.x(0) = Me.x(i).Copy
                            k3.x(1) = New ClassSymVar
                            k3.x(1).type = 0
                            k3.x(1).d = td
                            k3.x(1).ToExpress()
                            k3.ToExpress()
                            Me.x(i) = k3
                        End If
                    ElseIf td = 0 AndAlso k = 0 Then
                        '-------------------------------------------------------------------------
                        'il fattore è una variabile che ha già come esponente un altra variabile
                        '-------------------------------------------------------------------------
                        If Me.x(i).type = 5 Then
                            'x^y*x^z=x^y^z
                            Me.x(i).x(1) = vx(0)
                        Else
                            'x*x^y=
                            Dim k3 As New ClassSymVar
                            ' One symbolic exponent and no numeric remainder: a plain factor
                            ' becomes base^exponent. Example: x*x^y*x^-1 gives td = 1 - 1 = 0 with
                            ' vx = [y], so the factor becomes x^y.
                            Me.d *= Me.x(i).d
                            Me.x(i).d = 1
                            Me.x(i).ToExpress()
                            k3.type = 5
                            k3.d = 1
                            ReDim k3.x(1)
                            k3.x(0) = Me.x(i)
                            k3.x(1) = vx(0)
                            k3.Norm()
                            Me.x(i) = k3
                        End If
                    Else
                        '----------------------------------------------------------------------------
                        'il fattore è un Numero oppure una variabile che ha un altro numero come esponente
                        '----------------------------------------------------------------------------
                        If td <> 0 Then
                            ' Otherwise any numeric remainder joins vx and the exponents are added
                            ' in a sum node ce, which Norm simplifies. Example: x^a*x^2*x,
                            ' starting from x^a, gives vx = [a] and td = 0 + 2 + 1 = 3, so ce = a
                            ' + 3 and the factor becomes x^(a+3).
                            k += 1
                            ReDim Preserve vx(k)
                            vx(k) = New ClassSymVar
                            vx(k).type = 0
                            vx(k).d = td
                            vx(k).ToExpress()
                        End If

                        ce = New ClassSymVar
                        ce.type = 2
                        ce.d = 1
                        ce.x = vx
                        ce.Norm()
                        ' A sum that reduces to a number is handled like a numeric exponent: 0
                        ' drops the factor, 1 unwraps a power to its base, -1 replaces the factor
                        ' with 1/base, and any other number becomes the exponent.
                        If ce.type = 0 Then
                            If ce.d = 0 Then
                                'x^0=1
                                Me.d *= Me.x(i).d
                                If j = 0 Then
                                    Me.type = 0
                                    ReDim Me.x(0)
                                    Exit Sub
                                Else
                                    Me.x(i) = Me.x(j)
                                    j -= 1
                                    ' The slot was refilled from the end, so i is stepped back to
                                    ' examine it.
                                    i -= 1
                                End If
                            ElseIf ce.d = 1 Then
                                'esponente=1
                                If Me.x(i).type = 5 Then
                                    Me.d *= Me.x(i).d
                                    Me.x(i) = Me.x(i).x(0)
                                End If
                            ElseIf ce.d = -1 Then
                                Me.d *= Me.x(i).d

                                If Me.x(i).type = 5 Then
                                    Me.x(i) = Me.x(i).x(0)
                                Else
                                    Me.x(i).d = 1
                                    Me.x(i).ToExpress()
                                End If
                                Dim d3 As New ClassSymVar
                                d3.type = 4
                                d3.d = 1
                                ReDim d3.x(1)
                                d3.x(0) = Me.One
                                d3.x(1) = Me.x(i)
                                Me.x(i) = d3
                            Else
                                If Me.x(i).type = 5 Then
                                    Me.x(i).x(1) = ce
                                Else

                                    Dim c3 As New ClassSymVar
                                    c3.type = 5
                                    ReDim c3.x(1)
                                    c3.d = Me.x(i).d
                                    c3.x(0) = Me.x(i)
                                    c3.x(1) = ce
                                    Me.x(i) = c3
                                End If

                            End If
                        Else
                            If Me.x(i).type = 5 Then
                                Me.x(i).x(1) = ce
                            Else
                                Me.d *= Me.x(i).d
                                Me.x(i).d = 1
                                Me.x(i).ToExpress()
                                Dim c3 As New ClassSymVar
                                c3.type = 5
                                c3.d = 1
                                ReDim c3.x(1)
                                c3.x(0) = Me.x(i)
                                c3.x(1) = ce
                                c3.ToExpress()
                                Me.x(i) = c3
                            End If
                        End If
                    End If
                End If
                i += 1
            End If
        Loop

        ' If merging left one factor (j is the last index, so 0 means one), Me collapses into it
        ' as in the earlier single-factor case.
        If j = 0 Then
            Me.type = Me.x(0).type
            Me.d *= Me.x(0).d
            If Me.type = 0 Then
                ReDim Me.x(0)
                Exit Sub
            End If
            If Me.type = 1 Then
                Me.v = Me.x(0).v
                ReDim Me.x(0)
                Exit Sub
            End If

            Me.x = Me.x(0).x
            Exit Sub
        End If

        'ho raccolto x*2*x

        If j + 1 < Me.x.Length Then ReDim Preserve Me.x(j)
        ' Distribution: the first sum among the factors turns Me into a sum holding one product
        ' per term of that sum, each with copies of the other factors and the sum's coefficient,
        ' and the new sum is normalized. Example: 2*a*(b+c) becomes 2*(a*b + a*c), Me.d staying
        ' outside.
        j = Me.x.Length - 1
        For i = 0 To j
            If Me.x(i).type = 2 Then
                'raccolgo
                'x*(a+b)=x*a+x*b
                k = Me.x(i).x.Length - 1
                ReDim vx(k)
                a = Me.x.Length - 1
                For h = 0 To k
                    ce = New ClassSymVar
                    ce.d = Me.x(i).d
                    ce.type = 3
                    ReDim ce.x(a)
                    For p = 0 To a
                        If p <> i Then
                            ce.x(p) = Me.x(p).Copy
                        Else
                            ce.x(p) = Me.x(i).x(h).Copy
                        End If
                    Next
                    ce.Norm()
                    vx(h) = ce
                Next
                Me.x = vx
                Me.type = 2
                Me.Norm()
                Exit Sub
            End If
        Next

        ' For sorting, a power's expressoNOd, normally only its base, is set to its full text so
        ' x^2 and x^3 order apart; after the selection sort by string comparison, ToExpress on the
        ' powers puts the base text back. The fixed order lets the same factors given in another
        ' order end up in the same order.
        For i = 0 To j
            If Me.x(i).type = 5 Then
                Me.x(i).expressoNOd = Me.x(i).expressType5Tostr
            End If
        Next
        'ordino in senso crescente
        For i = 0 To j
            h = i
            For k = i + 1 To j
                If Me.x(h).expressoNOd > Me.x(k).expressoNOd Then
                    h = k
                End If
            Next
            If h > i Then
                ce = Me.x(h)
                Me.x(h) = Me.x(i)
                Me.x(i) = ce
            End If

        Next
        For i = 0 To j
            If Me.x(i).type = 5 Then
                Me.x(i).ToExpress()
            End If
        Next
        Me.ToExpress()
    End Sub

    ''' <summary>
    ''' Normalizes the quotient x(0)/x(1). Zero numerators give a number, both coefficients move
    ''' into Me.d, a numeric denominator is dropped, and a sum numerator is split into a sum of
    ''' quotients. Otherwise numerator and denominator factors with the same base text cancel by
    ''' subtracting exponents, and leftover denominator factors may be rewritten by trig identities
    ''' before the quotient, product or single term is rebuilt.
    ''' </summary>
    Public Sub NormDiv()
        Dim i As Integer
        ' A zero numerator makes the node a number: 0 over a numeric zero is given the value 1,
        ' and 0 over anything else gives 0.
        If Me.x(0).IsZero Then
            Me.type = 0
            If Me.x(1).IsZero Then
                Me.d = 1
            Else
                Me.d = 0
            End If
            ReDim Me.x(0)
            Exit Sub
        End If
        ' With a numeric zero denominator nothing is cancelled; the only change is that a
        ' numerator which is itself a quotient is replaced by its numerator, its coefficient
        ' joining Me.d.
        If Me.x(1).IsZero Then
            If Me.x(0).type = 4 Then
                Me.d *= Me.x(0).d
                Me.x(0) = Me.x(0).x(0).Copy
            End If
        Else

            ' Both coefficients move into Me.d as a ratio. Example: (6*a)/3 gives Me.d = 6/3 = 2,
            ' and because the denominator is a number Me simply becomes the numerator's structure,
            ' here the variable a with d = 2.
            Me.d *= Me.x(0).d / Me.x(1).d
            If Math.Abs(Me.d) <= CONST_Error Then
                Me.d = 0
                ReDim Me.x(0)
                Me.type = 0
                Exit Sub
            End If
            If Me.x(1).type = 0 Then
                Me.type = Me.x(0).type
                Me.v = Me.x(0).v
                Me.x = Me.x(0).x
                Exit Sub
            End If

            ' From here both sides have coefficient 1, so their text can serve as keys.
            Me.x(0).d = 1
            Me.x(1).d = 1
            Me.x(0).ToExpress()
            Me.x(1).ToExpress()

            Dim k As Integer
            Dim j As Integer
            Dim c As Integer
            Dim Z As Integer
            Dim f() As ClassSymVar
            Dim va() As ClassSymVar
            Dim vb() As ClassSymVar
            Dim x As ClassSymVar
            Dim x2 As ClassSymVar = Nothing
            Dim E As Boolean

            ' A sum over anything is split term by term: (a+b)/c becomes a/c + b/c, each quotient
            ' normalized on its own, and Me becomes the sum.
            If Me.x(0).type = 2 Then
                k = Me.x(0).x.Length - 1
                ReDim f(k)
                For i = 0 To k
                    f(i) = New ClassSymVar
                    f(i).type = 4
                    f(i).d = 1
                    ReDim f(i).x(1)
                    f(i).x(0) = Me.x(0).x(i).Copy
                    f(i).x(1) = Me.x(1).Copy
                    f(i).Norm()
                Next
                Me.x = f
                Me.type = 2
                Me.Norm()
                Exit Sub
            End If

            ' va holds the numerator factors and f the denominator factors, one each when a side
            ' is not a product; j is va's last index and k the last index of vb, which collects
            ' surviving denominator factors. Each denominator factor x is paired with the first
            ' numerator factor having the same expressoNOd, which for powers is the base text, and
            ' their coefficients go into Me.d.
            ReDim f(0)
            ReDim va(0)
            ReDim vb(0)
            E = True
            If Me.x(0).type = 3 Then
                va = Me.x(0).x
            Else
                va(0) = Me.x(0)
            End If
            If Me.x(1).type = 3 Then
                f = Me.x(1).x
            Else
                f(0) = Me.x(1)
            End If
            j = va.Length - 1
            k = -1
            For i = 0 To f.Length - 1
                x = f(i)
                E = True
                For c = 0 To j
                    If x.expressoNOd = va(c).expressoNOd Then
                        Me.d *= va(c).d / x.d
                        x.d = 1
                        va(c).d = 1
                        va(c).ToExpress()
                        x.ToExpress()

                        ' The labels do exponent arithmetic: x2 is the numerator exponent minus
                        ' the denominator exponent, using 1 for a side that is not a power, and
                        ' two non-powers simply cancel at Rimuovi. Example: a^5/a^2 gives x2 = 5 +
                        ' (-2) = 3, so the numerator factor becomes a^3; a/a^3 gives 1 - 3 = -2,
                        ' so it becomes a^-2 in the numerator.
                        If x.type <> 5 Then GoTo ADD_denominatore
                        x2 = New ClassSymVar
                        x2.d = 1
                        x2.type = 2
                        ReDim x2.x(1)
                        x2.x(1) = x.x(1)
                        x2.x(1).d = -x2.x(1).d
                        x2.x(1).ToExpress()
                        If va(c).type = 5 Then
                            x2.x(0) = va(c).x(1)
                        Else
                            x2.x(0) = Me.One
                        End If
' After normalization a zero exponent removes the numerator factor, so a^2/a^2 leaves nothing. At
' Confronta, 1 leaves the bare base, -1 moves the bare base into the denominator list and removes
' it from the numerator, and any other exponent makes the numerator factor base^x2.
Normalizza:
                        x2.Norm()
                        If Not x2.IsZero Then GoTo Confronta
' Later numerator factors shift down one place. When the numerator empties, j becomes -1 and the
' array keeps its old size; the assembly at Fine decides by j.
Rimuovi:
                        'lo rimuovo da va
                        j -= 1
                        For Z = c To j
                            va(Z) = va(Z + 1)
                        Next
                        If j >= 0 Then
                            ReDim Preserve va(j)
                        End If
                        GoTo Trovato
Confronta:
                        If x2.IsOne Then
                            If x.type = 5 Then
                                va(c) = x.x(0).Copy
                            Else
                                va(c) = va(c).x(0).Copy
                            End If
                            GoTo Trovato
                        End If
                        If x2.IsInvOne Then
                            'al denominatore
                            k += 1
                            ReDim Preserve vb(k)
                            If x.type = 5 Then
                                vb(k) = x.x(0).Copy
                            Else
                                vb(k) = va(c).x(0).Copy
                            End If
                            GoTo Rimuovi
                        End If
                        If va(c).type <> 5 Then
                            Dim pb As ClassSymVar = va(c).Copy
                            ReDim va(c).x(1)
                            va(c).x(0) = pb
                            va(c).type = 5
                        End If
                        va(c).x(1) = x2
                        va(c).ToExpress()
                        GoTo Trovato
ADD_denominatore:
                        If va(c).type <> 5 Then GoTo Rimuovi
                        x2 = New ClassSymVar
                        x2.d = 1
                        x2.type = 2
                        ReDim x2.x(1)
                        x2.x(0) = va(c).x(1)
                        x2.x(1) = New ClassSymVar
                        x2.x(1).type = 0
                        x2.x(1).d = -1
                        x2.x(1).ToExpress()
                        GoTo Normalizza
Trovato:
                        E = False
                        Exit For
                    End If
                Next

                ' A denominator factor with no partner in the numerator is kept unchanged in vb.
                If E Then
                    k += 1
                    ReDim Preserve vb(k)
                    vb(k) = x
                End If
            Next
            ' Reciprocal identities: a tan, cot, tanh or coth left in the denominator moves to the
            ' numerator as cot, tan, coth or tanh. Its slot is refilled from the last denominator
            ' factor and c is stepped back so that factor is checked too.
            If k >= 0 Then
                'c'è almeno un denominatore
                c = 0
                Do While c <= k
                    Select Case vb(c).type
                        Case 24
                            'tan()
                            j += 1
                            ReDim Preserve va(j)
                            va(j) = vb(c)
                            va(j).type = 26
                            va(j).ToExpress()
                            vb(c) = vb(k)
                            k -= 1
                            If k < 0 Then
                                Exit Do
                            Else
                                ReDim Preserve vb(k)
                                c -= 1
                            End If
                        Case 26
                            'cot()
                            j += 1
                            ReDim Preserve va(j)
                            va(j) = vb(c)
                            va(j).type = 24
                            va(j).ToExpress()
                            vb(c) = vb(k)
                            k -= 1
                            If k < 0 Then
                                Exit Do
                            Else
                                ReDim Preserve vb(k)
                                c -= 1
                            End If
                        Case 25
                            'tanh()
                            j += 1
                            ReDim Preserve va(j)
                            va(j) = vb(c)
                            va(j).type = 41
                            va(j).ToExpress()
                            vb(c) = vb(k)
                            k -= 1
                            If k < 0 Then
                                Exit Do
                            Else
                                ReDim Preserve vb(k)
                                c -= 1
                            End If
                        Case 41
                            'coth()
                            j += 1
                            ReDim Preserve va(j)
                            va(j) = vb(c)
                            va(j).type = 25
                            va(j).ToExpress()
                            vb(c) = vb(k)
                            k -= 1
                            If k < 0 Then
                                Exit Do
                            Else
                                ReDim Preserve vb(k)
                                c -= 1
                            End If
                    End Select
                    c += 1
                Loop
                ' With a partner of the same argument text in the numerator, tan/sin becomes
                ' 1/cos, tanh/sinh becomes 1/cosh, cot/cos becomes 1/sin and coth/cosh becomes
                ' 1/sinh. The numerator factor is removed and c is stepped back so the rewritten
                ' denominator factor is checked again; an emptied numerator jumps straight to
                ' Fine.
                c = 0
                Do While c <= k
                    Select Case vb(c).type
                        Case 21
                            'tan(x)/sin(x)=1/cos(x)
                            For i = 0 To j
                                If va(i).type = 24 AndAlso va(i).x(0).express = vb(c).x(0).express Then
                                    vb(c).type = 14
                                    vb(c).ToExpress()
                                    va(i) = va(j)
                                    j -= 1
                                    If j = -1 Then
                                        GoTo Fine
                                    End If
                                    ReDim Preserve va(j)
                                    c -= 1
                                    Exit For
                                End If
                            Next
                        Case 22
                            'tanh(x)/sinh(x)=1/cosh(x)
                            For i = 0 To j
                                If va(i).type = 25 AndAlso va(i).x(0).express = vb(c).x(0).express Then
                                    vb(c).type = 15
                                    vb(c).ToExpress()
                                    va(i) = va(j)
                                    j -= 1
                                    If j = -1 Then
                                        GoTo Fine
                                    End If
                                    ReDim Preserve va(j)
                                    c -= 1
                                    Exit For
                                End If
                            Next
                        Case 14
                            'cot(x)/cos(x)=1/sin(x)
                            For i = 0 To j
                                If va(i).type = 26 AndAlso va(i).x(0).express = vb(c).x(0).express Then
                                    vb(c).type = 21
                                    vb(c).ToExpress()
                                    va(i) = va(j)
                                    j -= 1
                                    If j = -1 Then
                                        GoTo Fine
                                    End If
                                    ReDim Preserve va(j)
                                    c -= 1
                                    Exit For
                                End If
                            Next
                        Case 15
                            'coth(x)/cosh(x)=1/sinh(x)
                            For i = 0 To j
                                If va(i).type = 41 AndAlso va(i).x(0).express = vb(c).x(0).express Then
                                    vb(c).type = 22
                                    vb(c).ToExpress()
                                    va(i) = va(j)
                                    j -= 1
                                    If j = -1 Then
                                        GoTo Fine
                                    End If
                                    ReDim Preserve va(j)
                                    c -= 1
                                    Exit For
                                End If
                            Next
                    End Select
                    c += 1
                Loop
            End If
' Assembly: with no denominator left the result is the number Me.d, the single numerator factor or
' the product of the numerator factors. Otherwise the denominator is the single factor or a
' product, the numerator is 1, the single factor or a product, and a numerator that normalizes to
' zero turns Me into a number as at the start.
Fine:
            If k = -1 Then
                If j = -1 Then
                    Me.type = 0
                    ReDim Me.x(0)
                    Exit Sub
                End If
                If j = 0 Then
                    'x/1
                    Me.type = va(0).type
                    Me.d *= va(0).d
                    If Me.type = 0 Then
                        ReDim Me.x(0)
                    ElseIf Me.type = 1 Then
                        Me.v = va(0).v
                        ReDim Me.x(0)
                    Else
                        Me.x = va(0).x
                    End If
                Else
                    'ho tolto la x a denominatore
                    Me.type = 3
                    Me.x = va
                    Me.Norm()
                    Exit Sub
                End If
            Else
                If k = 0 Then
                    Me.x(1) = vb(0).Copy
                Else
                    Me.x(1).type = 3
                    Me.x(1).d = 1
                    Me.x(1).x = vb
                    Me.x(1).Norm()
                End If
                If j = -1 Then
                    Me.x(0) = Me.One
                ElseIf j = 0 Then
                    Me.x(0) = va(0).Copy
                Else
                    Me.x(0) = New ClassSymVar
                    Me.x(0).type = 3
                    Me.x(0).d = 1
                    Me.x(0).x = va
                    Me.x(0).Norm()
                End If
                If Me.x(0).IsZero Then
                    Me.type = 0
                    If Me.x(1).IsZero Then
                        Me.d = 1
                    Else
                        Me.d = 0
                    End If
                    ReDim Me.x(0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Simplifies x(0)^x(1) by cases in order: numeric exponents 0, 1 and -1, numeric bases 0 and
    ''' 1, a fully numeric power evaluated with ^, and a product base distributed over its factors.
    ''' Anything else is left as it is.
    ''' </summary>
    Public Sub NormPower()
        If Me.x(1).type = 0 Then
            'x^0=1
            If Me.x(1).d = 0 Then
                ' x^0 keeps only the coefficient, so Me becomes the number Me.d; because this is
                ' tested first, 0^0 also gives Me.d.
                ReDim Me.x(0)
                Me.type = 0
                Exit Sub
            End If
            'x^1
            If Me.x(1).d = 1 Then
                ' x^1 collapses to the base with its coefficient multiplied in; x^-1 below becomes
                ' the quotient 1/x.
                Me.type = Me.x(0).type
                Me.d *= Me.x(0).d
                Me.v = Me.x(0).v
                Me.x = Me.x(0).x
                Exit Sub
            End If
            'x^(-1)
            If Me.x(1).d = -1 Then
                Me.type = 4
                Me.x(1) = Me.x(0)
                Me.x(0) = One()
                Exit Sub
            End If

        End If
        If Me.x(0).type = 0 Then
            'a^t
            If Me.x(0).d = 0 Then
                ' A numeric zero base gives 0 and a base of 1 leaves the number Me.d.
                ReDim Me.x(0)
                Me.type = 0
                Me.d = 0
                Exit Sub
            End If
            If Me.x(0).d = 1 Then
                ReDim Me.x(0)
                Me.type = 0
                Exit Sub
            End If
            ' Both parts numeric: the power is computed and folded into Me.d, so 5*2^3 gives 5*8 =
            ' 40. A NaN result, as ^ gives for a negative base with a fractional exponent, or an
            ' exception sends control to AVANTI and the power stays symbolic.
            If Me.x(1).type = 0 Then
                Try
                    Dim y As Double
                    y = Me.x(0).d ^ Me.x(1).d
                    If Double.IsNaN(y) Then GoTo AVANTI
                    ReDim Me.x(0)
                    Me.type = 0
                    Me.d *= y
                Catch ex As Exception
                    GoTo AVANTI
                End Try
                Exit Sub
            End If
        End If
AVANTI:

        ' (a*b)^n becomes the product a^n * b^n, each factor a new power holding its own copy of
        ' the exponent.
        If Me.x(0).type = 3 Then
            Dim i As Integer
            Dim x1() As ClassSymVar
            Dim j As Integer
            j = Me.x(0).x.Length - 1
            ReDim x1(j)
            For i = 0 To j
                x1(i) = New ClassSymVar
                x1(i).d = 1
                x1(i).type = 5
                ReDim x1(i).x(1)
                x1(i).x(0) = Me.x(0).x(i)
                x1(i).x(1) = Me.x(1).Copy
            Next
            Me.type = 3
            Me.x = x1
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Normalizes a sum: flattens nested sums, merges like terms by adding coefficients, removes
    ''' terms that cancelled to zero, collapses a one-term sum, sorts terms by text and finally
    ''' factors the first term's coefficient out into Me.d.
    ''' </summary>
    Public Sub NormAdd()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim h As Integer
        Dim p As Integer
        ' Flattening: j serves only as a flag that some term is a sum. A nested sum's coefficient
        ' is multiplied into each of its terms before they are spliced in, the first into the
        ' nested sum's slot and the rest at the end. Example: a + 3*(b+c) becomes a + 3*b + 3*c.
        h = 0
        k = Me.x.Length - 1
        For i = 0 To k
            If Me.x(i).type = 2 Then
                h += Me.x(i).x.Length - 1
                j = 1
            End If
        Next
        Dim a As ClassSymVar
        If j = 1 Then
            ReDim Preserve Me.x(k + h)
            p = k
            For i = 0 To k
                If Me.x(i).type = 2 Then
                    a = Me.x(i)
                    If a.d <> 1 Then
                        h = a.x.Length - 1
                        For j = 0 To h
                            a.x(j).d *= a.d
                            a.x(j).ToExpress()
                        Next
                    End If
                    Me.x(i) = a.x(0)
                    For j = 1 To a.x.Length - 1
                        p += 1
                        Me.x(p) = a.x(j)
                    Next
                End If
            Next
        End If

        'ordino ed accorpo
        'a*2+5t+2*a
        k = Me.x.Length
        ' Like terms: non-powers match on expressoNOd, while powers, whose expressoNOd is only the
        ' base, match on their full text without coefficient. Coefficients add and the duplicate
        ' is replaced by the last live term, k counting live terms. Example: 2*a + 5*t + 3*a gives
        ' 5*a + 5*t; numbers all share the empty key, so 2 + 3 merge into 5.
        i = 0
        Do While i < k
            If Me.x(i).type <> 5 Then
                j = i + 1
                Do While j < k
                    If Me.x(j).type <> 5 Then
                        If Me.x(j).expressoNOd = Me.x(i).expressoNOd Then
                            Me.x(i).d += Me.x(j).d
                            Me.x(i).ToExpress()
                            k -= 1
                            Me.x(j) = Me.x(k)
                        Else
                            j += 1
                        End If
                    Else
                        j += 1
                    End If
                Loop
            Else
                Dim s As String
                s = Me.x(i).expressType5Tostr
                j = i + 1
                Do While j < k
                    If Me.x(j).type = 5 Then
                        If Me.x(j).expressType5Tostr = s Then
                            Me.x(i).d += Me.x(j).d
                            Me.x(i).ToExpress()
                            k -= 1
                            Me.x(j) = Me.x(k)
                        Else
                            j += 1
                        End If
                    Else
                        j += 1
                    End If
                Loop
            End If
            i += 1
        Loop

        ' A single remaining term: Me takes over its type and parts with the coefficients
        ' multiplied, or becomes 0 if that product snaps to zero.
        If k = 1 Then
            Me.d *= Me.x(0).d
            If Math.Abs(Me.d) <= CONST_Error Then
                Me.d = 0
                Me.type = 0
                ReDim Me.x(0)
                Exit Sub
            End If
            Me.type = Me.x(0).type
            If Me.type = 1 Then
                Me.v = Me.x(0).v
                ReDim Me.x(0)
                Exit Sub
            End If
            If Me.type <> 0 Then
                Me.x = Me.x(0).x
                Exit Sub
            End If
            ReDim Me.x(0)
            Exit Sub
        End If

        k -= 1
        ReDim Preserve Me.x(k)

        ' Terms whose coefficient cancelled to about zero are removed by refilling from the end;
        ' if none remain the sum is the number 0, and one remaining term collapses as above.
        i = 0
        Do While i <= k
            If Math.Abs(Me.x(i).d) <= CONST_Error Then
                If k = 0 Then
                    Me.type = 0
                    Me.d = 0
                    ReDim Me.x(0)
                    Exit Sub
                Else
                    Me.x(i) = Me.x(k)
                    k -= 1
                End If
            Else
                i += 1
            End If
        Loop

        If k = 0 Then
            Me.d *= Me.x(0).d
            Me.type = Me.x(0).type
            Me.v = Me.x(0).v
            Me.x = Me.x(0).x
            Exit Sub
        End If

        ReDim Preserve Me.x(k)

        ' Powers temporarily use express as their sort key so x^2 and x^3 do not both sort as the
        ' base x; ToExpress restores them after the selection sort.
        For i = 0 To k
            If Me.x(i).type = 5 Then
                Me.x(i).expressoNOd = Me.x(i).express
            End If
        Next

        For i = 0 To k
            h = i
            For j = i + 1 To k
                If Me.x(h).expressoNOd > Me.x(j).expressoNOd Then
                    h = j
                End If
            Next
            If h > i Then
                Dim VE As ClassSymVar
                VE = Me.x(h)
                Me.x(h) = Me.x(i)
                Me.x(i) = VE
            End If

        Next

        For i = 0 To k
            If Me.x(i).type = 5 Then
                Me.x(i).ToExpress()
            End If
        Next

        ' The first term's coefficient is made 1 by moving it into Me.d and dividing the others by
        ' it. Example: 2*a + 4*b becomes 2*(a + 2*b), so sums that differ only by a factor get the
        ' same expressoNOd and can pair as like factors in NormMul and NormDiv.
        If Me.x(0).d <> 1 Then
            Dim i3 As Double
            i3 = 1 / (Me.x(0).d)
            Me.d *= Me.x(0).d
            Me.x(0).d = 1
            Me.x(0).ToExpress()
            For i = 1 To k
                Me.x(i).d *= i3
                Me.x(i).ToExpress()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Entry point for simplification, dispatching on type with every code from 7 up going to
    ''' NormType. Afterwards d is snapped to exactly 0, 1 or -1 when within CONST_Error, a zero
    ''' turning Me into a number, and the text is rebuilt. Numbers and variables are only snapped
    ''' and re-rendered.
    ''' </summary>
    Sub Norm()
        If Me.type < 2 Then
        ElseIf Me.type = 2 Then
            NormAdd()
        ElseIf Me.type = 3 Then
            NormMul()
        ElseIf Me.type = 4 Then
            NormDiv()
        ElseIf Me.type = 5 Then
            NormPower()
        ElseIf Me.type = 6 Then
            NormMod()
        Else
            NormType()
        End If
        If System.Math.Abs(Me.d) <= CONST_Error Then
            Me.d = 0
            Me.type = 0
        ElseIf System.Math.Abs(Me.d - 1) <= CONST_Error Then
            Me.d = 1
        ElseIf System.Math.Abs(Me.d + 1) <= CONST_Error Then
            Me.d = -1
        End If
        Me.ToExpress()
    End Sub

    'x%y
    Sub NormMod()
        ' Only a modulo of two whole numbers is evaluated: each value is converted to Long and
        ' compared back to the Double to confirm it was whole, and a zero divisor fails the j
        ' test. Example: 7%3 multiplies Me.d by 1, and as with VB's Mod, -7%3 gives -1. An
        ' overflow in the conversion is caught and, like every other case, leaves the node
        ' symbolic.
        If Me.x(0).type = 0 AndAlso Me.x(1).type = 0 Then
            Dim i As Long
            Dim j As Long
            Try
                i = x(0).d
                If i = x(0).d Then
                    j = x(1).d
                    If j = x(1).d AndAlso j Then
                        'x%y
                        Me.type = 0
                        Me.d *= i Mod j
                        ReDim Me.x(0)
                        Me.ToExpress()
                        Exit Sub
                    End If
                End If

            Catch ex As Exception
            End Try
        End If
        Me.ToExpress()
    End Sub

    ''' <summary>
    ''' For a function node: a numeric argument is evaluated into Me.d and the node becomes a
    ''' number, while an argument outside the function's domain jumps to Fine and stays symbolic.
    ''' Otherwise, when the argument has coefficient 1 and is the matching inverse function, the two
    ''' cancel. Several functions are evaluated through My.Forms.FormNumber.Run_Function instead of
    ''' Math.
    ''' </summary>
    Sub NormType()
        Dim gammaFlag As Boolean
        If Me.x(0).type = 0 Then

            Select Case Me.type
                Case 10
                    Me.d *= Math.Abs(Me.x(0).d)
                Case 11 'acos
                    ' acos and asin accept arguments from -1 to 1; log and log10 below need a
                    ' positive argument and sqrt a non-negative one.
                    If Math.Abs(Me.x(0).d) <= 1 Then
                        Me.d *= Math.Acos(Me.x(0).d)
                    Else
                        'nan
                        GoTo Fine
                    End If
                Case 12 'asin
                    If Math.Abs(Me.x(0).d) <= 1 Then
                        Me.d *= Math.Asin(Me.x(0).d)
                    Else
                        'nan
                        GoTo Fine
                    End If
                Case 13 'atan
                    Me.d *= Math.Atan(Me.x(0).d)
                Case 14 'cos
                    Me.d *= My.Forms.FormNumber.Run_Function.Cos(Me.x(0).d)
                Case 15 'cosh
                    Me.d *= Math.Cosh(Me.x(0).d)
                Case 16 'exp
                    Me.d *= Math.Exp(Me.x(0).d)
                Case 17 'log
                    If Me.x(0).d > 0 Then
                        Me.d *= Math.Log(Me.x(0).d)
                    Else
                        'nan
                        GoTo Fine
                    End If
                Case 18 'log10
                    If Me.x(0).d > 0 Then
                        Me.d *= Math.Log10(Me.x(0).d)
                    Else
                        'nan
                        GoTo Fine
                    End If
                Case 19 'round
                    Me.d *= Math.Round(Me.x(0).d)
                Case 20 'sign
                    Me.d *= Math.Sign(Me.x(0).d)
                Case 21 'sin
                    Me.d *= My.Forms.FormNumber.Run_Function.Sin(Me.x(0).d)
                Case 22 'sinh
                    Me.d *= Math.Sinh(Me.x(0).d)
                Case 23 'sqrt
                    If Me.x(0).d >= 0 Then
                        Me.d *= Math.Sqrt(Me.x(0).d)
                    Else
                        'nan
                        GoTo Fine
                    End If
                Case 24 'tan
                    Me.d *= My.Forms.FormNumber.Run_Function.Tan(Me.x(0).d)
                Case 25 'tanh
                    Me.d *= Math.Tanh(Me.x(0).d)
                Case 26 'cot
                    Dim q As Double
                    ' cot is evaluated as 1/tan; a tan of exactly 0 leaves the node symbolic, as
                    ' csc and sec do for a zero sin or cos.
                    q = My.Forms.FormNumber.Run_Function.Tan(Me.x(0).d)
                    If q = 0 Then GoTo Fine
                    Me.d /= q
                Case 28 'acot
                    If Me.x(0).d <> 0 Then
                        Me.d *= Math.Atan(1 / Me.x(0).d)
                    Else
                        GoTo Fine
                    End If
                ' acoth is computed as 0.5*ln((u+1)/(u-1)) and needs that ratio positive, so u = 3
                ' gives 0.5*ln(4/2) = 0.5*ln(2); atanh uses (1+u)/(1-u) the same way.
                Case 29 'acoth
                    If Me.x(0).d <> 1 Then
                        Dim mq As Double
                        mq = (Me.x(0).d + 1) / (Me.x(0).d - 1)
                        If mq > 0 Then
                            Me.d *= (0.5 * Math.Log(mq))
                        Else
                            GoTo Fine
                        End If
                    Else
                        GoTo Fine
                    End If
                Case 30 'csc
                    Dim q As Double
                    q = My.Forms.FormNumber.Run_Function.Sin(Me.x(0).d)
                    If q <> 0 Then
                        Me.d /= q
                    Else
                        GoTo Fine
                    End If
                Case 31 'sec
                    Dim q As Double
                    q = My.Forms.FormNumber.Run_Function.Cos(Me.x(0).d)
                    If q <> 0 Then
                        Me.d /= q
                    Else
                        GoTo Fine
                    End If
                ' asinh and acosh use ln(u + sqrt(u^2 + 1)) and ln(u + sqrt(u^2 - 1)), acosh
                ' needing u >= 1. asec and acsc take acos or asin of 1/u, and asech and acsch use
                ' the logarithm form on 1/u, each guarded against u = 0.
                Case 32 'asinh
                    Me.d *= Math.Log(Me.x(0).d + Math.Sqrt(Me.x(0).d ^ 2 + 1))
                Case 33 'acosh
                    If Me.x(0).d >= 1 Then
                        Me.d *= Math.Log(Me.x(0).d + Math.Sqrt(Me.x(0).d ^ 2 - 1))
                    Else
                        GoTo Fine
                    End If
                Case 34 'atanh
                    If Me.x(0).d <> 1 Then
                        Dim mq As Double
                        mq = (Me.x(0).d + 1) / (1 - Me.x(0).d)
                        If mq > 0 Then
                            Me.d *= (0.5 * Math.Log(mq))
                        Else
                            GoTo Fine
                        End If
                    Else
                        GoTo Fine
                    End If
                Case 35 'asec
                    If Me.x(0).d <> 0 Then
                        Dim mq As Double
                        mq = 1 / Me.x(0).d
                        If Math.Abs(mq) <= 1 Then
                            Me.d *= Math.Acos(mq)
                        Else
                            GoTo Fine
                        End If
                    Else
                        GoTo Fine
                    End If
                Case 36 'acsc
                    If Me.x(0).d <> 0 Then
                        Dim mq As Double
                        mq = 1 / Me.x(0).d
                        If Math.Abs(mq) <= 1 Then
                            Me.d *= Math.Asin(mq)
                        Else
                            GoTo Fine
                        End If
                    Else
                        GoTo Fine
                    End If
                Case 37 'asech
                    If Me.x(0).d <> 0 Then
                        Dim mq As Double
                        mq = 1 / Me.x(0).d
                        If mq >= 1 Then
                            Me.d *= Math.Log(mq + Math.Sqrt(mq ^ 2 - 1))
                        Else
                            GoTo Fine
                        End If
                    Else
                        GoTo Fine
                    End If
                Case 38 'acsch
                    If Me.x(0).d <> 0 Then
                        Dim mq As Double
                        mq = 1 / Me.x(0).d
                        Me.d *= Math.Log(mq + Math.Sqrt(mq ^ 2 + 1))
                    Else
                        GoTo Fine
                    End If
                Case 39 'sech
                    Me.d /= Math.Cosh(Me.x(0).d)
                Case 40 'csch
                    If Me.x(0).d = 0 Then GoTo Fine
                    Me.d /= Math.Sinh(Me.x(0).d)
                Case 41 'coth
                    If Me.x(0).d = 0 Then GoTo Fine
                    Me.d /= Math.Tanh(Me.x(0).d)
                Case 51 'erf
                    Me.d *= My.Forms.FormNumber.Run_Function.Erf(Me.x(0).d)
                Case 52 'gamma
                    Me.d *= My.Forms.FormNumber.Run_Function.Gamma(Me.x(0).d, gammaFlag)
                Case 53 'digamma
                    Me.d *= My.Forms.FormNumber.Run_Function.Digamma(Me.x(0).d)
            End Select
            ' Whichever case ran, the node is now the number Me.d and its argument is discarded.
            Me.type = 0
            ReDim Me.x(0)
            Me.ToExpress()
            Exit Sub
        End If

        ' Inverse cancellation applies only when the inner function is unscaled, so sin(asin(2*t))
        ' becomes 2*t but sin(2*asin(t)) is kept. At Inversa, Me adopts the inner argument's type,
        ' variable or children, and multiplies in its coefficient.
        If Me.x(0).d = 1 Then
            'funzione applicata alla sua inversa
            Select Case Me.type
                Case 13 'atan(tan(x))
                    If Me.x(0).type = 24 Then GoTo Inversa
                Case 14 'cos(acos(x))
                    If Me.x(0).type = 11 Then GoTo Inversa
                Case 15 'cosh(acosh(x))
                    If Me.x(0).type = 33 Then GoTo Inversa
                Case 16 'exp(log(x))
                    If Me.x(0).type = 17 Then GoTo Inversa
                Case 17 'log(exp(x))
                    If Me.x(0).type = 16 Then GoTo Inversa
                Case 21 'sin(asin(x))
                    If Me.x(0).type = 12 Then GoTo Inversa
                Case 22 'sinh(asinh(x))
                    If Me.x(0).type = 32 Then GoTo Inversa
                Case 24 'tan(atan(x))
                    If Me.x(0).type = 13 Then GoTo Inversa
                Case 25 'tanh(atanh(x))
                    If Me.x(0).type = 34 Then GoTo Inversa
                Case 26 'cot(acot(x))
                    If Me.x(0).type = 28 Then GoTo Inversa
                Case 28 'acot(cot(x))
                    If Me.x(0).type = 26 Then GoTo Inversa
                Case 29 'acoth(coth(x))
                    If Me.x(0).type = 41 Then GoTo Inversa
                Case 41 'coth(acoth(x))
                    If Me.x(0).type = 29 Then GoTo Inversa
            End Select
        End If
        GoTo Fine

Inversa:
        Me.type = Me.x(0).x(0).type
        Me.d *= Me.x(0).x(0).d
        If Me.type = 0 Then
            ReDim Me.x(0)
        ElseIf Me.type = 1 Then
            Me.v = Me.x(0).x(0).v
            ReDim Me.x(0)
        Else
            Me.x = Me.x(0).x(0).x
        End If

Fine:
        Me.ToExpress()
    End Sub

    ''' <summary>
    ''' Returns a new tree for the derivative with respect to the variable named dx, built from the
    ''' sum, product, quotient and power rules and normalized as it is built; function nodes go to
    ''' DiffType. Any variable with another name counts as a constant.
    ''' </summary>
    Function Diff(ByRef dx As String) As ClassSymVar
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim u As ClassSymVar = Nothing
        Select Case Me.type
            Case 0
                Return Me.Zero
            Case 1
                ' The derivative of d*v with respect to v is the number d, made from a fresh One
                ' with its value and text set from d.
                If Me.v = dx Then
                    u = Me.One
                    u.d = d
                    u.express = d.ToString
                    Return u
                End If
                Return Me.Zero
            ' Sum rule: term derivatives that are numeric zero are dropped; one surviving term is
            ' returned with the sum's coefficient multiplied in, several form a new normalized
            ' sum.
            Case 2
                'y1+y2 = dy1/dx + dy2/dx
                u = New ClassSymVar
                u.d = Me.d
                u.type = 2
                j = Me.x.Length - 1
                ReDim u.x(j)
                k = 0
                For i = 0 To j
                    u.x(k) = Me.x(i).Diff(dx)
                    If Not (u.x(k).IsZero) Then
                        k += 1
                    End If
                Next
                If k = 0 Then
                    Return Me.Zero
                ElseIf k = 1 Then
                    u = u.x(0).Copy
                    u.d *= Me.d
                    u.ToExpress()
                Else
                    ReDim Preserve u.x(k - 1)
                    u.Norm()
                End If
                Return u
            ' Product rule: for each factor with a nonzero derivative, a product of copies of the
            ' other factors, with that factor replaced by its derivative, becomes one term of the
            ' result sum. Example: for 3*a*t with dx = t only t survives, giving a*1, which
            ' normalizes to 3*a.
            Case 3
                'y1*y2 = dy1/dx*y2 + y1*dy2/dx
                Dim F1 As ClassSymVar
                Dim F2 As ClassSymVar
                u = New ClassSymVar
                j = Me.x.Length - 1
                ReDim u.x(j)
                u.d = Me.d
                u.type = 2
                k = 0
                For i = 0 To j
                    F1 = Me.x(i).Diff(dx)
                    If Not (F1.IsZero) Then
                        F2 = New ClassSymVar
                        F2.d = 1
                        F2.type = 3
                        ReDim F2.x(j)
                        Dim k3 As Integer
                        For k3 = 0 To j
                            If k3 = i Then
                                F2.x(k3) = F1
                            Else
                                F2.x(k3) = Me.x(k3).Copy
                            End If
                        Next
                        F2.Norm()
                        u.x(k) = F2
                        k += 1
                    End If
                Next
                If k = 0 Then
                    Return Me.Zero
                Else

                    ReDim Preserve u.x(k - 1)
                    u.Norm()
                    Return u
                End If
            ' Quotient rule (F1*y2 - F2*y1)/(y2*y2), where F1 and F2 are the derivatives of
            ' numerator y1 and denominator y2; a zero part is left out of the numerator and the
            ' quotient's coefficient goes on the result.
            Case 4
                Dim F3 As ClassSymVar
                Dim F1 As ClassSymVar
                Dim F2 As ClassSymVar
                'dy1/dx/y2 - y1/y2^2* dy2/dx= (dy1/dx*y2-y1*dy2/dx)/y2^2
                F1 = Me.x(0).Diff(dx)
                F2 = Me.x(1).Diff(dx)
                If F1.IsZero And F2.IsZero Then
                    Return F1
                Else
                    Dim x9 As ClassSymVar

                    x9 = New ClassSymVar
                    x9.type = 3
                    x9.d = 1
                    ReDim x9.x(1)
                    x9.x(0) = Me.x(1).Copy
                    x9.x(1) = Me.x(1).Copy
                    x9.Norm()

                    Dim i9 As ClassSymVar
                    Dim i8 As ClassSymVar
                    If F1.IsZero() Then
                        i9 = F1
                    Else
                        i9 = New ClassSymVar
                        i9.d = 1
                        i9.type = 3
                        ReDim i9.x(1)
                        i9.x(0) = F1
                        i9.x(1) = Me.x(1)
                        i9.Norm()
                    End If

                    If F2.IsZero() Then
                        i8 = F2
                    Else
                        i8 = New ClassSymVar
                        i8.d = -1
                        i8.type = 3
                        ReDim i8.x(1)
                        i8.x(0) = F2
                        i8.x(1) = Me.x(0)
                        i8.Norm()
                    End If

                    F3 = New ClassSymVar

                    F3.type = 4
                    F3.d = Me.d
                    ReDim F3.x(1)

                    F3.x(1) = x9
                    If F1.IsZero Then
                        F3.x(0) = i8
                    ElseIf F2.IsZero Then
                        F3.x(0) = i9
                    Else
                        x9 = New ClassSymVar
                        x9.type = 2
                        x9.d = 1
                        ReDim x9.x(1)
                        x9.x(0) = i9
                        x9.x(1) = i8
                        x9.Norm()
                        F3.x(0) = x9
                    End If
                    F3.Norm()
                    Return F3
                End If
            ' Power rule for y1^y2: F2*y1^y2*ln(y1) + F1*y2*y1^(y2-1). When only one derivative is
            ' nonzero just that term is returned, so x^3 with dx = x gives only the second term,
            ' 3*x^2.
            Case 5
                Dim F1 As ClassSymVar
                Dim F2 As ClassSymVar
                Dim F0 As ClassSymVar
                Dim F3 As ClassSymVar
                Dim dyl1 As ClassSymVar = Nothing
                Dim dyl2 As ClassSymVar = Nothing
                ' dy1/dx^y2 = dy1/dx*y2*y1^(y2-1)+dy2/dx*y1^(y2)*ln(y1)
                F2 = Me.x(1).Diff(dx)
                F1 = Me.x(0).Diff(dx)
                If F1.IsZero And F2.IsZero Then
                    Return F1
                Else
                    If Not F2.IsZero Then
                        F0 = New ClassSymVar
                        F0.d = 1
                        F0.type = 17
                        F0.x(0) = Me.x(0).Copy
                        F0.Norm()

                        dyl1 = New ClassSymVar
                        dyl1.d = 1
                        dyl1.type = 3
                        ReDim dyl1.x(2)
                        dyl1.x(0) = F2
                        dyl1.x(1) = Me.Copy
                        dyl1.x(1).d = 1
                        dyl1.x(1).ToExpress()
                        dyl1.x(2) = F0
                        dyl1.Norm()
                        If F1.IsZero() Then
                            dyl1.d *= Me.d
                            dyl1.ToExpress()
                            Return dyl1
                        End If
                    End If

                    If Not F1.IsZero Then
                        dyl2 = New ClassSymVar
                        dyl2.type = 2
                        dyl2.d = 1
                        ReDim dyl2.x(1)
                        dyl2.x(0) = Me.x(1).Copy
                        dyl2.x(1) = Me.One
                        dyl2.x(1).d = -1
                        dyl2.x(1).ToExpress()
                        dyl2.Norm()

                        F0 = New ClassSymVar
                        F0.d = 1
                        F0.type = 5
                        ReDim F0.x(1)
                        F0.x(0) = Me.x(0).Copy
                        F0.x(1) = dyl2
                        F0.Norm()

                        dyl2 = New ClassSymVar
                        dyl2.d = 1
                        dyl2.type = 3
                        ReDim dyl2.x(2)
                        dyl2.x(0) = F1
                        dyl2.x(1) = Me.x(1).Copy
                        dyl2.x(2) = F0
                        dyl2.Norm()
                        If F2.IsZero() Then
                            dyl2.d *= Me.d
                            dyl2.ToExpress()
                            Return dyl2
                        End If

                    End If

                    F3 = New ClassSymVar
                    F3.type = 2
                    F3.d = Me.d
                    ReDim F3.x(1)
                    F3.x(0) = dyl1
                    F3.x(1) = dyl2
                    F3.Norm()
                    Return F3
                End If
            Case Else
                Return Me.DiffType(dx)
        End Select
    End Function

    ''' <summary>
    ''' Chain rule for one-argument functions: z is the derivative of the argument, and a zero z
    ''' returns at once. Cases that return directly build z over an expression in the argument and
    ''' carry Me.d themselves; the rest leave in u the outer derivative at the argument and fall
    ''' through to the combination at the end.
    ''' </summary>
    Function DiffType(ByRef dx As String) As ClassSymVar
        Dim u As ClassSymVar = Nothing
        Dim z As ClassSymVar = Me.x(0).Diff(dx)
        If z.IsZero Then
            'sin(0)=0
            Return z
        End If
        Dim p As ClassSymVar
        Dim l As ClassSymVar
        Select Case Me.type
            Case 10 'abs
                u = New ClassSymVar
                u.type = 20
                u.d = 1
                ' The derivative of abs is sign of the same argument, placed in the constructor's
                ' empty slot.
                u.x(0) = Me.x(0).Copy
                u.Norm()
            Case 11 'acos
                'dy/dx=-(1-x^2)^-(1/2)
                p = New ClassSymVar
                p.type = 2
                p.d = 1
                ReDim p.x(1)
                p.x(0) = Me.One
                ' Square(-1) on this function node squares its argument, so p is 1 - arg^2 and the
                ' result is -z/sqrt(1 - arg^2).
                p.x(1) = Me.Square(-1)
                p.Norm()
                l = New ClassSymVar
                l.d = 1
                l.type = 23
                l.x(0) = p
                l.Norm()

                u = New ClassSymVar
                u.d = -Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = l
                u.Norm()
                Return u
            Case 12 'asin
                'dy/dx=(1-x^2)^-(1/2)
                p = New ClassSymVar
                p.type = 2
                p.d = 1
                ReDim p.x(1)
                p.x(0) = Me.One
                p.x(1) = Me.Square(-1)
                p.Norm()

                l = New ClassSymVar
                l.d = 1
                l.type = 23
                l.x(0) = p
                l.Norm()

                u = New ClassSymVar
                u.d = Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = l
                u.Norm()
                Return u
            Case 13 'atan
                p = New ClassSymVar
                p.type = 2
                p.d = 1
                ReDim p.x(1)
                p.x(0) = Me.One
                p.x(1) = Me.Square(1)
                p.Norm()
                u = New ClassSymVar
                u.d = Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = p
                u.Norm()
                Return u
            Case 14 'cos
                u = New ClassSymVar
                u.type = 21
                u.d = -1
                u.x(0) = Me.x(0).Copy
                u.Norm()
            Case 15 'cosh
                u = New ClassSymVar
                u.type = 22
                u.d = 1
                u.x(0) = Me.x(0).Copy
                u.Norm()
            Case 16 'exp
                u = New ClassSymVar
                u.type = 16
                u.d = 1
                u.x(0) = Me.x(0).Copy
                u.Norm()
            Case 17 'log
                u = New ClassSymVar
                ' d/dx log(arg) = z/arg, with the argument copied into the denominator.
                u.type = 4
                u.d = Me.d
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = Me.x(0).Copy
                u.Norm()
                Return u
            Case 18 'log10
                u = New ClassSymVar
                u.type = 4
                u.d = Me.d * 0.434294481903252
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = Me.x(0).Copy
                u.Norm()
                Return u
            Case 19, 20 'round&sign
                Return Me.Zero
            Case 21 'sin
                u = New ClassSymVar
                u.d = 1
                u.type = 14
                u.x(0) = Me.x(0).Copy
                u.Norm()
            Case 22 'sinh
                u = New ClassSymVar
                u.d = 1
                u.type = 15
                u.x(0) = Me.x(0).Copy
                u.Norm()
            Case 23 'sqrt
                l = New ClassSymVar
                ' d/dx sqrt(arg) = z/(2*sqrt(arg)): the 0.5 joins the coefficient and the
                ' denominator is a copy of this node with d reset to 1.
                l.d = Me.d * 0.5
                l.type = 4
                ReDim l.x(1)
                l.x(0) = z
                l.x(1) = Me.Copy
                l.x(1).d = 1
                l.x(1).ToExpress()
                l.Norm()
                Return l
            Case 24 'tan  1+tan(x)^2
                ' 1 + tan(arg)^2 is built from an unscaled copy of this node squared; tanh and
                ' coth below use 1 - f^2 and cot uses -(1 + cot^2).
                l = New ClassSymVar
                l.type = 5
                l.d = 1
                ReDim l.x(1)
                l.x(0) = Me.Copy
                l.x(0).d = 1
                l.x(0).ToExpress()
                l.x(1) = Me.One
                l.x(1).d = 2
                l.x(1).ToExpress()
                l.Norm()
                u = New ClassSymVar
                u.type = 2
                u.d = 1
                ReDim u.x(1)
                u.x(0) = Me.One
                u.x(1) = l
                u.Norm()
            Case 25, 41 'tanh&coth  1-tanh(x)^2, 1-coth(x)^2
                l = New ClassSymVar
                l.type = 5
                l.d = -1
                ReDim l.x(1)
                l.x(0) = Me.Copy
                l.x(0).d = 1
                l.x(0).ToExpress()
                l.x(1) = Me.One
                l.x(1).d = 2
                l.x(1).ToExpress()
                l.Norm()

                u = New ClassSymVar
                u.type = 2
                u.d = 1
                ReDim u.x(1)
                u.x(0) = Me.One
                u.x(1) = l
                u.Norm()
            Case 26 'cot  -(1+cot(x)^2)
                p = New ClassSymVar
                p.type = 5
                p.d = 1
                ReDim p.x(1)
                p.x(0) = Me.Copy
                p.x(0).d = 1
                p.x(0).ToExpress()
                p.x(1) = Me.One
                p.x(1).d = 2
                p.x(1).ToExpress()
                p.Norm()

                u = New ClassSymVar
                u.type = 2
                u.d = -1
                ReDim u.x(1)
                u.x(0) = Me.One
                u.x(1) = p
                u.Norm()
            Case 28 'acot  -1/(x^2 + 1)
                p = New ClassSymVar
                p.type = 2
                p.d = -1
                ReDim p.x(1)
                p.x(0) = Me.One
                p.x(1) = Me.Square(1)
                p.Norm()

                u = New ClassSymVar
                u.d = Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = p
                u.Norm()
                Return u
            Case 29, 34 'atanh&acoth 1/(1 - x^2)
                p = New ClassSymVar
                p.type = 2
                p.d = 1
                ReDim p.x(1)
                p.x(0) = Me.One
                p.x(1) = Me.Square(-1)
                p.Norm()

                u = New ClassSymVar
                u.d = Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = p
                u.Norm()
                Return u
            Case 30 'csc
                'd/dx csc(x) = -cot(x)/sin(x)
                u = New ClassSymVar
                u.type = 4
                u.d = -1
                ReDim u.x(1)
                u.x(0) = New ClassSymVar
                u.x(0).x(0) = Me.x(0).Copy
                u.x(0).d = 1
                u.x(0).type = 26
                u.x(0).Norm()
                u.x(1) = New ClassSymVar
                u.x(1).x(0) = Me.x(0).Copy
                u.x(1).d = 1
                u.x(1).type = 21
                u.x(1).Norm()
                u.Norm()
            Case 31 'sec
                'd/dx sec(x) = tan(x)/cos(x)
                u = New ClassSymVar
                u.type = 4
                u.d = 1
                ReDim u.x(1)
                u.x(0) = New ClassSymVar
                u.x(0).x(0) = Me.x(0).Copy
                u.x(0).d = 1
                u.x(0).type = 24
                u.x(0).Norm()
                u.x(1) = New ClassSymVar
                u.x(1).x(0) = Me.x(0).Copy
                u.x(1).d = 1
                u.x(1).type = 14
                u.x(1).Norm()
                u.Norm()
            Case 32 'asinh
                '1/sqrt(1+x^2)
                p = New ClassSymVar
                p.type = 2
                p.d = 1
                ReDim p.x(1)
                p.x(0) = Me.One
                p.x(1) = Me.Square(1)
                p.Norm()

                u = New ClassSymVar
                u.d = Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = New ClassSymVar
                u.x(1).d = 1
                u.x(1).type = 23
                u.x(1).x(0) = p
                u.x(1).Norm()

                u.Norm()
                Return u
            Case 33 'acosh
                '1/(sqrt(x+1)*sqrt(x-1))
                p = New ClassSymVar
                p.type = 23
                p.d = 1
                p.x(0) = New ClassSymVar
                p.x(0).type = 2
                p.x(0).d = 1
                ReDim p.x(0).x(1)
                p.x(0).x(0) = Me.One
                p.x(0).x(0).d = -1
                p.x(0).x(0).ToExpress()
                p.x(0).x(1) = Me.x(0).Copy
                p.Norm()

                l = New ClassSymVar
                l.type = 23
                l.d = 1
                l.x(0) = New ClassSymVar
                l.x(0).type = 2
                l.x(0).d = 1
                ReDim l.x(0).x(1)
                l.x(0).x(0) = Me.One
                l.x(0).x(0).d = 1
                l.x(0).x(0).ToExpress()
                l.x(0).x(1) = Me.x(0).Copy
                l.Norm()

                u = New ClassSymVar
                u.d = 1
                u.type = 3
                ReDim u.x(1)
                u.x(0) = l
                u.x(1) = p
                u.Norm()

                p = u
                u = New ClassSymVar
                u.d = Me.d
                ReDim u.x(1)
                u.x(1) = p
                u.x(0) = z
                u.type = 4
                u.Norm()
                Return u
            Case 35 'asec  1/(x^2*sqrt(1 - x^(-2)))
                ' 1 - 1/arg^2 is built as 1 plus the quotient -1/arg^2, whose square comes from
                ' Square(1) on this node's argument; the same pattern serves acsc and acsch.
                p = New ClassSymVar
                p.d = 1
                p.type = 2
                ReDim p.x(1)
                p.x(0) = Me.One
                Dim p1 As New ClassSymVar
                p1.d = -1
                p1.type = 4
                ReDim p1.x(1)
                p1.x(0) = Me.One
                p1.x(1) = Me.Square(1)
                p1.Norm()
                p.x(1) = p1
                p.Norm()


                l = New ClassSymVar
                l.d = 1
                l.type = 23
                l.x(0) = p
                l.Norm()

                p = New ClassSymVar
                p.d = 1
                p.type = 3
                ReDim p.x(1)
                p.x(0) = Me.Square(1)
                p.x(1) = l
                p.Norm()

                u = New ClassSymVar
                u.d = Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = p
                u.Norm()
                Return u
            Case 36 'acsc   -1/(x^2*sqrt(1 - x^(-2)))
                p = New ClassSymVar
                p.d = 1
                p.type = 2
                ReDim p.x(1)
                p.x(0) = Me.One
                Dim p15 As New ClassSymVar
                p15.d = -1
                p15.type = 4
                ReDim p15.x(1)
                p15.x(0) = Me.One
                p15.x(1) = Me.Square(1)
                p15.Norm()
                p.x(1) = p15
                p.Norm()


                l = New ClassSymVar
                l.d = 1
                l.type = 23
                l.x(0) = p
                l.Norm()

                p = New ClassSymVar
                p.d = 1
                p.type = 3
                ReDim p.x(1)
                p.x(0) = Me.Square(1)
                p.x(1) = l
                p.Norm()

                u = New ClassSymVar
                u.d = -Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = p
                u.Norm()
                Return u
            Case 37 'asech  -1/(x*sqrt(1 - x^2))
                p = New ClassSymVar
                p.type = 2
                p.d = 1
                ReDim p.x(1)
                p.x(0) = Me.One
                p.x(1) = Me.Square(-1)
                p.Norm()

                l = New ClassSymVar
                l.d = 1
                l.type = 23
                l.x(0) = p
                l.Norm()

                p = New ClassSymVar
                p.d = 1
                p.type = 3
                ReDim p.x(1)
                p.x(0) = Me.x(0).Copy
                p.x(1) = l
                p.Norm()

                u = New ClassSymVar
                u.d = -Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = p
                u.Norm()
                Return u
            Case 38 'acsch  -1/(x^2*sqrt(1 + x^(-2)))
                p = New ClassSymVar
                p.d = 1
                p.type = 2
                ReDim p.x(1)
                p.x(0) = Me.One
                Dim p16 As New ClassSymVar
                p16.d = 1
                p16.type = 4
                ReDim p16.x(1)
                p16.x(0) = Me.One
                p16.x(1) = Me.Square(1)
                p16.Norm()
                p.x(1) = p16
                p.Norm()

                l = New ClassSymVar
                l.d = 1
                l.type = 23
                l.x(0) = p
                l.Norm()

                p = New ClassSymVar
                p.d = 1
                p.type = 3
                ReDim p.x(1)
                p.x(0) = Me.Square(1)
                p.x(1) = l
                p.Norm()

                u = New ClassSymVar
                u.d = -Me.d
                u.type = 4
                ReDim u.x(1)
                u.x(0) = z
                u.x(1) = p
                u.Norm()
                Return u
            Case 39 'sech
                'd/dx sech(x) = -tanh(x)/cosh(x)
                u = New ClassSymVar
                u.type = 4
                u.d = -1
                ReDim u.x(1)
                u.x(0) = New ClassSymVar
                u.x(0).x(0) = Me.x(0).Copy
                u.x(0).d = 1
                u.x(0).type = 25
                u.x(0).Norm()
                u.x(1) = New ClassSymVar
                u.x(1).x(0) = Me.x(0).Copy
                u.x(1).d = 1
                u.x(1).type = 15
                u.x(1).Norm()
                u.Norm()
            Case 40 'csch
                'd/dx csch(x) = -coth(x)/sinh(x)
                u = New ClassSymVar
                u.type = 4
                u.d = -1
                ReDim u.x(1)
                u.x(0) = New ClassSymVar
                u.x(0).x(0) = Me.x(0).Copy
                u.x(0).d = 1
                u.x(0).type = 41
                u.x(0).Norm()
                u.x(1) = New ClassSymVar
                u.x(1).x(0) = Me.x(0).Copy
                u.x(1).d = 1
                u.x(1).type = 22
                u.x(1).Norm()
                u.Norm()
            Case 51 'erf
                'erf'=2/sqrt(pi)*exp(-x^2)
                u = New ClassSymVar
                u.type = 16
                u.d = 1.12837916709551
                ' Square(-1) supplies -arg^2 as the exponent.
                u.x(0) = Me.Square(-1)
                u.Norm()
            Case 52 'gamma
                'digamma(x)*gamma(x)
                u = New ClassSymVar
                u.type = 3
                u.d = 1
                ReDim u.x(1)
                u.x(0) = Me.Copy
                u.x(0).d = 1
                u.x(0).ToExpress()
                u.x(1) = Me.Copy
                u.x(1).d = 1
                u.x(1).type = 53
                u.x(1).ToExpress()
                u.Norm()
        End Select
        ' Combination: when z is 1 the outer derivative is the result, when the outer derivative
        ' is 1 z is, and otherwise their product; Me.d multiplies in each time. Example:
        ' 3*sin(2*t) with dx = t gives z = 2 and u = cos(2*t), and the product normalizes to
        ' 6*cos(2*t).
        If z.IsOne() Then
            u.d *= Me.d
            u.ToExpress()
            Return u
        End If
        If u.IsOne Then
            z.d *= Me.d
            z.ToExpress()
            Return z
        End If
        p = New ClassSymVar
        p.type = 3
        p.d = Me.d
        ReDim p.x(1)
        p.x(0) = z
        p.x(1) = u
        p.Norm()
        Return p
    End Function

    Sub expressType0()
        ' The empty key makes every number a like term of every other number in NormAdd, which is
        ' how 2 + a + 3 becomes 5 + a.
        expressoNOd = ""
        express = d.ToString
    End Sub

    ''' <summary>
    ''' Builds express from d and expressoNOd: d = 1 shows the text alone, -1 prefixes a minus,
    ''' anything else prefixes d and *. Sums are parenthesized when prefixed, so d = 3 on a+b gives
    ''' 3*(a+b).
    ''' </summary>
    Sub getExpress()
        If Me.type = 0 Then
            Me.express = Me.d.ToString
        Else
            If Me.d = 1 Then
                Me.express = Me.expressoNOd
            ElseIf Me.d = -1 Then
                If Me.type = 2 Then
                    Me.express = "-(" & Me.expressoNOd & ")"
                Else
                    Me.express = "-" & Me.expressoNOd
                End If
            ElseIf Me.type = 2 Then
                Me.express = Me.d.ToString & "*(" & Me.expressoNOd & ")"
            Else
                Me.express = Me.d.ToString & "*" & Me.expressoNOd
            End If
        End If
    End Sub

    Sub expressType1()
        Me.expressoNOd = Me.v
        Me.getExpress()
    End Sub

    ''' <summary>
    ''' Joins the terms' full text, adding + only before positive coefficients because a negative
    ''' term's text already starts with a minus. Example: terms a and -2*b give a-2*b.
    ''' </summary>
    Sub expressType2()
        Dim j As Integer
        Dim i As Integer
        j = Me.x.Length - 1
        Me.expressoNOd = Me.x(0).express
        For i = 1 To j
            If Me.x(i).d > 0 Then
                Me.expressoNOd &= "+"
            End If
            Me.expressoNOd &= Me.x(i).express
        Next
        Me.getExpress()
    End Sub

    ''' <summary>
    ''' Factor text uses each factor's expressoNOd, so coefficients do not appear inside; they are
    ''' multiplied into Me.d only while getExpress runs, and dOld restores Me.d afterwards. Powers
    ''' use their full text and sums are parenthesized. Example: Me.d = 2 with factors a and 3*b
    ''' gives 6*a*b.
    ''' </summary>
    Sub expressType3()
        Dim j As Integer
        Dim i As Integer
        Dim dOld As Double
        j = Me.x.Length - 1
        If Me.x(0).type = 5 Then
            Me.expressoNOd = Me.x(0).expressType5Tostr
        Else
            Me.expressoNOd = Me.x(0).expressoNOd
        End If
        dOld = Me.d
        Me.d *= Me.x(0).d

        For i = 1 To j
            If Me.x(i).type = 5 Then
                Me.expressoNOd &= "*" & Me.x(i).expressType5Tostr
            ElseIf Me.x(i).type = 2 Then
                Me.expressoNOd &= "*" & "(" & Me.x(i).expressoNOd & ")"
            Else
                Me.expressoNOd &= "*" & Me.x(i).expressoNOd
            End If
            Me.d *= Me.x(i).d
        Next
        Me.getExpress()
        Me.d = dOld
    End Sub
    ''' <summary>
    ''' Text of an operand placed after / or ^: compound operands and negative numbers are
    ''' parenthesized, powers use their full text, and other nodes use expressoNOd, which leaves out
    ''' their coefficient.
    ''' </summary>
    Private Function getVarStr(ByRef p As ClassSymVar) As String
        If p.type = 5 Then
            Return p.expressType5Tostr
        ElseIf p.type = 2 Or p.type = 3 Or p.type = 4 Or p.type = 6 Then
            Return "(" & p.expressoNOd & ")"
        ElseIf p.type = 0 Then
            If p.d >= 0 Then
                Return p.express
            Else
                Return "(" & p.express & ")"
            End If
        Else
            Return p.expressoNOd
        End If
    End Function

    ''' <summary>
    ''' Numerator text without its coefficient, parenthesized for sums, modulo and negative numbers,
    ''' then / and the denominator from getVarStr; only Me.d is shown as a coefficient.
    ''' </summary>
    Sub expressType4()
        Dim k As Double
        k = Me.d
        If Me.x(0).type = 0 Then
            If Me.x(0).d >= 0 Then
                Me.expressoNOd = Me.x(0).express & "/" & getVarStr(Me.x(1))
            Else
                Me.expressoNOd = "(" & Me.x(0).express & ")/" & getVarStr(Me.x(1))
            End If
        ElseIf Me.x(0).type = 5 Then
            Me.expressoNOd = Me.x(0).expressType5Tostr & "/" & getVarStr(Me.x(1))
        ElseIf Me.x(0).type = 2 Or Me.x(0).type = 6 Then
            Me.expressoNOd = "(" & Me.x(0).expressoNOd & ")/" & getVarStr(Me.x(1))
        Else
            Me.expressoNOd = Me.x(0).expressoNOd & "/" & getVarStr(Me.x(1))
        End If
        Me.getExpress()
    End Sub

    ''' <summary>
    ''' Builds the full power text, uses it for express through getExpress, then sets expressoNOd to
    ''' the base's text. That base key is what lets NormMul and NormDiv pair x^2 with x or x^3; code
    ''' needing the full text calls expressType5Tostr. Example: 3*x^2 has express 3*x^2 and
    ''' expressoNOd x.
    ''' </summary>
    Sub expressType5()

        If Me.x(0).type = 0 Then
            If Me.x(0).d >= 0 Then
                Me.expressoNOd = Me.x(0).express & "^"
            Else
                Me.expressoNOd = "(" & Me.x(0).express & ")^"
            End If
        ElseIf (Me.x(0).type = 2 Or Me.x(0).type = 3 Or Me.x(0).type = 4 Or Me.x(0).type = 5 Or Me.x(0).type = 6) Then
            Me.expressoNOd = "(" & Me.x(0).expressoNOd & ")^"
        Else
            Me.expressoNOd = Me.x(0).expressoNOd & "^"
        End If
        If Me.x(1).d < 0 Then
            Me.expressoNOd &= "(" & Me.x(1).express & ")"
        Else
            Select Case Me.x(1).type
                Case 2
                    Me.expressoNOd &= "(" & Me.x(1).express & ")"
                Case 3
                    Me.expressoNOd &= "(" & Me.x(1).express & ")"
                Case 4
                    Me.expressoNOd &= "(" & Me.x(1).express & ")"
                Case 5
                    Me.expressoNOd &= "(" & Me.x(1).express & ")"
                Case 6
                    Me.expressoNOd &= "(" & Me.x(1).express & ")"
                Case Else
                    Me.expressoNOd &= Me.x(1).express
            End Select
        End If
        Me.getExpress()
        Me.expressoNOd = Me.x(0).express

    End Sub

    ''' <summary>
    ''' Full power text without the node's own coefficient; the exponent goes through getVarStr, so
    ''' it is parenthesized when compound or negative.
    ''' </summary>
    Function expressType5Tostr() As String
        If Me.x(0).type = 0 Then
            If Me.x(0).d >= 0 Then
                Return Me.x(0).express & "^" & getVarStr(Me.x(1))
            Else
                Return "(" & Me.x(0).express & ")^" & getVarStr(Me.x(1))
            End If
        ElseIf (Me.x(0).type = 2 Or Me.x(0).type = 3 Or Me.x(0).type = 4 Or Me.x(0).type = 5 Or Me.x(0).type = 6) Then
            Return "(" & Me.x(0).expressoNOd & ")^" & getVarStr(Me.x(1))
        Else
            Return Me.x(0).expressoNOd & "^" & getVarStr(Me.x(1))
        End If
    End Function
    Sub expressType6()
        ' Both operands are printed with their own coefficients, as a function's argument is, so
        ' (2*a)%3 and a%3 get different keys.
        Dim y As String = getVarStr(Me.x(1))
        If Me.x(1).type <> 0 And Me.x(1).d <> 1 Then y = "(" & Me.x(1).express & ")"
        If Me.x(0).type = 0 Then
            If Me.x(0).d >= 0 Then
                Me.expressoNOd = Me.x(0).express & "%" & y
            Else
                Me.expressoNOd = "(" & Me.x(0).express & ")%" & y
            End If
        ElseIf (Me.x(0).type = 2 Or Me.x(0).type = 3 Or Me.x(0).type = 4 Or Me.x(0).type = 5 Or Me.x(0).type = 6) Or Me.x(0).d <> 1 Then
            Me.expressoNOd = "(" & Me.x(0).express & ")%" & y
        Else
            Me.expressoNOd = Me.x(0).expressoNOd & "%" & y
        End If
        Me.getExpress()
        ' expressoNOd ends up equal to express, so a modulo node's own coefficient is part of its
        ' key and 2*(a%3) does not merge with a%3 as a like term.
        Me.expressoNOd = Me.express
    End Sub
    ''' <summary>
    ''' The name is followed by the argument's full express in parentheses, so the argument's
    ''' coefficient is part of the key: sin(2*t) and sin(t) differ.
    ''' </summary>
    Sub expressType(ByVal fun As String)
        Me.expressoNOd = fun & "(" & Me.x(0).express & ")"
        Me.getExpress()
    End Sub

    ''' <summary>
    ''' Parenthesizes an operand's LaTeX unless it is a number, a variable with coefficient 1 or an
    ''' unscaled function, and always when the text starts with a minus sign.
    ''' </summary>
    Private Function getSimpleLatex(ByRef v As ClassSymVar) As String
        Dim p As String
        p = v.ToLaTeX
        If p.StartsWith("-") Then
            Return "(" & p & ")"
        ElseIf v.type = 0 Or (v.type = 1 And v.d = 1) Or (v.d = 1 And v.type > 6) Then
            Return p
        Else
            Return "(" & p & ")"
        End If
    End Function

    ''' <summary>
    ''' Produces \mathbf{name} followed by the argument's LaTeX, adding parentheses unless that text
    ''' is one outer pair already. calticheseafer counts nesting depth from the second character; if
    ''' it falls to zero at a ) while another ( remains, the first ( closed early, as in (a)+(b),
    ''' and new parentheses are added. For (a+b) no further ( exists, so the text is used as is.
    ''' </summary>
    Private Function Latex(ByVal f As String) As String
        f = "\mathbf{" & f & "}"
        Dim p As String
        p = x(0).ToLaTeX
        If p.StartsWith("(") And p.EndsWith(")") Then
            Dim calticheseafer As Integer = 1
            Dim a As Integer
            Dim b As Integer
            a = 2
            b = InStr(a, p, "(")
            Dim c As Integer
            c = InStr(a, p, ")")
            Do While a > 1
                If b = 0 Then
                    Return f & p
                ElseIf b < c Then
                    calticheseafer += 1
                    a = b + 1
                    b = InStr(a, p, "(")
                Else
                    calticheseafer -= 1
                    If calticheseafer = 0 Then
                        Return f & "(" & p & ")"
                    End If
                    a = c + 1
                    c = InStr(a, p, ")")
                End If
            Loop
            Return f & p
        End If
        Return f & "(" & p & ")"

    End Function

    ''' <summary>
    ''' Rebuilds express and expressoNOd for this node only, from the children's current text, so
    ''' children must be current first. Codes with an empty case, such as 7 to 9, 27 and 42 to 50,
    ''' leave both strings unchanged.
    ''' </summary>
    Sub ToExpress()
        Select Case type
            Case 0
                expressType0()
            Case 1
                expressType1()
            Case 2
                expressType2()
            Case 3
                expressType3()
            Case 4
                expressType4()
            Case 5
                expressType5()
            Case 6
                expressType6()
            Case 7
            Case 8

            Case 9

            Case 10
                expressType("abs")
            Case 11
                expressType("acos")
            Case 12
                expressType("asin")
            Case 13
                expressType("atan")
            Case 14
                expressType("cos")
            Case 15
                expressType("cosh")
            Case 16
                expressType("exp")
            Case 17
                expressType("log")
            Case 18
                expressType("log10")
            Case 19
                expressType("round")
            Case 20
                expressType("sign")
            Case 21
                expressType("sin")
            Case 22
                expressType("sinh")
            Case 23
                expressType("sqrt")
            Case 24
                expressType("tan")
            Case 25
                expressType("tanh")
            Case 26
                expressType("cot")
            Case 27

            Case 28
                expressType("acot")
            Case 29
                expressType("acoth")
            Case 30
                expressType("csc")
            Case 31
                expressType("sec")
            Case 32
                expressType("asinh")
            Case 33
                expressType("acosh")
            Case 34
                expressType("atanh")
            Case 35
                expressType("asec")
            Case 36
                expressType("acsc")
            Case 37
                expressType("asech")
            Case 38
                expressType("acsch")
            Case 39
                expressType("sech")
            Case 40
                expressType("csch")
            Case 41
                expressType("coth")
            Case 42

            Case 43

            Case 44

            Case 45

            Case 46

            Case 47

            Case 48

            Case 49

            Case 50

            Case 51
                expressType("erf")
            Case 52
                expressType("gamma")
            Case 53
                expressType("digamma")
        End Select
    End Sub


    ''' <summary>
    ''' Renders the tree recursively: numbers as d, variables with a coefficient prefix, sums joined
    ''' with + except before terms starting with a minus, products with \times, quotients as \frac,
    ''' powers as {base}^{exponent} and modulo with \%. Function codes return straight from Latex;
    ''' quotients, powers and modulo fall through to the coefficient prefix at the end, so d = 2 on
    ''' x^2 gives 2 \times {x}^{2}.
    ''' </summary>
    Function ToLaTeX() As String
        Dim s As String
        Dim i As Integer
        s = ""
        Select Case type
            Case 0
                Return d.ToString
            Case 1
                If d = 1 Then
                    Return v
                ElseIf d = -1 Then
                    Return "-" & v
                Else
                    Return d.ToString & v
                End If

            Case 2
                s = x(0).ToLaTeX
                For i = 1 To x.Length - 1
                    Dim si As String
                    si = x(i).ToLaTeX
                    If si.StartsWith("-") Then
                        s &= si
                    Else
                        s = s + "+" + si
                    End If
                Next
                If d = 1 Then
                    Return s
                ElseIf d = -1 Then
                    Return "-(" & s & ")"
                Else
                    Return d.ToString & " \times (" & s & ")"
                End If
            Case 3
                s = getSimpleLatex(x(0))
                For i = 1 To x.Length - 1
                    s = s & " \times " & getSimpleLatex(x(i))
                Next
                If d = 1 Then
                    Return s
                ElseIf d = -1 Then
                    Return "-" & s
                Else
                    Return d.ToString & " \times (" & s & ")"
                End If
            Case 4
                s = "\frac{" & x(0).ToLaTeX & "}{" & x(1).ToLaTeX & "}"

            Case 5
                s = "{" & getSimpleLatex(x(0)) & "}^{" & getSimpleLatex(x(1)) & "}"
            Case 6
                s = getSimpleLatex(x(0)) & " \% " & getSimpleLatex(x(1))

                'Fun
            Case 10
                Return Latex("abs")
            Case 11
                Return Latex("acos")
            Case 12
                Return Latex("asin")
            Case 13
                Return Latex("atan")
            Case 14
                Return Latex("cos")
            Case 15
                Return Latex("cosh")
            Case 16
                Return Latex("exp")
            Case 17
                Return Latex("log")
            Case 18
                Return Latex("log10")
            Case 19
                Return Latex("round")
            Case 20
                Return Latex("sign")
            Case 21
                Return Latex("sin")
            Case 22
                Return Latex("sinh")
            Case 23
                Return Latex("sqrt")
            Case 24
                Return Latex("tan")
            Case 25
                Return Latex("tanh")
            Case 26
                Return Latex("cot")
            Case 28
                Return Latex("acot")
            Case 29
                Return Latex("acoth")
            Case 30
                Return Latex("csc")
            Case 31
                Return Latex("sec")
            Case 32
                Return Latex("asinh")
            Case 33
                Return Latex("acosh")
            Case 34
                Return Latex("atanh")
            Case 35
                Return Latex("asec")
            Case 36
                Return Latex("acsc")
            Case 37
                Return Latex("asech")
            Case 38
                Return Latex("acsch")
            Case 39
                Return Latex("sech")
            Case 40
                Return Latex("csch")
            Case 41
                Return Latex("coth")
            Case 51
                Return Latex("erf")
            Case 52
                Return Latex("gamma")
            Case 53
                Return Latex("digamma")
            Case Else
                Return s
        End Select
        If d = 1 Then
            Return s
        ElseIf d = -1 Then
            Return "- " & s
        End If
        Return d.ToString & " \times " & s

    End Function

End Class

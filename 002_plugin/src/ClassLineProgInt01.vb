''' <summary>
''' Binary program: minimise a weighted sum of 0/1 variables subject to constraints. A negative
''' coefficient is rewritten onto the complement element (pair, id -id - 1), so every stored cost
''' and constraint coefficient is positive. zero = True means the element is 0; fixed means presolve
''' has settled it.
''' </summary>
Public Class ClassLineProgInt01
#Region "single API"
    ''' <summary>
    ''' Builds the cost from a dense coefficient array indexed by variable id, and returns False
    ''' when its length differs from the variable count. Terms land in minFun_ in ascending weight
    ''' order through AddFun. minY_ collects the constant left by rewriting negative coefficients,
    ''' so the true cost is minY_ plus the weights of the terms whose element is 1.
    ''' </summary>
    Public Function AddMinFun(ByRef a() As Double) As Boolean
        ' Reset before the length check, so a rejected call still leaves minY_ at 0 while minFun_
        ' keeps its earlier terms.
        minY_ = 0
        If a.Length <> vecAllVar_.Count Then
            Return False
        End If
        minFun_.Clear()
        For i = 0 To a.Length - 1
            ' Coefficients below 1e-16 in magnitude are treated as zero and produce no term.
            If Math.Abs(a(i)) < 0.0000000000000001 Then
                Continue For
            End If
            Dim ele As LineProgInt01_Element_c = vecAllVar_(i)
            ' A negative coefficient a on x is rewritten as a + (-a)(1 - x). For a = -3 the
            ' constant -3 goes into minY_ and the complement element gets weight 3, which keeps
            ' every stored weight positive.
            If a(i) < 0 Then
                ' The complement is made once per variable and linked both ways; its zero flag
                ' starts opposite to the variable's, so the pair starts out describing one 0/1
                ' value.
                If ele.pair Is Nothing Then
                    ele.pair = New LineProgInt01_Element_c(-ele.id - 1, Not ele.zero)
                    ele.pair.pair = ele
                End If
                AddFun(ele.pair, -a(i))
                minY_ += a(i)
            Else
                AddFun(ele, a(i))
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Same rewriting as the one-array overload, but the terms end up ordered by the matching
    ''' entries of ref, ascending, instead of by weight; ref must have the same length as a.
    ''' </summary>
    Public Function AddMinFun(ByRef a() As Double, ByRef ref() As Double) As Boolean
        minY_ = 0
        If a.Length <> vecAllVar_.Count Or a.Length <> ref.Length Then
            Return False
        End If
        ' Holds (ref value, term) pairs, kept sorted by ref value while the loop runs; only the
        ' terms are copied into minFun_ at the end.
        Dim vec As New List(Of KeyValuePair(Of Double, KeyValuePair(Of LineProgInt01_Element_c, Double)))
        minFun_.Clear()
        For i = 0 To a.Length - 1
            If Math.Abs(a(i)) < 0.0000000000000001 Then
                Continue For
            End If
            Dim ele As LineProgInt01_Element_c = vecAllVar_(i)
            Dim kv As KeyValuePair(Of LineProgInt01_Element_c, Double)
            If a(i) < 0 Then
                If ele.pair Is Nothing Then
                    ele.pair = New LineProgInt01_Element_c(-ele.id - 1, Not ele.zero)
                    ele.pair.pair = ele
                End If
                minY_ += a(i)
                kv = New KeyValuePair(Of LineProgInt01_Element_c, Double)(ele.pair, -a(i))
            Else
                kv = New KeyValuePair(Of LineProgInt01_Element_c, Double)(ele, a(i))
            End If
            ' Three cases are placed directly: an empty list, a value not above the first key, and
            ' a value not below the last key. A tie at the front goes before the equal key; a tie
            ' at the back goes after it.
            If vec.Count = 0 Then
                vec.Add(New KeyValuePair(Of Double, KeyValuePair(Of LineProgInt01_Element_c, Double))(ref(i), kv))
                Continue For
            End If
            Dim p As KeyValuePair(Of Double, KeyValuePair(Of LineProgInt01_Element_c, Double)) = vec(0)
            If p.Key >= ref(i) Then
                vec.Insert(0, New KeyValuePair(Of Double, KeyValuePair(Of LineProgInt01_Element_c, Double))(ref(i), kv))
                Continue For
            End If
            p = vec(vec.Count - 1)
            If p.Key <= ref(i) Then
                vec.Add(New KeyValuePair(Of Double, KeyValuePair(Of LineProgInt01_Element_c, Double))(ref(i), kv))
                Continue For
            End If
            ' At this point the first key is below ref(i) and the last is above it, so vec(st).Key
            ' <= ref(i) < vec(ed).Key holds while the range is halved, until at most nine entries
            ' remain.
            Dim st As Integer = 0
            Dim it As Integer
            Dim ed As Integer = vec.Count - 1
            While st + 8 < ed
                it = (st + ed) \ 2
                p = vec(it)
                If p.Key <= ref(i) Then
                    st = it
                Else
                    ed = it
                End If
            End While
            ' The linear scan inserts before the first key that is at least ref(i); the bracket
            ' kept above guarantees one exists in st..ed.
            For it = st To ed
                p = vec(it)
                If p.Key >= ref(i) Then
                    vec.Insert(it, New KeyValuePair(Of Double, KeyValuePair(Of LineProgInt01_Element_c, Double))(ref(i), kv))
                    Exit For
                End If
            Next
        Next
        ' The ref values served only to order the terms and are not kept.
        For Each p As KeyValuePair(Of Double, KeyValuePair(Of LineProgInt01_Element_c, Double)) In vec
            minFun_.Add(p.Value)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Inserts into minFun_ kept in ascending weight order. FindBestValue and Adjust rely on this
    ''' order; Solve's exhaustive search appends its terms of weight 0 after it.
    ''' </summary>
    Private Sub AddFun(ByRef f As LineProgInt01_Element_c, v As Double)
        ' Same three shortcuts and bracketing search as the ref-ordered overload, with
        ' minFun_(st).Value < v <= minFun_(ed).Value kept. A new weight equal to the last one is
        ' appended after it; otherwise it goes before existing terms of the same weight.
        If minFun_.Count = 0 Then
            minFun_.Add(New KeyValuePair(Of LineProgInt01_Element_c, Double)(f, v))
            Return
        End If
        Dim p As KeyValuePair(Of LineProgInt01_Element_c, Double) = minFun_(0)
        If p.Value >= v Then
            minFun_.Insert(0, New KeyValuePair(Of LineProgInt01_Element_c, Double)(f, v))
            Return
        End If
        p = minFun_(minFun_.Count - 1)
        If p.Value <= v Then
            minFun_.Add(New KeyValuePair(Of LineProgInt01_Element_c, Double)(f, v))
            Return
        End If
        Dim st As Integer = 0
        Dim it As Integer
        Dim ed As Integer = minFun_.Count - 1
        While st + 8 < ed
            it = (st + ed) \ 2
            p = minFun_(it)
            If p.Value < v Then
                st = it
            Else
                ed = it
            End If
        End While
        For it = st To ed
            p = minFun_(it)
            If p.Value >= v Then
                minFun_.Insert(it, New KeyValuePair(Of LineProgInt01_Element_c, Double)(f, v))
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates one element per variable with ids 0 to varNum - 1, each starting at 0. List index
    ''' and id therefore coincide, which AddMinFun, AddConstraint, nlinSolve and GetValue depend on.
    ''' </summary>
    Public Sub New(ByVal varNum As Integer)
        For i = 0 To varNum - 1
            vecAllVar_.Add(New LineProgInt01_Element_c(i, True))
        Next
    End Sub


    ''' <summary>
    ''' Original variables in id order; complements are reached only through their pair field and
    ''' are not stored here.
    ''' </summary>
    Private vecAllVar_ As New List(Of LineProgInt01_Element_c)
    ''' <summary>
    ''' Active constraints. CutPlane2Two inserts rewritten rows at the front, and NormExpress drops
    ''' rows marked remove.
    ''' </summary>
    Private vecAllExpress_ As New List(Of LineProgInt01_Express_c)
    ''' <summary>
    ''' Cost terms as (element, weight); the element may be a variable or its complement.
    ''' </summary>
    Private minFun_ As New List(Of KeyValuePair(Of LineProgInt01_Element_c, Double))
    ''' <summary>
    ''' Constant part of the cost: offsets from negative coefficients, plus the weights of terms
    ''' settled at 1 and taken out of minFun_.
    ''' </summary>
    Private minY_ As Double

    ''' <summary>
    ''' Best cost found. FindBestValue compares it without minY_, which Solve adds at the end;
    ''' UpdateResult includes minY_ directly.
    ''' </summary>
    Private bestMinY_ As Double
    ''' <summary>
    ''' Zero flag of each original variable in the best assignment, indexed by id.
    ''' </summary>
    Private bestVar_ As New List(Of Boolean)
    ''' <summary>
    ''' Work counter read through GetCount: search nodes in the exhaustive path, removal attempts in
    ''' Adjust.
    ''' </summary>
    Private count_ As Integer
    ''' <summary>
    ''' Removes a settled element from the model. A cost term on it or on its complement is dropped,
    ''' and its weight moves into minY_ when that term's element is 1. The zero flags of ele and its
    ''' pair must already be set. Returns True in every case.
    ''' </summary>
    Private Function RemoveVar(ByRef ele As LineProgInt01_Element_c) As Boolean
        ' Only the first matching term is removed; the loop exits right after RemoveAt, so the
        ' shifted indices are not read.
        For i = 0 To minFun_.Count - 1
            Dim kv As KeyValuePair(Of LineProgInt01_Element_c, Double) = minFun_(i)
            If kv.Key.id = ele.id Then
                If Not ele.zero Then
                    minY_ += minFun_(i).Value
                End If
                minFun_.RemoveAt(i)
                Exit For
            ElseIf Not ele.pair Is Nothing Then
                kv = minFun_(i)
                If kv.Key.id = ele.pair.id Then
                    If ele.zero Then
                        minY_ += minFun_(i).Value
                    End If
                    minFun_.RemoveAt(i)
                    Exit For
                End If
            End If
        Next
        ' Each constraint holding the element loses that term, and when the element is 1 its
        ' coefficient also comes off b. An element at 1 with coefficient 2 in a row with b 5
        ' leaves b 3 for the remaining terms.
        For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In ele.express
            If Not ele.zero Then
                kv.Key.b -= kv.Value
            End If
            kv.Key.express.Remove(ele)
        Next
        ele.express.Clear()
        ' The complement's rows get the same treatment, with its value being the opposite of ele's
        ' flag.
        If Not ele.pair Is Nothing Then
            For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In ele.pair.express
                If ele.zero Then
                    kv.Key.b -= kv.Value
                End If
                kv.Key.express.Remove(ele.pair)
            Next
            ele.pair.express.Clear()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Adds rows of A·x compared with b, one row per entry of b and one column per variable; type 1
    ''' is an equality and other values are handled as at most b. Each row is rewritten to positive
    ''' coefficients and settled at once where possible; otherwise it is linked to its elements and
    ''' stored. Returns False on a size mismatch or when a row's b makes it unsatisfiable, and rows
    ''' processed before that stay in the model.
    ''' </summary>
    Public Function AddConstraint(ByRef A(,) As Double, ByRef b() As Double, ByVal type As Byte) As Boolean
        Dim n As Integer = vecAllVar_.Count - 1
        Dim m As Integer = b.Length - 1
        ' A.Length counts every cell, so rows times variables must equal it.
        If (m + 1) * (n + 1) <> A.Length Then Return False
        Dim bak As New List(Of LineProgInt01_Element_c)
        Dim e As LineProgInt01_Element_c
        For i = 0 To m
            ' The id is the current constraint count; a row that is settled or dropped is not
            ' added, so the next row takes the same id.
            Dim lp As New LineProgInt01_Express_c(vecAllExpress_.Count)
            lp.b = b(i)
            lp.type = type
            For j = 0 To n
                If Math.Abs(A(i, j)) < 0.0000000000000001 Then
                    Continue For
                End If
                e = vecAllVar_(j)
                ' An already fixed variable becomes a constant: its coefficient moves to b when it
                ' is 1 and is ignored when it is 0.
                If e.fixed Then
                    If Not e.zero Then
                        lp.b -= A(i, j)
                    End If
                ElseIf (Math.Sign(A(i, j))) < 0 Then
                    If e.pair Is Nothing Then
                        e.pair = New LineProgInt01_Element_c(-e.id - 1, Not e.zero)
                        e.pair.pair = e
                        e.pair.fixed = e.fixed
                    End If
                    lp.b -= A(i, j)
                    lp.express.Add(e.pair, -A(i, j))
                Else
                    lp.express.Add(e, A(i, j))
                End If
            Next
            ' Tiny remainders from the b updates are snapped to zero, so the b = 0 test below is
            ' exact.
            If Math.Abs(lp.b) < 0.0000000000000001 Then lp.b = 0
            ' type is a Byte, so any nonzero value passes this test and such rows fail only on b
            ' below 0; type 0 also fails on b equal to 0. With every coefficient positive and
            ' variables 0/1, the left side is never negative.
            If type Then
                If lp.b < 0 Then Return False
            ElseIf lp.b <= 0 Then
                Return False
            End If
            ' With b = 0 and only positive coefficients, every element in the row must be 0. Each
            ' is fixed at 0, with its complement at 1, and removed from the model; the row itself
            ' is not stored.
            If lp.b = 0 Then
                bak.Clear()
                Dim tmp As LineProgInt01_Element_c
                For Each kv As KeyValuePair(Of LineProgInt01_Element_c, Double) In lp.express
                    tmp = kv.Key
                    tmp.fixed = True
                    tmp.zero = True
                    If Not tmp.pair Is Nothing Then
                        tmp.pair.fixed = True
                        tmp.pair.zero = False
                    End If
                    bak.Add(tmp)
                Next
                For Each it As LineProgInt01_Element_c In bak
                    RemoveVar(it)
                Next
                Continue For
            End If
            ' sum is the largest value the left side can reach, with every element at 1.
            Dim sum As Double = 0
            For Each kv As KeyValuePair(Of LineProgInt01_Element_c, Double) In lp.express
                sum += kv.Value
            Next
            ' A non-equality row with sum <= b can never be broken, so it is dropped. For an
            ' equality whose maximum equals b, every element must be 1, so each is fixed at 1
            ' (complement at 0) and removed.
            If sum <= lp.b + 0.0000000000000001 Then
                If type <> 1 Then
                    Continue For
                ElseIf Math.Abs(sum - lp.b) < 0.0000000000000001 Then
                    bak.Clear()
                    Dim tmp As LineProgInt01_Element_c
                    For Each kv As KeyValuePair(Of LineProgInt01_Element_c, Double) In lp.express
                        tmp = kv.Key
                        tmp.fixed = True
                        tmp.zero = False
                        If Not tmp.pair Is Nothing Then
                            tmp.pair.fixed = True
                            tmp.pair.zero = True
                        End If
                        bak.Add(tmp)
                    Next
                    For Each it As LineProgInt01_Element_c In bak
                        RemoveVar(it)
                    Next
                    Continue For
                End If
            End If
            ' Each element records the row and its coefficient. The presolve, the incremental
            ' updates in FindBestValue and Adjust, and RemoveVar all walk these lists.
            For Each kv As KeyValuePair(Of LineProgInt01_Element_c, Double) In lp.express
                kv.Key.express.Add(New KeyValuePair(Of LineProgInt01_Express_c, Double)(lp, kv.Value))
            Next
            ' Non-equality rows are later tested as value < b, so b is raised by 1e-12 to let the
            ' left side reach the bound: b = 5 becomes 5.000000000001, and a left side of 5
            ' passes.
            If type <> 1 Then
                lp.b += 0.000000000001
            End If
            vecAllExpress_.Add(lp)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Presolves, prunes removed rows, starts every cost term at 0, folds fixed cost terms into
    ''' minY_, then computes each row's left side and status. CalExpress runs last so that it sees
    ''' the final zero flags and row list.
    ''' </summary>
    Private Function Init() As Boolean
        If Not CutPlane() Then Return False
        NormExpress()
        InitValue()
        RemoveFixedInMinF()
        CalExpress()
        Return True
    End Function
    ''' <summary>
    ''' Sets every cost term to 0 and its complement to 1, the cheapest assignment; since no weight
    ''' is negative, Solve accepts it as optimal when it satisfies every row.
    ''' </summary>
    Private Sub InitValue()
        For Each kv As KeyValuePair(Of LineProgInt01_Element_c, Double) In minFun_
            kv.Key.zero = True
            If Not kv.Key.pair Is Nothing Then
                kv.Key.pair.zero = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Recomputes from scratch each row's left side as the sum of the coefficients of elements at
    ''' 1, and sets isOK. FindBestValue later keeps both up to date incrementally.
    ''' </summary>
    Private Sub CalExpress()
        For Each k As LineProgInt01_Express_c In vecAllExpress_
            k.expressValue = 0
            For Each kv As KeyValuePair(Of LineProgInt01_Element_c, Double) In k.express
                If Not kv.Key.zero Then
                    k.expressValue += kv.Value
                End If
            Next
            ' Equalities allow an error of 1e-12; other rows use strict < against the padded b.
            If k.type = 1 Then
                k.isOK = Math.Abs(k.expressValue - k.b) < 0.000000000001
            Else
                k.isOK = k.expressValue < k.b
            End If
        Next
    End Sub
    ''' <summary>
    ''' True only when every stored row holds; with no rows it returns True.
    ''' </summary>
    Private Function InitIsOK() As Boolean
        For Each k As LineProgInt01_Express_c In vecAllExpress_
            If Not k.isOK Then
                Return False
            End If
        Next
        Return True
    End Function
    Private Function CutPlane() As Boolean
        '切平面
        If Not CutPlane2Two() Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Removes marked rows in place. The index advances only when the row at i is kept, because
    ''' RemoveAt shifts the next row into slot i.
    ''' </summary>
    Private Sub NormExpress()
        Dim count As Integer = vecAllExpress_.Count
        Dim i As Integer = 0
        While i < count
            If (vecAllExpress_(i).remove) Then
                vecAllExpress_.RemoveAt(i)
                count -= 1
            Else
                i += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' Same in-place pattern for cost terms whose element was fixed; the weight of one fixed at 1
    ''' joins minY_.
    ''' </summary>
    Private Sub RemoveFixedInMinF()
        Dim last As Integer = minFun_.Count - 1
        Dim i As Integer = 0
        While i <= last
            If minFun_(i).Key.fixed Then
                If Not minFun_(i).Key.zero Then
                    minY_ += minFun_(i).Value
                End If
                minFun_.RemoveAt(i)
                last -= 1
            Else
                i += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' Presolve by propagation: every row is queued, and each time an element is fixed, all rows
    ''' touching it or its complement are queued again, because their b and term count changed.
    ''' Returns False when a row is shown to be unsatisfiable. Rows settled here are marked remove
    ''' and later pruned by NormExpress.
    ''' </summary>
    Private Function CutPlane2Two() As Boolean
        Dim bak As New Queue(Of LineProgInt01_Express_c)
        For Each ep As LineProgInt01_Express_c In vecAllExpress_
            bak.Enqueue(ep)
        Next
        ' Unlinks one row from an element's list by row id, exiting right after Remove so the
        ' changed list is not enumerated further.
        Dim RemoveEp As Action(Of LineProgInt01_Element_c, LineProgInt01_Express_c) = Sub(obj As LineProgInt01_Element_c, ep As LineProgInt01_Express_c)
                                                                                          For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In obj.express
                                                                                              If kv.Key.id = ep.id Then
                                                                                                  obj.express.Remove(kv)
                                                                                                  Exit Sub
                                                                                              End If
                                                                                          Next
                                                                                      End Sub
        ' Called after an element's flags are set. It queues every row of the element and of its
        ' complement, gives the complement the opposite value, then takes both out of the model
        ' through RemoveVar.
        Dim ResetVar As Action(Of LineProgInt01_Element_c) = Sub(obj As LineProgInt01_Element_c)
                                                                 For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In obj.express
                                                                     bak.Enqueue(kv.Key)
                                                                 Next
                                                                 If Not obj.pair Is Nothing Then
                                                                     For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In obj.pair.express
                                                                         bak.Enqueue(kv.Key)
                                                                     Next
                                                                     obj.pair.fixed = obj.fixed
                                                                     obj.pair.zero = Not obj.zero
                                                                 End If
                                                                 RemoveVar(obj)
                                                             End Sub
        While bak.Count <> 0
            Dim ep As LineProgInt01_Express_c = bak.Dequeue()
            Dim count As Integer = ep.express.Count
            Dim i As Integer = 0
            While i < count
                ' An element whose coefficient is above b can never be 1 without breaking the row,
                ' so it is fixed at 0. RemoveVar takes it out of ep.express and shifts the next
                ' term into slot i, hence count drops and i stays.
                If ep.express.ElementAt(i).Value > ep.b Then
                    Dim tmp As LineProgInt01_Element_c = ep.express.ElementAt(i).Key
                    count -= 1
                    tmp.fixed = True
                    tmp.zero = True
                    ResetVar(tmp)
                Else
                    i += 1
                End If
            End While
            ' No terms are left, so the row holds only if b is 0 for an equality, or not negative
            ' for other types, each within 1e-12.
            If count = 0 Then
                If ep.type = 1 Then
                    If Math.Abs(ep.b) > 0.000000000001 Then
                        Return False
                    End If
                ElseIf ep.b <= -0.000000000001 Then
                    Return False
                End If
                ep.remove = True
                Continue While
            End If
            ' One term with coefficient c: an equality needs b = 0 (element at 0) or b = c
            ' (element at 1), and anything else is unsatisfiable.
            If count = 1 Then
                Dim tmp As LineProgInt01_Element_c = ep.express.ElementAt(0).Key
                If ep.type = 1 Then
                    If Math.Abs(ep.b) < 0.0000000000000001 Then
                        tmp.zero = True
                        tmp.fixed = True
                    ElseIf Math.Abs(ep.b - ep.express.ElementAt(0).Value) < 0.000000000001 Then
                        tmp.zero = False
                        tmp.fixed = True
                    Else
                        Return False
                    End If
                    ResetVar(tmp)
                ElseIf ep.express.ElementAt(0).Value <= ep.b Then
                    For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In tmp.express
                        If kv.Key.id = ep.id Then
                            tmp.express.Remove(kv)
                            Exit For
                        End If
                    Next
                    ep.remove = True
                    Continue While
                Else
                    tmp.zero = True
                    tmp.fixed = True
                    ResetVar(tmp)
                End If
                ep.remove = True
                Continue While
            End If
            ' Two terms with coefficients c1 and c2 and total t. An equality is met by both at 1
            ' when t = b, else by the first alone when c1 = b, else by the second alone when c2 =
            ' b, tested in that order; otherwise it is unsatisfiable.
            If count = 2 Then
                Dim k1 As KeyValuePair(Of LineProgInt01_Element_c, Double) = ep.express.ElementAt(0)
                Dim k2 As KeyValuePair(Of LineProgInt01_Element_c, Double) = ep.express.ElementAt(1)
                Dim tmp As Double = k1.Value + k2.Value
                If ep.type = 1 Then
                    If Math.Abs(tmp - ep.b) < 0.000000000001 Then
                        k1.Key.fixed = True
                        k1.Key.zero = False
                        k2.Key.fixed = True
                        k2.Key.zero = False
                    ElseIf Math.Abs(k1.Value - ep.b) < 0.000000000001 Then
                        k1.Key.fixed = True
                        k1.Key.zero = False
                        k2.Key.fixed = True
                        k2.Key.zero = True
                    ElseIf Math.Abs(k2.Value - ep.b) < 0.000000000001 Then
                        k1.Key.fixed = True
                        k1.Key.zero = True
                        k2.Key.fixed = True
                        k2.Key.zero = False
                    Else
                        Return False
                    End If
                    ep.remove = True
                    ResetVar(k1.Key)
                    ResetVar(k2.Key)
                ElseIf tmp < ep.b Then
                    ep.remove = True
                ElseIf ep.b <> 1.00001 Then
                    ep.remove = True
                    RemoveEp(k1.Key, ep)
                    RemoveEp(k2.Key, ep)
                    Dim lp As New LineProgInt01_Express_c(vecAllExpress_.Count)
                    lp.express.Add(k1.Key, 1)
                    lp.express.Add(k2.Key, 1)
                    lp.type = 2
                    lp.b = 1.00001
                    ' The new row is linked to both elements but not queued; it is reached again
                    ' only when ResetVar queues it.
                    vecAllExpress_.Insert(0, lp)
                    k1.Key.express.Add(New KeyValuePair(Of LineProgInt01_Express_c, Double)(lp, 1))
                    k2.Key.express.Add(New KeyValuePair(Of LineProgInt01_Express_c, Double)(lp, 1))
                End If
                Continue While
            End If
        End While
        Return True
    End Function
    ''' <summary>
    ''' Depth-first search over subsets of cost terms. Term startIndex is set to 1 on top of the
    ''' terms already set by the callers, and currentValue is their total weight, excluding minY_. A
    ''' feasible node records a new best and goes no deeper; an infeasible one tries every later
    ''' index. Each node undoes its changes before returning, and returns True if it or a descendant
    ''' improved the best.
    ''' </summary>
    Private Function FindBestValue(startIndex As Integer, ByRef currentValue As Double) As Boolean
        Dim current As LineProgInt01_Element_c = minFun_(startIndex).Key
        Dim cv As Double = currentValue + minFun_(startIndex).Value
        ' No weight is negative, so cost never falls with depth. A node already at or above the
        ' best cannot lead to a better result.
        If cv >= bestMinY_ Then
            Return False
        End If
        count_ += 1
        ' Setting the element to 1 adds its coefficient to every row it is in and refreshes those
        ' rows' status; its complement then drops to 0, and the complement's rows lose its
        ' coefficient.
        current.zero = False
        For Each k As KeyValuePair(Of LineProgInt01_Express_c, Double) In current.express
            k.Key.expressValue += k.Value
            If k.Key.type = 1 Then
                k.Key.isOK = Math.Abs(k.Key.expressValue - k.Key.b) < 0.000000000001
            Else
                k.Key.isOK = k.Key.expressValue < k.Key.b
            End If
        Next
        ' The rows touched by this element are checked first, as a quick rejection before the full
        ' scan over all rows.
        Dim tmpMinf As Boolean = True
        For Each k As KeyValuePair(Of LineProgInt01_Express_c, Double) In current.express
            If Not k.Key.isOK Then
                tmpMinf = False
                Exit For
            End If
        Next
        If Not current.pair Is Nothing Then
            current.pair.zero = True
            For Each k As KeyValuePair(Of LineProgInt01_Express_c, Double) In current.pair.express
                k.Key.expressValue -= k.Value
                If k.Key.type = 1 Then
                    k.Key.isOK = Math.Abs(k.Key.expressValue - k.Key.b) < 0.000000000001
                Else
                    k.Key.isOK = k.Key.expressValue < k.Key.b
                End If
            Next
            If tmpMinf Then
                For Each k As KeyValuePair(Of LineProgInt01_Express_c, Double) In current.express
                    If Not k.Key.isOK Then
                        tmpMinf = False
                        Exit For
                    End If
                Next
            End If
        End If
        If tmpMinf Then
            For Each k As LineProgInt01_Express_c In vecAllExpress_
                If Not k.isOK Then
                    tmpMinf = False
                    Exit For
                End If
            Next
        End If
        ' bestVar_ copies the flags of original variables only; the complements follow from them.
        If tmpMinf Then
            bestMinY_ = cv
            bestVar_.Clear()
            For Each it As LineProgInt01_Element_c In vecAllVar_
                bestVar_.Add(it.zero)
            Next
        Else
            ' Only later indices are tried, so each subset is visited once in increasing index
            ' order. With terms 0, 1 and 2, the three roots and their children visit {0}, {0,1},
            ' {0,1,2}, {0,2}, {1}, {1,2} and {2}.
            For i As Integer = startIndex + 1 To minFun_.Count - 1
                If FindBestValue(i, cv) Then
                    tmpMinf = True
                End If
            Next
        End If
        ' Restores the flags and row sums exactly as they were before this node, so siblings and
        ' the caller see their own state.
        current.zero = True
        For Each k As KeyValuePair(Of LineProgInt01_Express_c, Double) In current.express
            k.Key.expressValue -= k.Value
            If k.Key.type = 1 Then
                k.Key.isOK = Math.Abs(k.Key.expressValue - k.Key.b) < 0.000000000001
            Else
                k.Key.isOK = k.Key.expressValue < k.Key.b
            End If
        Next
        If Not current.pair Is Nothing Then
            current.pair.zero = False
            For Each k As KeyValuePair(Of LineProgInt01_Express_c, Double) In current.pair.express
                k.Key.expressValue += k.Value
                If k.Key.type = 1 Then
                    k.Key.isOK = Math.Abs(k.Key.expressValue - k.Key.b) < 0.000000000001
                Else
                    k.Key.isOK = k.Key.expressValue < k.Key.b
                End If
            Next
        End If
        Return tmpMinf
    End Function
    ''' <summary>
    ''' Records the cost of the current flags (minY_ plus the weights of terms at 1) and a snapshot
    ''' of those flags. It is used when Solve's result comes from the flags directly rather than
    ''' from the search.
    ''' </summary>
    Private Sub UpdateResult()
        bestMinY_ = minY_
        For Each kv As KeyValuePair(Of LineProgInt01_Element_c, Double) In minFun_
            If Not kv.Key.zero Then
                bestMinY_ += kv.Value
            End If
        Next
        bestVar_.Clear()
        For Each it As LineProgInt01_Element_c In vecAllVar_
            bestVar_.Add(it.zero)
        Next
    End Sub
    ''' <summary>
    ''' Runs the presolve. If the all-zero cost start is feasible, it is the optimum; with fewer
    ''' than 12 variables an exhaustive search follows; otherwise a continuous optimizer's point is
    ''' rounded to 0/1 and improved greedily. Results are read through GetMinValue and GetValue, and
    ''' False means no feasible assignment was found.
    ''' </summary>
    Public Function Solve() As Boolean
        If Not Init() Then
            Return False
        End If

        If InitIsOK() Then
            UpdateResult()
            Return True
        End If
        ' The threshold is on the total variable count, including variables that the presolve
        ' fixed.
        If vecAllVar_.Count < 12 Then
            ' A free variable outside the cost joins last, as a term of weight 0, so the search sets it
            ' too, after the cost terms alone.
            For Each it As LineProgInt01_Element_c In vecAllVar_
                If Not it.fixed AndAlso Not minFun_.Exists(Function(kv) kv.Key Is it OrElse kv.Key Is it.pair) Then minFun_.Add(New KeyValuePair(Of LineProgInt01_Element_c, Double)(it, 0))
            Next
            ' bestMinY_ starts at Double.MaxValue, so any feasible node improves it.
            count_ = 0
            bestMinY_ = Double.MaxValue
            ' Each index is a search root; the empty subset was already ruled out by InitIsOK.
            For i = 0 To minFun_.Count - 1
                Dim index As Integer = i
                Dim current As Double = 0
                FindBestValue(index, current)
            Next
        Else
            ' The optimizer's rounded point must satisfy every row. Adjust then turns only those
            ' 1s into 0s that keep all rows satisfied, so the cost can only drop.
            nlinSolve()
            If InitIsOK() Then
                Adjust()

                UpdateResult()
                Return True
            End If
            Return False
        End If
        ' A value still near Double.MaxValue means no node was feasible.
        If bestMinY_ >= 1.0E+200 Then
            Return False
        End If
        ' The search worked on the reduced cost, so adding minY_ restores the constant part.
        bestMinY_ += minY_
        Return True
    End Function
    ''' <summary>
    ''' Greedy improvement of a feasible assignment. From the last cost term back to the first, each
    ''' element at 1 is moved to 0 (its complement to 1) when every row holding it or its complement
    ''' stays satisfied. Passes repeat until one changes nothing; each change turns a cost element
    ''' from 1 to 0 and Adjust never sets one back, so there are at most minFun_.Count changes.
    ''' </summary>
    Private Sub Adjust()
        Dim bChanged As Boolean = True
        Dim index As Integer = minFun_.Count - 1
        Dim tmp As Double
        Dim b As Boolean
        count_ = 0
        While bChanged
            bChanged = False
            ' With minFun_ in ascending weight order, the heaviest terms are tried first.
            For i As Integer = index To 0 Step -1
                Dim ele As LineProgInt01_Element_c = minFun_(i).Key
                If ele.zero Then
                    Continue For
                End If
                count_ += 1
                b = True
                ' Only the would-be row sums are tested here; the stored sums change only when the
                ' move is applied below.
                For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In ele.express
                    tmp = kv.Key.expressValue - kv.Value
                    If kv.Key.type = 1 Then
                        b = Math.Abs(tmp - kv.Key.b) < 0.000000000001
                    Else
                        b = tmp < kv.Key.b
                    End If
                    If Not b Then
                        Exit For
                    End If
                Next
                If b And Not ele.pair Is Nothing Then
                    For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In ele.pair.express
                        tmp = kv.Key.expressValue + kv.Value
                        If kv.Key.type = 1 Then
                            b = Math.Abs(tmp - kv.Key.b) < 0.000000000001
                        Else
                            b = tmp < kv.Key.b
                        End If
                        If Not b Then
                            Exit For
                        End If
                    Next
                End If
                If b Then
                    ele.zero = True
                    For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In ele.express
                        kv.Key.expressValue -= kv.Value
                    Next
                    If Not ele.pair Is Nothing Then
                        ele.pair.zero = False
                        For Each kv As KeyValuePair(Of LineProgInt01_Express_c, Double) In ele.pair.express
                            kv.Key.expressValue += kv.Value
                        Next
                    End If
                    bChanged = True
                End If
            Next
        End While
    End Sub
    ''' <summary>
    ''' Work count from the last Solve.
    ''' </summary>
    Public Function GetCount() As Integer
        Return count_
    End Function
    Public Function GetMinValue() As Double
        Return bestMinY_
    End Function
    ''' <summary>
    ''' Turns bestVar_ into 0/1 values by variable id, where a zero flag gives 0 and otherwise 1.
    ''' Before any result is stored, bestVar_ is empty and so is the returned array.
    ''' </summary>
    Public Function GetValue() As Double()
        Dim n As Integer = bestVar_.Count - 1
        Dim ret(0) As Double

        ReDim ret(n)

        For i As Integer = 0 To n
            If bestVar_(i) Then
                ret(i) = 0
            Else
                ret(i) = 1
            End If

        Next
        Return ret

    End Function
#End Region
#Region "opt API"
    ''' <summary>
    ''' Hands the model to ClassNonOptimizer as one cost residual plus one penalty residual per row,
    ''' through the callbacks below. It then rounds the resulting variables at 0.5 into zero flags
    ''' for unfixed variables and recomputes the rows. Returns True in every case.
    ''' </summary>
    Private Function nlinSolve() As Boolean
        Dim var(0) As Double
        ReDim var(vecAllVar_.Count - 1)
        ' Start point: every unfixed cost term at 0. var is filled by original id, so a complement
        ' term writes its pair's value, and a complement at 0 leaves its variable at 1. Variables
        ' outside the cost start at 0 from the array default.
        For Each kv As KeyValuePair(Of LineProgInt01_Element_c, Double) In minFun_
            If Not kv.Key.fixed Then
                kv.Key.zero = True
                If Not kv.Key.pair Is Nothing Then
                    kv.Key.pair.zero = False
                End If
            End If
            If kv.Key.id < 0 Then
                If kv.Key.pair.zero Then
                    var(kv.Key.pair.id) = 0
                Else
                    var(kv.Key.pair.id) = 1
                End If
            Else
                If kv.Key.zero Then
                    var(kv.Key.id) = 0
                Else
                    var(kv.Key.id) = 1
                End If
            End If
        Next

        Dim data(0, 0) As Double

        Dim opt As New ClassNonOptimizer
        Dim m As Integer = vecAllVar_.Count
        ' m is the variable count and n the residual count: row 0 is the cost, and rows 1 onward
        ' follow vecAllExpress_ order, matching opt_Fun and opt_Diff.
        Dim n As Integer = vecAllExpress_.Count + 1

        Dim t As Integer = 0
        Dim size As Integer = 4
        Dim maxsize As Integer = 64
        Dim usedatacount As Integer = 8
        Dim maxnoupdateH As Integer = 32
        Dim preLoad As Integer = 6
        Dim Hw As Object = 1
        Dim var_limit As Object = 0
        Dim searchBestVarVal As Object = 1
        Dim varls As Object = var
        Dim tmpls As Object = Nothing
        Dim funDelegate As Type_Optimizer_Fun = AddressOf opt_Fun
        Dim diffDelegate As Type_Optimizer_Diff = AddressOf opt_Diff
        Dim updateDxDelegate As Type_Optimizer_UpdateDx = AddressOf opt_UpdateDx
        Dim normVarDelegate As Type_Optimizer_NormVar = AddressOf opt_NormVar
        Dim targetDelegate As Type_Optimizer_Target = AddressOf opt_Target
        opt.Init(t, data, m, n,
                               size, maxsize, usedatacount, maxnoupdateH, preLoad, 20200613, 0.01, 0.001, Hw, var_limit, searchBestVarVal, False, False, False, 0.9, 0.99, 6.9, varls, tmpls,
                               funDelegate, diffDelegate, updateDxDelegate, normVarDelegate, targetDelegate)

        var = varls
        opt.Solve()
        opt.GetVar(var)
        ' Fixed variables keep their presolve values; an unfixed one becomes 1 when the
        ' optimizer's value is at least 0.5.
        For Each ele As LineProgInt01_Element_c In vecAllVar_
            If ele.fixed Then
                Continue For
            End If
            ele.zero = var(ele.id) < 0.5
            If Not ele.pair Is Nothing Then
                ele.pair.zero = Not ele.zero
            End If
        Next
        CalExpress()
        Return True
    End Function

    ''' <summary>
    ''' Proposes a step rounded to 0/1 for every unfixed variable: x + dx above 0.5 gives 1, so 0.3
    ''' + 0.4 gives 1 and 0.3 + 0.1 gives 0. Entries of fixed variables in x1 are not written.
    ''' </summary>
    Private Sub opt_UpdateDx(ByRef x() As Double, ByRef dx() As Double, ByRef max() As Double, ByRef min() As Double, ByRef vartype() As Byte, ByRef rand As Random, ByRef x1() As Double)
        For Each ele As LineProgInt01_Element_c In vecAllVar_
            If ele.fixed Then
                Continue For
            End If
            If x(ele.id) + dx(ele.id) > 0.5 Then
                x1(ele.id) = 1
            Else
                x1(ele.id) = 0
            End If
        Next
    End Sub
    Private Sub opt_NormVar(ByRef x() As Double, ByRef data(,) As Double, ByRef other As Object)
    End Sub
    ''' <summary>
    ''' Identity target: the residual passes through unchanged, with derivative 1.
    ''' </summary>
    Private Sub opt_Target(ByRef a As Double, ByRef r As Double, ByRef da As Double)
        r = a
        da = 1
    End Sub

    ''' <summary>
    ''' Residual 0 is the cost over the original variables, with a complement term contributing
    ''' weight × (1 - x). Each row then contributes its squared violation times a penalty weight,
    ''' and zero when satisfied.
    ''' </summary>
    Private Sub opt_Fun(ByRef var() As Double, ByRef data() As Double, ByRef other As Object, ByRef f() As Double)
        Dim index As Integer = 0
        Dim sum As Double = 0
        Dim weight As Double = 2000000

        For Each ele As KeyValuePair(Of LineProgInt01_Element_c, Double) In minFun_
            If ele.Key.id < 0 Then
                sum += (ele.Value * (1 - var(ele.Key.pair.id)))
            Else
                sum += (ele.Value * var(ele.Key.id))
            End If
        Next

        ' The penalty scales with the current cost: for cost 3 the weight is 6,000,000, while at a
        ' cost near 0 it stays 2,000,000.
        If sum > 0.000000000001 Then
            weight *= sum
        End If

        f(0) = sum
        index = 1

        For Each ep As LineProgInt01_Express_c In vecAllExpress_
            sum = 0
            For Each kv As KeyValuePair(Of LineProgInt01_Element_c, Double) In ep.express
                If kv.Key.id < 0 Then
                    sum += (kv.Value * (1 - var(kv.Key.pair.id)))
                Else
                    sum += (kv.Value * var(kv.Key.id))
                End If
            Next
            ' Equalities are penalised on any deviation beyond 1e-12, other rows only when above
            ' b. With weight 6,000,000, a left side of 6 and b of 5, the residual is about
            ' 6,000,000.
            If ep.type = 1 Then
                sum -= ep.b
                If Math.Abs(sum) > 0.000000000001 Then
                    sum = weight * (sum ^ 2)
                Else
                    sum = 0
                End If
            ElseIf sum > ep.b Then
                sum = weight * (sum - ep.b) ^ 2
            Else
                sum = 0
            End If
            f(index) = sum
            index += 1
        Next
    End Sub

    ''' <summary>
    ''' Jacobian of opt_Fun. Row 0 holds each cost weight, negated for a complement since d(1 -
    ''' x)/dx = -1. Each violated row holds 2·w·violation·coefficient, again negated for
    ''' complements, and entries for satisfied rows are not written.
    ''' </summary>
    Private Sub opt_Diff(ByRef var() As Double, ByRef data() As Double, ByRef other As Object, ByRef jacob(,) As Double)
        Dim index As Integer = 0
        Dim sum As Double = 0
        ' 4,000,000 is twice the 2,000,000 in opt_Fun, the factor 2 coming from differentiating
        ' the square. The cost-dependent factor is applied as in opt_Fun, and its own derivative
        ' is not included.
        Dim weight As Double = 4000000

        For Each ele As KeyValuePair(Of LineProgInt01_Element_c, Double) In minFun_
            If ele.Key.id < 0 Then
                sum += ele.Value * (1 - var(ele.Key.pair.id))
            Else
                sum += ele.Value * var(ele.Key.id)
            End If
        Next
        If sum > 0.000000000001 Then
            weight *= sum
        End If
        For Each ele As KeyValuePair(Of LineProgInt01_Element_c, Double) In minFun_
            If ele.Key.id < 0 Then
                jacob(0, ele.Key.pair.id) = -ele.Value
            Else
                jacob(0, ele.Key.id) = ele.Value
            End If
        Next
        index = 1
        For Each exp As LineProgInt01_Express_c In vecAllExpress_
            sum = 0
            For Each ele As KeyValuePair(Of LineProgInt01_Element_c, Double) In exp.express
                If ele.Key.id < 0 Then
                    sum += ele.Value * (1 - var(ele.Key.pair.id))
                Else
                    sum += ele.Value * var(ele.Key.id)
                End If
            Next
            If exp.type = 1 Then
                sum -= exp.b
                If Math.Abs(sum) > 0.000000000001 Then
                    sum *= weight
                    For Each ele As KeyValuePair(Of LineProgInt01_Element_c, Double) In exp.express
                        If ele.Key.id < 0 Then
                            jacob(index, ele.Key.pair.id) = -sum * ele.Value
                        Else
                            jacob(index, ele.Key.id) = sum * ele.Value
                        End If
                    Next
                End If
            ElseIf sum > exp.b Then
                sum -= exp.b
                sum *= weight
                For Each ele As KeyValuePair(Of LineProgInt01_Element_c, Double) In exp.express
                    If ele.Key.id < 0 Then
                        jacob(index, ele.Key.pair.id) = -sum * ele.Value
                    Else
                        jacob(index, ele.Key.id) = sum * ele.Value
                    End If
                Next
            End If
            index += 1
        Next
    End Sub

#End Region

End Class

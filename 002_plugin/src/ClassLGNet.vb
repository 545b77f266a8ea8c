''' <summary>
''' Nodes of a computation graph and the parameter blocks they use. ClassLGNet_Var keeps a matrix a_
''' and a companion da_ and moves them to and from a flat vector starting at index_, row by row. The
''' whole parameter set can therefore be handled as one array. ClassLGNet, ClassLGNet_MulVar and
''' ClassLGNet_Mul are nodes with one input and one variable, one input and several variables, and
''' several inputs. Each node keeps y_, dy_ and y0_ and runs its Fun_ and Diff_ delegates on itself.
''' Cloning has two steps: Clone copies values and arrays, then CloneVar relinks inputs and
''' variables by name through maps of the new objects.
''' </summary>
Public Class ClassLGNet_Var
    Public id_ As Integer
    Public name_ As String
    Public index_ As Integer
    ''' <summary>
    ''' Values as a rows-by-columns matrix; a single column is handled by the simpler branch of each
    ''' method below.
    ''' </summary>
    Public a_(0, 0) As Double
    Public da_(0, 0) As Double
    ''' <summary>
    ''' When True, every method below that reads or writes a_, da_ or the flat vectors does nothing.
    ''' </summary>
    Public isFixed_ As Boolean = False
    Public Sub RandValue(ByVal min As Double, ByVal max As Double, ByRef r As Random)
        If Not isFixed_ Then
            Dim nr As Integer = a_.GetLength(0)
            ' The column count comes from total length over row count: a 3 by 4 matrix gives nr =
            ' 3 and nc = 12 \ 3 = 4, so the loops run 0..2 and 0..3.
            Dim nc As Integer = a_.Length \ nr
            nr = nr - 1
            nc = nc - 1
            Dim v = max - min
            For i = 0 To nr
                For j = 0 To nc
                    ' Each entry is drawn uniformly from [min, max), since NextDouble returns a
                    ' value in [0, 1).
                    a_(i, j) = (min + r.NextDouble() * v)
                Next
            Next
        End If
    End Sub
    Public Function Clone() As ClassLGNet_Var
        Dim c As ClassLGNet_Var = New ClassLGNet_Var()
        c.id_ = id_
        c.name_ = name_
        c.index_ = index_
        c.isFixed_ = isFixed_

        ' Arrays are copied, not shared, so changing the clone's values leaves the original
        ' unchanged.
        Copy2DATo2DB(a_, c.a_)
        Copy2DATo2DB(da_, c.da_)
        Return c
    End Function
    ''' <summary>
    ''' Writes the entries into x from index_ onward in row order, so x needs room for index_ +
    ''' a_.Length slots. With index_ = 5 and a 2 by 3 matrix, x(5)..x(10) get a(0,0), a(0,1),
    ''' a(0,2), a(1,0), a(1,1), a(1,2).
    ''' </summary>
    Public Sub GetVar(ByRef x As Double())
        If Not isFixed_ Then
            Dim nr = a_.GetLength(0)
            ' A single column gives the same order as the general branch, with a plain offset from
            ' index_.
            If nr = a_.Length Then
                nr = nr - 1
                For i = 0 To nr
                    x(index_ + i) = a_(i, 0)
                Next
            Else
                Dim nc As Integer = a_.Length \ nr - 1
                nr = nr - 1
                Dim k = index_
                For i = 0 To nr
                    For j = 0 To nc
                        x(k) = a_(i, j)
                        k = k + 1
                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reverse of GetVar with the same layout, so GetVar followed by SetVar on the same x leaves a_
    ''' unchanged.
    ''' </summary>
    Public Sub SetVar(ByRef x As Double())
        If Not isFixed_ Then
            Dim nr = a_.GetLength(0)
            If nr = a_.Length Then
                nr = nr - 1
                For i = 0 To nr
                    a_(i, 0) = x(index_ + i)
                Next
            Else
                Dim nc As Integer = a_.Length \ nr - 1
                nr = nr - 1
                Dim k = index_
                For i = 0 To nr
                    For j = 0 To nc
                        a_(i, j) = x(k)
                        k = k + 1
                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets every entry to the one value x.
    ''' </summary>
    Public Sub SetVar(ByVal x As Double)
        If Not isFixed_ Then
            Dim nr = a_.GetLength(0)
            If nr = a_.Length Then
                nr = nr - 1
                For i = 0 To nr
                    a_(i, 0) = x
                Next
            Else
                Dim nc As Integer = a_.Length \ nr - 1
                nr = nr - 1
                For i = 0 To nr
                    For j = 0 To nc
                        a_(i, j) = x
                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears da_ over a_'s shape, so da_ must be at least as large as a_.
    ''' </summary>
    Public Sub SetDxZero()
        If Not isFixed_ Then
            Dim nr = a_.GetLength(0)
            If nr = a_.Length Then
                nr = nr - 1
                For i = 0 To nr
                    da_(i, 0) = 0
                Next
            Else
                Dim nc As Integer = a_.Length \ nr - 1
                nr = nr - 1
                For i = 0 To nr
                    For j = 0 To nc
                        da_(i, j) = 0
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Subtracts the matching flat entries using the GetVar layout; for example, a(0,0) = 1.0 and
    ''' dx(index_) = 0.25 give 0.75.
    ''' </summary>
    Public Sub SubDx(ByRef dx As Double())
        If Not isFixed_ Then
            Dim nr = a_.GetLength(0)
            If nr = a_.Length Then
                nr = nr - 1
                For i = 0 To nr
                    a_(i, 0) = a_(i, 0) - dx(index_ + i)
                Next
            Else
                Dim nc As Integer = a_.Length \ nr - 1
                nr = nr - 1
                Dim k = index_
                For i = 0 To nr
                    For j = 0 To nc
                        a_(i, j) = a_(i, j) - dx(k)
                        k = k + 1
                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds with the same layout, so AddDx after SubDx with the same dx restores the values, up to
    ''' rounding.
    ''' </summary>
    Public Sub AddDx(ByRef dx As Double())
        If Not isFixed_ Then
            Dim nr = a_.GetLength(0)
            If nr = a_.Length Then
                nr = nr - 1
                For i = 0 To nr
                    a_(i, 0) = a_(i, 0) + dx(index_ + i)
                Next
            Else
                Dim nc As Integer = a_.Length \ nr - 1
                nr = nr - 1
                Dim k = index_
                For i = 0 To nr
                    For j = 0 To nc
                        a_(i, j) = a_(i, j) + dx(k)
                        k = k + 1
                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies da_ out into dx at the same positions GetVar uses for a_.
    ''' </summary>
    Public Sub GetDx(ByRef dx As Double())
        If Not isFixed_ Then
            Dim nr = a_.GetLength(0)
            If nr = a_.Length Then
                nr = nr - 1
                For i = 0 To nr
                    dx(index_ + i) = da_(i, 0)
                Next
            Else
                Dim nc As Integer = a_.Length \ nr - 1
                nr = nr - 1
                Dim k = index_
                For i = 0 To nr
                    For j = 0 To nc
                        dx(k) = da_(i, j)
                        k = k + 1
                    Next
                Next
            End If
        End If
    End Sub
End Class

Public Class ClassLGNet
    Public id_ As Integer
    Public name_ As String
    ''' <summary>
    ''' 0 here and in ClassLGNet_MulVar, 1 in ClassLGNet_Mul.
    ''' </summary>
    Public netType_ As Byte = 0
    Public isInit_ As Boolean = False
    Public funType_ As Byte
    Public Fun_ As Type_Fun
    Public Diff_ As Type_Fun
    Public y_(0) As Double
    Public y0_(0) As Double
    Public dy_(0) As Double
    Public isResetY0_ As Boolean = False
    Public isSetNodeSize_ As Boolean
    Public input_ As Object = Nothing
    Public var_ As ClassLGNet_Var = Nothing
    ''' <summary>
    ''' Links this clone to the clones of old's input and variable, found by name. The maps must
    ''' already hold the new objects under those names, or the lookup throws KeyNotFoundException.
    ''' Fields stay Nothing when old had none.
    ''' </summary>
    Public Sub CloneVar(ByRef mapNet As Dictionary(Of String, Object), ByRef mapVar As Dictionary(Of String, ClassLGNet_Var), ByRef old As ClassLGNet)
        If old.input_ IsNot Nothing Then
            input_ = mapNet(old.input_.name_)
        End If
        If old.var_ IsNot Nothing Then
            var_ = mapVar(old.var_.name_)
        End If

    End Sub
    ''' <summary>
    ''' Copies fields and arrays but not input_ or var_, so CloneVar must run afterwards; the Fun_
    ''' and Diff_ delegates are shared with the original.
    ''' </summary>
    Public Function Clone() As ClassLGNet
        Dim res As ClassLGNet = New ClassLGNet
        res.id_ = id_
        res.name_ = name_
        res.netType_ = netType_
        res.isInit_ = isInit_
        res.funType_ = funType_
        res.Fun_ = Fun_
        res.Diff_ = Diff_
        Copy1DATo1DB(y_, res.y_)
        Copy1DATo1DB(dy_, res.dy_)
        Copy1DATo1DB(y0_, res.y0_)
        res.isResetY0_ = isResetY0_
        res.isSetNodeSize_ = isSetNodeSize_
        Return res
    End Function

    ''' <summary>
    ''' Reallocates y_ and dy_ to n zeroed entries, discarding old values; y0_ is resized only when
    ''' isResetY0_ is set.
    ''' </summary>
    Public Sub ResetSize(ByVal n As Integer)

        ReDim y_(n - 1), dy_(n - 1)
        If isResetY0_ Then
            ReDim y0_(n - 1)
        End If
        isSetNodeSize_ = True
    End Sub

    Public Function deleteByNetId(ByVal id As Integer) As Boolean
        ' input_ is read late-bound, so it must be set and expose id_.
        Return input_.id_ = id
    End Function
    Public Function deleteByVarName(ByVal name As String) As Boolean
        Return var_.name_ = name
    End Function

    Public Sub Fun()
        Fun_.Invoke(Me)
    End Sub
    Public Sub Diff()
        Diff_.Invoke(Me)
    End Sub
End Class

Public Class ClassLGNet_MulVar
    Public id_ As Integer
    Public name_ As String
    Public netType_ As Byte = 0
    Public isInit_ As Boolean = False
    Public funType_ As Byte
    Public Fun_ As Type_Fun
    Public Diff_ As Type_Fun
    Public y_(0) As Double
    Public y0_(0) As Double
    Public dy_(0) As Double
    Public isResetY0_ As Boolean = False
    Public isSetNodeSize_ As Boolean
    Public input_ As Object = Nothing
    Public var_ As ArrayList = New ArrayList
    ''' <summary>
    ''' Appends to var_ instead of replacing it, so it belongs on a fresh clone, whose list starts
    ''' empty because Clone does not copy var_.
    ''' </summary>
    Public Sub CloneVar(ByRef mapNet As Dictionary(Of String, Object), ByRef mapVar As Dictionary(Of String, ClassLGNet_Var), ByRef old As ClassLGNet_MulVar)
        If old.input_ IsNot Nothing Then
            input_ = mapNet(old.input_.name_)
        End If
        For Each d As ClassLGNet_Var In old.var_
            var_.Add(mapVar(d.name_))
        Next

    End Sub
    Public Function Clone() As ClassLGNet_MulVar
        Dim res As ClassLGNet_MulVar = New ClassLGNet_MulVar
        res.id_ = id_
        res.name_ = name_
        res.netType_ = netType_
        res.isInit_ = isInit_
        res.funType_ = funType_
        res.Fun_ = Fun_
        res.Diff_ = Diff_
        Copy1DATo1DB(y_, res.y_)
        Copy1DATo1DB(dy_, res.dy_)
        Copy1DATo1DB(y0_, res.y0_)
        res.isResetY0_ = isResetY0_
        res.isSetNodeSize_ = isSetNodeSize_
        Return res

    End Function
    Public Sub ResetSize(ByVal n As Integer)

        ReDim y_(n - 1), dy_(n - 1)
        If isResetY0_ Then
            ReDim y0_(n - 1)
        End If
        isSetNodeSize_ = True
    End Sub

    Public Function deleteByNetId(ByVal id As Integer) As Boolean
        Return input_.id_ = id
    End Function
    Public Function deleteByVarName(ByVal name As String) As Boolean
        ' True if any variable has the name; an empty list gives False.
        For Each d As ClassLGNet_Var In var_
            If d.name_ = name Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub Fun()
        Fun_.Invoke(Me)
    End Sub
    Public Sub Diff()
        Diff_.Invoke(Me)
    End Sub
End Class

Public Class ClassLGNet_Mul
    Public id_ As Integer
    Public name_ As String
    Public netType_ As Byte = 1
    Public isInit_ As Boolean = False
    Public funType_ As UShort
    Public Fun_ As Type_Fun
    Public Diff_ As Type_Fun
    Public y_(0) As Double
    Public y0_(0) As Double
    Public dy_(0) As Double
    Public isResetY0_ As Boolean = False
    Public isSetNodeSize_ As Boolean
    Public input_ As ArrayList = New ArrayList
    ''' <summary>
    ''' Adds one mapped input per input of old, keeping their order.
    ''' </summary>
    Public Sub CloneVar(ByRef mapNet As Dictionary(Of String, Object), ByRef mapVar As Dictionary(Of String, ClassLGNet_Var), ByRef old As ClassLGNet_Mul)
        For i = 0 To old.input_.Count - 1
            input_.Add(mapNet(old.input_(i).name_))
        Next

    End Sub
    Public Function Clone() As ClassLGNet_Mul
        Dim res As ClassLGNet_Mul = New ClassLGNet_Mul
        res.id_ = id_
        res.name_ = name_
        res.netType_ = netType_
        res.isInit_ = isInit_
        res.funType_ = funType_
        res.Fun_ = Fun_
        res.Diff_ = Diff_
        Copy1DATo1DB(y_, res.y_)
        Copy1DATo1DB(dy_, res.dy_)
        Copy1DATo1DB(y0_, res.y0_)
        res.isResetY0_ = isResetY0_
        res.isSetNodeSize_ = isSetNodeSize_
        Return res

    End Function
    Public Sub ResetSize(ByVal n As Integer)

        ReDim y_(n - 1), dy_(n - 1)
        If isResetY0_ Then
            ReDim y0_(n - 1)
        End If
        isSetNodeSize_ = True
    End Sub

    Public Function deleteByNetId(ByVal id As Integer) As Boolean

        ' True if any input has the id; an empty list gives False.
        For Each d In input_
            If d.id_ = id Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function deleteByVarName(ByVal name As String) As Boolean
        ' This node holds no variables, so it never matches a name.
        Return False
    End Function
    Public Sub Fun()
        Fun_.Invoke(Me)
    End Sub
    Public Sub Diff()
        Diff_.Invoke(Me)
    End Sub
End Class

Friend Module ModuleLGNet
    ''' <summary>
    ''' Gives b the size of a and copies every value, so a clone holds its own arrays.
    ''' </summary>
    Public Sub Copy1DATo1DB(ByRef a() As Double, ByRef b() As Double)
        ReDim b(a.Length - 1)
        Array.Copy(a, b, a.Length)
    End Sub

    ''' <summary>
    ''' Array.Copy treats a 2-D array in row-major order, so with the equal shapes made by ReDim
    ''' each element lands in the same position.
    ''' </summary>
    Public Sub Copy2DATo2DB(ByRef a(,) As Double, ByRef b(,) As Double)
        ReDim b(a.GetLength(0) - 1, a.GetLength(1) - 1)
        Array.Copy(a, b, a.Length)
    End Sub
End Module

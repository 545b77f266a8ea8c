' Wraps a native SVM solver, reached through the handle from svm_create, in a class that loads
' training data, runs the solve on a background thread, reports progress to a RichTextBox and
' predicts with the result. Any SetTrainData overload sets isSetXY_ and clears isInit_. Solve then
' starts a worker that stores the final score and sets isInit_. That flag gates prediction,
' GetParam and the model part of WriteData. WriteData and ReadData must stay in step: both handle
' type, init flag, penalty and the three extra parameters first, then b and either w or the
' support data.
Option Explicit On

Module SVMModule
    '-----------------C221---------------------
#Region "部分0-封装函数声明"
    ''' <summary>
    ''' Arrays are passed ByRef to their first element, so the native side gets that element's
    ''' address; the callers below size each array before the call to the count they pass or that
    ''' the handle already holds.
    ''' </summary>
    Private Declare Function svm_create Lib ".\Calculator\MathLib.dll" Alias "svm_create" () As IntPtr
    Private Declare Sub svm_setXDim Lib ".\Calculator\MathLib.dll" Alias "svm_setXDim" (ByVal opt As IntPtr, ByVal n As Integer)
    Private Declare Sub svm_setType Lib ".\Calculator\MathLib.dll" Alias "svm_setType" (ByVal opt As IntPtr, ByVal type As Integer)
    Private Declare Sub svm_setOther Lib ".\Calculator\MathLib.dll" Alias "svm_setOther" (ByVal opt As IntPtr, ByRef v As Double, ByVal dampC As Double)
    Private Declare Sub svm_setData Lib ".\Calculator\MathLib.dll" Alias "svm_setData" (ByVal opt As IntPtr, ByRef x As Double, ByRef y As Double, ByVal m As Integer, ByVal n As Integer)
    Private Declare Function svm_solve Lib ".\Calculator\MathLib.dll" Alias "svm_solve" (ByVal svm As IntPtr) As Double
    Private Declare Sub svm_limit Lib ".\Calculator\MathLib.dll" Alias "svm_limit" (ByVal opt As IntPtr, ByVal s As Double, ByVal limitNum As Integer, ByVal lp As Integer)
    Private Declare Function svm_setKernelData Lib ".\Calculator\MathLib.dll" Alias "svm_setKernelData" (ByVal opt As IntPtr, ByRef y As Double, ByVal yn As Integer, ByRef xixj As Double, ByVal xixin As Integer) As Boolean
    Private Declare Function svm_getScore Lib ".\Calculator\MathLib.dll" Alias "svm_getScore" (ByVal opt As IntPtr) As Double
    Private Declare Function svm_predict Lib ".\Calculator\MathLib.dll" Alias "svm_predict" (ByVal opt As IntPtr, ByRef x As Double, ByVal flag As Boolean) As Double
    Private Declare Function svm_getType Lib ".\Calculator\MathLib.dll" Alias "svm_getType" (ByVal opt As IntPtr) As Integer
    Private Declare Sub svm_stop Lib ".\Calculator\MathLib.dll" Alias "svm_stop" (ByVal opt As IntPtr)
    Private Declare Sub svm_getA Lib ".\Calculator\MathLib.dll" Alias "svm_getA" (ByVal opt As IntPtr, ByRef a As Double)
    Private Declare Sub svm_getW Lib ".\Calculator\MathLib.dll" Alias "svm_getW" (ByVal opt As IntPtr, ByRef w As Double)
    Private Declare Sub svm_getY Lib ".\Calculator\MathLib.dll" Alias "svm_getY" (ByVal opt As IntPtr, ByRef y As Double)
    Private Declare Sub svm_getX Lib ".\Calculator\MathLib.dll" Alias "svm_getX" (ByVal opt As IntPtr, ByRef x As Double, ByVal i As Integer)
    Private Declare Sub svm_getOther Lib ".\Calculator\MathLib.dll" Alias "svm_getOther" (ByVal opt As IntPtr, ByRef x As Double)
    Private Declare Function svm_getB Lib ".\Calculator\MathLib.dll" Alias "svm_getB" (ByVal opt As IntPtr) As Double
    Private Declare Sub svm_setA Lib ".\Calculator\MathLib.dll" Alias "svm_setA" (ByVal opt As IntPtr, ByRef a As Double, ByVal n As Integer)
    Private Declare Sub svm_setW Lib ".\Calculator\MathLib.dll" Alias "svm_setW" (ByVal opt As IntPtr, ByRef w As Double, ByVal n As Integer)
    Private Declare Sub svm_setY Lib ".\Calculator\MathLib.dll" Alias "svm_setY" (ByVal opt As IntPtr, ByRef y As Double, ByVal n As Integer)
    Private Declare Sub svm_addX Lib ".\Calculator\MathLib.dll" Alias "svm_addX" (ByVal opt As IntPtr, ByRef x As Double, ByVal n As Integer)
    Private Declare Sub svm_setB Lib ".\Calculator\MathLib.dll" Alias "svm_setB" (ByVal opt As IntPtr, ByVal b As Double)

#End Region

    '在此文件增加函数
#Region "SVM 支持向量机类"
    Public Class ClassSVM_c
        ''' <summary>
        ''' m_ counts training samples and n_ is the length of each input vector.
        ''' </summary>
        Private m_, n_ As Integer
        Private ptr_ As IntPtr
        ''' <summary>
        ''' True once a solve has finished or a model was read; prediction, GetParam and the model
        ''' part of WriteData check it.
        ''' </summary>
        Private isInit_ As Boolean = False
        Private isSetXY_ As Boolean = False
        ''' <summary>
        ''' Shared by the worker thread, DispResult, GetScore and StopRun; true only while svm_solve
        ''' runs.
        ''' </summary>
        Private isRun_ As Boolean = False
        Private dampC_ As Double
        Private lp_ As Integer
        Private limitNum_ As Integer
        Private limitScore_ As Double
        Private time_ As Integer = 0
        Private text_ As RichTextBox = Nothing
        Private score_ As Double = 0
        ''' <summary>
        ''' The three extra parameters for the chosen type, handed to the native side as the address
        ''' of element 0.
        ''' </summary>
        Private other_(2) As Double


        ''' <summary>
        ''' The defaults of 1.0 for the extras and 1e6 for the penalty reach the native side only
        ''' when SetType, SetPenalty or ReadData calls svm_setOther.
        ''' </summary>
        Public Sub New()
            ptr_ = svm_create()
            other_(0) = 1.0
            other_(1) = 1.0
            other_(2) = 1.0
            dampC_ = 1000000.0
            m_ = 0
            n_ = 0
            isInit_ = False
        End Sub

        Public Function GetInputDim() As Integer
            Return n_
        End Function
        Public Function IsAllowPredict() As Boolean
            Return isInit_
        End Function


        ''' <summary>
        ''' Without a model the stream ends after the extras, which ReadData mirrors. Type 0 then
        ''' stores n_ weights. Other types store m_ and n_, then m_ rows of n_ sample values, then
        ''' m_ labels and m_ coefficients.
        ''' </summary>
        Public Sub WriteData(ByRef fw As IO.FileStream)
            WriteInteger(svm_getType(ptr_), fw)
            WriteBoolean(isInit_, fw)
            WriteDouble(dampC_, fw)
            Write1D_Double(other_, fw)
            If isInit_ = False Then Return
            WriteDouble(svm_getB(ptr_), fw)
            If svm_getType(ptr_) = 0 Then ' 线性数据
                Dim w(0) As Double
                ReDim w(n_ - 1)
                svm_getW(ptr_, w(0))
                Write1D_Double(w, fw)
            Else
                WriteInteger(m_, fw)
                WriteInteger(n_, fw)

                Dim v(0) As Double
                ReDim v(n_ - 1)
                For i As Integer = 0 To m_ - 1
                    svm_getX(ptr_, v(0), i)
                    Write1D_Double(v, fw)
                Next
                ' The buffer is reused at length m_. With m_=4 and n_=3 the block after the two
                ' counts holds four arrays of three values, then two arrays of four.
                ReDim v(m_ - 1)
                svm_getY(ptr_, v(0))
                Write1D_Double(v, fw)
                svm_getA(ptr_, v(0))
                Write1D_Double(v, fw)
            End If
        End Sub
        ''' <summary>
        ''' Reads in exactly WriteData's order.
        ''' </summary>
        Public Sub ReadData(ByRef fr As IO.FileStream)
            svm_setType(ptr_, ReadInteger(fr))
            isInit_ = ReadBoolean(fr)
            dampC_ = ReadDouble(fr)
            Dim other() As Double = Read1D_Double(fr)
            ' An extras array of any length other than three is rejected before it replaces
            ' other_.
            If other Is Nothing OrElse other.Length <> other_.Length Then Throw New IO.InvalidDataException()
            other_ = other
            ' Extras and penalty are pushed even when no model follows.
            svm_setOther(ptr_, other_(0), dampC_)
            If isInit_ = False Then Return
            svm_setB(ptr_, ReadDouble(fr))
            If svm_getType(ptr_) = 0 Then '线性数据
                Dim w(0) As Double
                w = Read1D_Double(fr)
                ' For a linear model n_ comes from the length of the stored weights; m_ is left as
                ' it was.
                n_ = w.Length
                svm_setW(ptr_, w(0), n_)
            Else
                Dim m As Integer = ReadInteger(fr)
                Dim n As Integer = ReadInteger(fr)
                ' Non-positive counts are rejected before they size any buffer.
                If m <= 0 OrElse n <= 0 Then Throw New IO.InvalidDataException()
                m_ = m
                n_ = n

                Dim v(0) As Double
                ReDim v(n_ - 1)
                For i As Integer = 0 To m_ - 1
                    Read1D_Double(fr, v)
                    svm_addX(ptr_, v(0), n_)
                Next
                ReDim v(m_ - 1)
                Read1D_Double(fr, v)
                svm_setY(ptr_, v(0), m_)
                Read1D_Double(fr, v)
                svm_setA(ptr_, v(0), m_)
            End If
            ' Done for both branches so the native side knows the input length used by prediction.
            svm_setXDim(ptr_, n_)
        End Sub

        ''' <summary>
        ''' m_ is y's total element count, so y is taken as one column; n_ is x's element count over
        ''' m_, e.g. y of 5x1 and x of 5x3 give m_=5 and n_=3. An empty y makes m_ zero and the
        ''' integer division throws.
        ''' </summary>
        Public Sub SetTrainData(ByRef y(,) As Double, ByRef x(,) As Double)
            isSetXY_ = True
            m_ = y.Length
            n_ = x.Length \ m_
            svm_setData(ptr_, x(0, 0), y(0, 0), m_, n_)
            isInit_ = False
        End Sub

        ''' <summary>
        ''' The vector length comes from x.Height and m_ rows are read by index, each appended with
        ''' svm_addX.
        ''' </summary>
        Public Sub SetTrainData(ByRef y(,) As Double, ByRef x As ClassData2d)
            Dim v() As Double
            isSetXY_ = True
            m_ = y.Length
            svm_setY(ptr_, y(0, 0), m_)
            n_ = x.Height
            ReDim v(n_ - 1)
            For i As Integer = 0 To m_ - 1
                api_Data2D_GetRowValue(x.ptr, i, v(0))
                svm_addX(ptr_, v(0), n_)
            Next
            isInit_ = False
        End Sub

        ''' <summary>
        ''' m_ comes from x.Width and n_ from x.Height; all of y's values are read into an m_-sized
        ''' buffer as labels.
        ''' </summary>
        Public Sub SetTrainData(ByRef y As ClassData2d, ByRef x As ClassData2d)
            Dim v() As Double
            isSetXY_ = True
            m_ = x.Width
            n_ = x.Height
            ReDim v(m_ - 1)
            api_Data2D_GetValue(y.ptr, v(0))
            svm_setY(ptr_, v(0), m_)
            ReDim v(n_ - 1)
            For i As Integer = 0 To m_ - 1
                api_Data2D_GetRowValue(x.ptr, i, v(0))
                svm_addX(ptr_, v(0), n_)
            Next
            isInit_ = False
        End Sub

        ''' <summary>
        ''' Each row of x is copied into v, because samples are appended one at a time as contiguous
        ''' vectors.
        ''' </summary>
        Public Sub SetTrainData(ByRef y As ClassData2d, ByRef x(,) As Double)
            Dim v() As Double
            isSetXY_ = True
            m_ = x.GetLength(0)
            n_ = x.Length \ m_
            ReDim v(m_ - 1)
            api_Data2D_GetValue(y.ptr, v(0))
            svm_setY(ptr_, v(0), m_)
            ReDim v(n_ - 1)
            For i As Integer = 0 To m_ - 1
                For j As Integer = 0 To n_ - 1
                    v(j) = x(i, j)
                Next
                svm_addX(ptr_, v(0), n_)
            Next
            isInit_ = False
        End Sub

        ''' <summary>
        ''' The native call takes the score first, then the count and lp, unlike this method's
        ''' parameter order.
        ''' </summary>
        Public Sub SetLimit(ByVal limitNum As Integer, ByVal lp As Integer, ByVal s As Double)
            limitNum_ = limitNum
            lp_ = lp
            limitScore_ = s
            svm_limit(ptr_, limitScore_, limitNum_, lp_)
        End Sub

        ''' <summary>
        ''' isRun_ is set before the worker starts, so a second call made while solving returns at
        ''' once. The display thread starts only when t is positive and a control is given; t is its
        ''' sleep time in milliseconds.
        ''' </summary>
        Public Sub Solve(ByRef obj As RichTextBox, ByVal t As Integer)
            If isSetXY_ = False Or isRun_ = True Then Return
            isRun_ = True
            ' ThreadStart takes no arguments, so this binds to the private parameterless Solve.
            Dim threadObj As New Threading.Thread(AddressOf Solve)
            threadObj.Start()
            If t <= 0 Or obj Is Nothing Then Return
            text_ = obj
            time_ = t
            Dim threadObj2 As New Threading.Thread(AddressOf DispResult)
            threadObj2.Start()
        End Sub
        ''' <summary>
        ''' Polls the score every time_ ms and appends it as a percentage only when it moved by more
        ''' than 1e-6, e.g. 0.8523 gives "85.23%". The start value of -1 makes the first score
        ''' print. After the loop, one last read catches the final score before the closing line.
        ''' </summary>
        Private Sub DispResult()
            Dim s, lastScore As Double
            lastScore = -1.0
            While isRun_
                s = GetScore()
                If System.Math.Abs(s - lastScore) > 0.000001 Then
                    lastScore = s
                    ' Invoke runs the append on the control's own thread, since this loop runs on
                    ' a worker.
                    text_.Invoke(New Action(Of Boolean)(Sub(b As Boolean) text_.AppendText((s * 100).ToString() & "%" & vbCrLf)), True)
                End If
                Threading.Thread.Sleep(time_)
            End While
            s = GetScore()
            If System.Math.Abs(s - lastScore) > 0.000001 Then
                lastScore = s
                text_.Invoke(New Action(Of Boolean)(Sub(b As Boolean) text_.AppendText((s * 100).ToString() & "%" & vbCrLf)), True)
            End If
            text_.Invoke(New Action(Of Boolean)(Sub(b As Boolean) text_.AppendText("训练结束" & vbCrLf)), True)
        End Sub

        ''' <summary>
        ''' While running, the live score comes from the native side; afterwards it is the value
        ''' cached by the worker.
        ''' </summary>
        Public Function GetScore() As Double
            If isRun_ Then Return svm_getScore(ptr_)
            Return score_
        End Function
        ''' <summary>
        ''' Passes the label count and the row count of the kernel matrix and returns the native
        ''' result unchanged.
        ''' </summary>
        Public Function SetKernelData(ByRef y(,) As Double, ByRef xixj(,) As Double) As Boolean
            Return svm_setKernelData(ptr_, y(0, 0), y.Length, xixj(0, 0), xixj.GetLength(0))
        End Function
        ''' <summary>
        ''' score_ is stored before isRun_ is cleared, so a GetScore after the run ends sees the
        ''' final value.
        ''' </summary>
        Private Sub Solve()
            score_ = svm_solve(ptr_)
            isInit_ = True
            isRun_ = False
        End Sub

        ''' <summary>
        ''' The native side is only signalled while a solve runs; the worker still finishes and sets
        ''' isInit_.
        ''' </summary>
        Public Sub StopRun()
            If isRun_ Then svm_stop(ptr_)
        End Sub

        Public Function IsSetData() As Boolean
            Return isSetXY_
        End Function
        Public Function IsRun() As Boolean
            Return isRun_
        End Function
        ''' <summary>
        ''' w and b are left untouched without a model. For a linear model w becomes a column of n_
        ''' weights; otherwise it becomes a column of m_ coefficients.
        ''' </summary>
        Public Sub GetParam(ByRef w(,) As Double, ByRef b As Double)
            If isInit_ = False Then Return

            b = svm_getB(ptr_)
            If svm_getType(ptr_) = 0 Then ' 线性数据
                ReDim w(n_ - 1, 0)
                svm_getW(ptr_, w(0, 0))
            Else
                ReDim w(m_ - 1, 0)
                svm_getA(ptr_, w(0, 0))
            End If
        End Sub

        Public Function Predict(ByVal x As Double, ByVal flag As Boolean) As Double
            ' Returns 0 when no model is ready.
            If isInit_ = False Then Return 0
            Return svm_predict(ptr_, x, flag)
        End Function

        ''' <summary>
        ''' VB stores arrays row by row, so the address of x(i, 0) is the start of row i and each
        ''' call sees that row; y is resized to one column with x's row count.
        ''' </summary>
        Public Sub Predict(ByRef x(,) As Double, ByRef y(,) As Double, ByVal flag As Boolean)
            Dim m As Integer
            If isInit_ = False Then Return
            m = x.GetLength(0) - 1
            ReDim y(m, 0)
            For i As Integer = 0 To m
                y(i, 0) = svm_predict(ptr_, x(i, 0), flag)
            Next
        End Sub

        ''' <summary>
        ''' x.Width gives the sample count; each row is copied into an n_-sized buffer before
        ''' prediction.
        ''' </summary>
        Public Sub Predict(ByRef x As ClassData2d, ByRef y(,) As Double, ByVal flag As Boolean)
            Dim m As Integer
            Dim v() As Double
            If isInit_ = False Then Return
            m = x.Width - 1
            ReDim v(0)
            ReDim y(m, 0)
            ReDim v(n_ - 1)
            For i As Integer = 0 To m
                api_Data2D_GetRowValue(x.ptr, i, v(0))
                y(i, 0) = svm_predict(ptr_, v(0), flag)
            Next
        End Sub

        ''' <summary>
        ''' Names match case-insensitively; an unknown name selects type 0, the linear one. At most
        ''' the first three values of var are used, e.g. {2.0, 0.5} sets other_(0) and other_(1) and
        ''' keeps other_(2).
        ''' </summary>
        Public Sub SetType(ByVal type As String, ByRef var As List(Of Double))
            Dim d As New Dictionary(Of String, Integer) From {
                {"line", 0},
                {"gauss", 1},
                {"poly", 2},
                {"exp", 3},
                {"sigmod", 4},
                {"rquad", 5},
                {"mquad", 6},
                {"invmquad", 7},
                {"circular", 8},
                {"spherical", 9},
                {"cauchy", 10}}
            Dim i As Integer
            i = 0
            If d.ContainsKey(type.ToLower) Then i = d(type.ToLower)
            svm_setType(ptr_, i)
            ' An empty list keeps the old extras and skips svm_setOther.
            If var.Count = 0 Then Return
            For j As Integer = 0 To System.Math.Min(2, var.Count - 1)
                other_(j) = var(j)
            Next
            svm_setOther(ptr_, other_(0), dampC_)
        End Sub

        ''' <summary>
        ''' svm_setOther takes extras and penalty together, so the current extras are sent again.
        ''' </summary>
        Public Sub SetPenalty(ByVal c As Double)
            dampC_ = c
            svm_setOther(ptr_, other_(0), dampC_)
        End Sub


    End Class


#End Region

End Module

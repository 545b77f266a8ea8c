''' <summary>
''' Declares the managed entry points into a native math library and the enum codes exchanged with
''' it. Two native searchers are reached only through opaque IntPtr handles, one from api_ES_Create
''' or api_ES_Clone and one from api_AutoES_Create, and each later call takes a handle as its first
''' argument. Data goes in through the SetY, AddX and AddOriginalData calls, limits and solver
''' settings are applied, Search runs, and results are read back by count, by index or as the best
''' one. The result handles returned by api_ES_GetResultByIndex and api_ES_GetBestResult are the
''' ones api_ES_CalExpress and api_ES_GetResultInfo take. The Byte-backed network enums after the
''' module give several codes more than one name.
''' </summary>
Friend Enum ES_SearchType_E As Integer
    Fractional1_E = 0
    Fractional2_E = 1
    Fractional3_E = 2

    MulPeak2D_E = 16

    Elliptic1_E = 60
    Elliptic2_E = 61
    Nothing_E = &HFF
End Enum

''' <summary>
''' Integer-backed like ES_SearchType_E, so both map onto the Integer funtype and ytype parameters
''' of api_ES_Search without conversion.
''' </summary>
Friend Enum ES_ZoomYType_E As Integer
    Original_E = 0
    Exp_E = 1
    Log_E = 2
    Sqrt_E = 3
    ASigmod_E = 4

    Normal_E = 10

    ASin_E = 100
    ACos_E = 101
    ATanh_E = 102

    Nothing_E = &HFF
End Enum

Module ModuleExpressSearch
''' <summary>
''' This must be a Const because attribute arguments have to be compile-time constants. The path is
''' relative, and P/Invoke loads the library lazily on the first call to any function here. A
''' missing file raises DllNotFoundException at that call, not at startup.
''' </summary>
Private Const fName As String = ".\Calculator\MathLib.dll"


#Region "ExpressSearch模块"

''' <summary>
''' StdCall must match how the native exports were built; on 32-bit processes a mismatch corrupts
''' the stack. The returned IntPtr is opaque: managed code only stores it and hands it back as ptr.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_ES_Create() As IntPtr
End Function

''' <summary>
''' Takes an existing handle and returns another IntPtr of the same kind, usable wherever ptr is
''' expected.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_ES_Clone(ptr As IntPtr) As IntPtr
End Function

''' <summary>
''' res is a result handle, as returned by api_ES_GetResultByIndex or api_ES_GetBestResult, not the
''' searcher handle. y is passed by reference, so native code gets the address of the caller's
''' Double.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_CalExpress(ptr As IntPtr, res As IntPtr, ByRef y As Double)
End Sub

<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_Stop(ptr As IntPtr)
End Sub


''' <summary>
''' num, funtype and ytype cross as 32-bit integers, which matches the Integer backing of
''' ES_SearchType_E and ES_ZoomYType_E.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_Search(ptr As IntPtr,
                        num As Integer,
                        funtype As Integer,
                        ytype As Integer)
End Sub


''' <summary>
''' A ByRef Double passes an address, and n tells native code how many consecutive Doubles to read
''' from it. The argument must therefore be the first element of an array holding at least n values.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_AddOriginalData(ptr As IntPtr, ByRef x As Double, n As Integer)
End Sub

''' <summary>
''' Same address-plus-count shape as api_ES_AddOriginalData.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_AddX(ptr As IntPtr, ByRef x As Double, n As Integer)
End Sub

''' <summary>
''' Same address-plus-count shape; n gives the number of Doubles read from y's address.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_SetY(ptr As IntPtr, ByRef y As Double, n As Integer)
End Sub


''' <summary>
''' The three limits go by value, two Doubles and one Integer, in the order the native signature
''' expects.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_SetLimitCondition(ptr As IntPtr, squaredError As Double, correlationR As Double, limitCandidateNum As Integer)
End Sub

''' <summary>
''' Returns a result handle for index and also writes a Double through retvar. That handle is what
''' api_ES_CalExpress and api_ES_GetResultInfo take.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_ES_GetResultByIndex(ptr As IntPtr, index As Integer, ByRef retvar As Double) As IntPtr
End Function

''' <summary>
''' All five arguments are references, so each must be a writable variable and not an expression.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_GetResultForTwoIndex(ptr As IntPtr, ByRef a As Double, ByRef aIndex As Integer, ByRef b As Double, ByRef bIndex As Integer)
End Sub

''' <summary>
''' The count comes back as Integer, the same type as the index parameter of
''' api_ES_GetResultByIndex.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_ES_GetResultNum(ptr As IntPtr) As Integer
End Function


''' <summary>
''' Declared UInt64 so the native 64-bit counter is read at full width; a 32-bit return type would
''' keep only part of it.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_ES_GetSearchNum(ptr As IntPtr) As UInt64
End Function

''' <summary>
''' Same shape as api_ES_GetResultByIndex, but with no index argument.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_ES_GetBestResult(ptr As IntPtr, ByRef retvar As Double) As IntPtr
End Function

#End Region

#Region "AutoExpressSearch模块"

''' <summary>
''' The handle from this call is the one the api_AutoES_ functions take, distinct from the handle
''' returned by api_ES_Create.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_AutoES_Create() As IntPtr
End Function

<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_AutoES_SetY(ptr As IntPtr, ByRef y As Double, n As Integer)
End Sub


''' <summary>
''' By default a Boolean parameter is marshalled as a 4-byte Win32 BOOL, so the native flag must be
''' 4 bytes wide.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_AutoES_AddX(ptr As IntPtr, ByRef x As Double, n As Integer, flag As Boolean)
End Sub

<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_AutoES_SetLimitCondition(ptr As IntPtr, varNum As Integer, expressNum As Integer, er As Double, limitCandidateNum As Integer)
End Sub

<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_AutoES_Stop(ptr As IntPtr)
End Sub

<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_AutoES_Search(ptr As IntPtr)
End Sub

<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_AutoES_CalExpress(ptr As IntPtr, ByRef y As Double)
End Sub

''' <summary>
''' Returns an Integer and also exchanges two Doubles by reference.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_AutoES_GetResult(ptr As IntPtr, ByRef searcher As Double, ByRef res As Double) As Integer
End Function

''' <summary>
''' Takes a result handle rather than a searcher handle, even though it sits among the AutoES calls.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_GetResultInfo(res As IntPtr, ByRef var As Double)
End Sub

<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_AutoES_GetSearchNum(ptr As IntPtr) As UInt64
End Function

''' <summary>
''' The Double comes back as the return value, not through a ByRef argument.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Function api_AutoES_GetError(ptr As IntPtr) As Double
End Function

''' <summary>
''' repeatNum is a single unsigned byte, so only 0 to 255 can be passed.
''' </summary>
<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_SetBirdParam(ptr As IntPtr, iterSum As Integer, birdNum As Integer, repeatNum As Byte)
End Sub

<Runtime.InteropServices.DllImport(fName, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
Public Sub api_ES_SetSolverParam(ptr As IntPtr, iterSum As Integer, loopNum As Integer, er As Double, eps As Double)
End Sub

#End Region

End Module

#Region "NeuralNetwork模块"

#Region "MapTree"

''' <summary>
''' Byte-backed, so codes run from 0 to 255. Values are not in declaration order: Action_E is 22,
''' and Nothing_E takes the top value &amp;HFF.
''' </summary>
Public Enum MapNodeType_E As Byte
    Root_E = 0
    Action_E = 22


    DoubleValue_E = 1
    IntegerValue_E = 2

    CostFun_E = 3
    TrainData_E = 4
    Net_E = 5
    InputLayer_E = 6
    Solver_E = 7
    WeightLayer_E = 8
    DirectLayer_E = 9
    DoubleLayer_E = 10
    SampleLayer_E = 11
    MaxoutLayer_E = 12
    Quadratic_E = 13

    OutputLayer_E = 16

    CostFun2_E = 20
    VarRegT_E = 21

    Set_E = 24

    Nothing_E = &HFF
End Enum

''' <summary>
''' Byte-backed with Nothing_E at 255, so any new distinct code must be 254 or lower. Codes are
''' grouped by range: single-node parameter functions from 11, two-input operations from 41,
''' elementwise functions from 61, and structural layers from 198.
''' </summary>
Public Enum LayerFunType_E As Byte
    W_dot_x_E = 1
    W_sub_x_squared_E = 2
    Quadratic_E = 3

    x_add_a_E = 11
    x_sub_a_E = 12
    x_sub_a_squared_E = 13
    a_sub_x_E = 14
    x_mul_a_E = 15
    x_div_a_E = 16
    a_div_x_E = 17
    x_pow_a_E = 18
    a_pow_x_E = 19


    Swish_E = 20
    ELU_E = 21
    ISRLU_E = 22
    PReLu_E = 23

    x1_add_x2_E = 41
    x1_sub_x2_E = 42

    x1_mul_x2_E = 43
    x1_div_x2_E = 44

    x1_pow_x2_E = 45
    Max_x1_x2_E = 46
    Min_x1_x2_E = 47

    Append_x1_x2_E = 48
    MixProduct2_E = 49

    Sin_E = 61
    Cos_E = 62
    Tan_E = 63

    Sinh_E = 64
    Cosh_E = 65
    Tanh_E = 66

    aSin_E = 67
    aCos_E = 68
    aTan_E = 69

    Log_E = 70
    Exp_E = 71
    Sqrt_E = 72


    Abs_E = 73
    Sign_E = 74
    SqrtNorm_E = 75
    SquaredNorm_E = 76

    Sigmod_E = 77
    ReLU_E = 78
    SoftSign_E = 79

    SoftPlus_E = 80
    SoftMax_E = 81

    Gauss_E = 82

    Copy_E = 83
    UnitSetp_E = 84
    Negate_E = 85

    SELU_E = 86
    GELU_E = 87

    ZscoreNorm_E = 88
    LineNorm_E = 89

    Erf_E = 90

    Mish_E = 91

    SQNL_E = 92

    SLine_E = 93
    LLine_E = 94
    SignMap_E = 95
    VecMask_E = 96
    LayerNorm_E = 97
    LiSHT_E = 98
    AntiSym_E = 99
    SQNL2_E = 100
    XTanhExp_E = 101
    LogSign_E = 102
    ExpSign_E = 103
    StepFun_E = 104


    MPELU_E = 140
    XSin_E = 141
    XCos_E = 142
    Weibull_E = 143
    AMulXB_E = 144
    XSin2_E = 145
    XCos2_E = 146
    XSin3_E = 147
    XSin4_E = 148

    Poly3_E = 150
    Max_E = 160
    Sum_E = 161
    CopyVar_E = 180
    Rotation3d_E = 181

    Zoom_E = 198

    Assembly_E = 199

    SetPart_E = 200
    GetPart_E = 201
    Convolution_E = 202
    PoolMax_E = 203
    PoolMean_E = 204
    PoolMin_E = 205
    PoolNorm2_E = 206
    PoolStochastic_E = 207
    PoolMedian_E = 208
    PoolVar_E = 209


    RBF1_E = 220
    RBF2_E = 221
    RBF3_E = 222
    MaxOutMul_E = 230

    ' The layer categories NetGetFunType gives: newFun_E for the functions with one parameter per
    ' node (as W_sub_x_squared_E), none_E for those that reduce to one node (max, sum), none2_E for
    ' those that keep the width and take a 1 x 2 parameter (layernorm, as x_div_a_E), and the
    ' pooling category.
    newFun_E = 2
    ''' <summary>
    ''' Some of these share a value with an earlier member. For such values, ToString or
    ''' Enum.GetName may return either name, so code should compare values rather than names.
    ''' </summary>
    none_E = 5
    none2_E = 16
    node_max_pooling_E = 10
    ' The five normalisation layers NetCreateNormLayer accepts, by their NetGetFunType2 codes.
    sum_norm_E = SquaredNorm_E
    avg_norm_E = ZscoreNorm_E
    max_norm_E = LayerNorm_E
    min_min_E = LineNorm_E
    max_norm2_E = SqrtNorm_E
    ' The names the netFunBy... commands pass to math_netFunByOneVar/TwoVar.
    NetFunSQNL_E = SQNL_E
    NetFunELU_E = ELU_E
    NetFunISRLU_E = ISRLU_E
    NetFunSwish_E = Swish_E
    NetFunPReLU_E = PReLu_E
    NetFunSLine_E = SLine_E
    NetFunAntisymmetric_E = AntiSym_E
    NetFunSigmod_E = Sigmod_E
    NetFunGELU_E = GELU_E
    NetFunReLU_E = ReLU_E
    NetFunSELU_E = SELU_E
    NetFunMish_E = Mish_E
    NetFunXExpXp1_E = XTanhExp_E
    NetFunSoftMax_E = SoftMax_E
    NetFunSoftPlus_E = SoftPlus_E
    NetFunSoftSign_E = SoftSign_E
    NetFunLine_E = LLine_E
    NetFunLineNorm_E = LineNorm_E
    NetFunSqrtNorm_E = SqrtNorm_E

    Nothing_E = &HFF
End Enum


#End Region

#End Region

''' <summary>
''' Byte-backed transport selector with three values, 0 to 2.
''' </summary>
Friend Enum Method_E As Byte
    HTTP_GET_E = 0
    HTTP_POST_E = 1
    TCP_E = 2
End Enum

' Declares the entry points of a native numeric library (networks, layers, variables, solvers,
' optimizers and actions), which VB code handles only as opaque IntPtr handles, and adds managed
' helpers around them. The lookup functions turn user-typed names into numeric codes after
' stripping spaces and lowercasing, and each returns a fixed fallback for unknown names.
' NetWorkInit walks layer objects backward from the output layer and checks each one's links and
' sizes, returning the first error message or an empty string. The two reader functions load
' IDX-style label and image files into ClassData2d rows, scaling each byte by 1/div.
Imports System.IO

Module ModuleNet
    ''' <summary>
    ''' In P/Invoke, Boolean parameters and returns are marshalled as a 4-byte Win32 BOOL by
    ''' default, so the native side must use an int-sized flag for every Boolean in this module.
    ''' </summary>
    Public Declare Function api_PtrIsNullptr Lib ".\Calculator\MathLib.dll" (ptr As IntPtr) As Boolean

    ''' <summary>
    ''' The returned IntPtr is an opaque native handle; VB never reads through it and only hands it
    ''' back to the other calls in this module.
    ''' </summary>
    Public Declare Function api_CreateNetVar Lib ".\Calculator\MathLib.dll" (m As Integer, n As Integer) As IntPtr

    ''' <summary>
    ''' The ByRef and ByVal pair differ in what the native side receives: ByRef passes the address
    ''' of a Double, so a caller can pass the first element of an array, while ByVal passes one
    ''' scalar.
    ''' </summary>
    Public Declare Sub api_SetNetVarValue Lib ".\Calculator\MathLib.dll" (var As IntPtr, ByRef x As Double)
    Public Declare Sub api_SetNetVarV Lib ".\Calculator\MathLib.dll" (var As IntPtr, ByVal x As Double)
    ''' <summary>
    ''' The native side writes through the Double address it is given and cannot see the length of a
    ''' VB array, so the caller must allocate at least as many elements as the native object holds.
    ''' </summary>
    Public Declare Sub api_GetNetVarValue Lib ".\Calculator\MathLib.dll" (var As IntPtr, ByRef x As Double)

    Public Declare Function api_GetNetVarRowNum Lib ".\Calculator\MathLib.dll" (var As IntPtr) As Integer
    Public Declare Function api_GetNetVarColNum Lib ".\Calculator\MathLib.dll" (var As IntPtr) As Integer
    Public Declare Sub api_SetNetVarFixed Lib ".\Calculator\MathLib.dll" (var As IntPtr, fixed As Boolean)

    Public Declare Sub api_AddAssemblyLayer Lib ".\Calculator\MathLib.dll" (layer As IntPtr, sublayer As IntPtr)

    Public Declare Function api_CreateNetLayer Lib ".\Calculator\MathLib.dll" (size As Integer, fun As Integer) As IntPtr
    Public Declare Sub api_NetExportInfo Lib ".\Calculator\MathLib.dll" (net As IntPtr, f As IntPtr)
    ''' <summary>
    ''' Like every ByRef Double buffer in this module, this is meant to take the first element of a
    ''' Double array that the caller has already sized.
    ''' </summary>
    Public Declare Sub api_GetNetLayerValue Lib ".\Calculator\MathLib.dll" (layer As IntPtr, ByRef x As Double)
    Public Declare Sub api_SetLayerIndex Lib ".\Calculator\MathLib.dll" (layer As IntPtr, index As Integer)
    Public Declare Sub api_setRegForLayer Lib ".\Calculator\MathLib.dll" (opt As IntPtr, layer As IntPtr, r As Double)
    Public Declare Sub api_SetNetLayerValue Lib ".\Calculator\MathLib.dll" (layer As IntPtr, ByRef x As Double)
    Public Declare Function api_GetNetLayerSize Lib ".\Calculator\MathLib.dll" (layer As IntPtr) As Integer
    Public Declare Sub api_SetVarToNetLayer Lib ".\Calculator\MathLib.dll" (layer As IntPtr, var As IntPtr)
    Public Declare Sub api_SetVar2ToNetLayer Lib ".\Calculator\MathLib.dll" (layer As IntPtr, var As IntPtr)
    Public Declare Sub api_SetInput1ToNetLayer Lib ".\Calculator\MathLib.dll" (layer As IntPtr, input As IntPtr)
    Public Declare Sub api_SetInput2ToNetLayer Lib ".\Calculator\MathLib.dll" (layer As IntPtr, input As IntPtr)

    Public Declare Function api_CreateNetWork Lib ".\Calculator\MathLib.dll" () As IntPtr
    Public Declare Sub api_NetWorkGetDiffValue Lib ".\Calculator\MathLib.dll" (net As IntPtr, ByRef diff As Double)
    Public Declare Function api_GetOutputSize Lib ".\Calculator\MathLib.dll" (net As IntPtr) As Integer
    Public Declare Function api_GetInputSize Lib ".\Calculator\MathLib.dll" (net As IntPtr) As Integer
    Public Declare Function api_NetWorkGetVarSize Lib ".\Calculator\MathLib.dll" (net As IntPtr) As Integer
    Public Declare Function api_NetActionGetVarSize Lib ".\Calculator\MathLib.dll" (net As IntPtr) As Integer
    ''' <summary>
    ''' x and y are both ByRef Double buffers, so the caller passes the first element of an input
    ''' array and of an output array sized to the network's input and output widths.
    ''' </summary>
    Public Declare Function api_RunWork Lib ".\Calculator\MathLib.dll" (net As IntPtr, ByRef x As Double, ByRef y As Double) As Boolean
    Public Declare Sub api_NetWorkSetVar Lib ".\Calculator\MathLib.dll" (net As IntPtr, ByRef var As Double)
    Public Declare Sub api_NetActionSetVar Lib ".\Calculator\MathLib.dll" (net As IntPtr, ByRef var As Double)
    Public Declare Sub api_NetWorkGetVar Lib ".\Calculator\MathLib.dll" (net As IntPtr, ByRef var As Double)
    Public Declare Sub api_NetActionGetVar Lib ".\Calculator\MathLib.dll" (net As IntPtr, ByRef var As Double)
    ''' <summary>
    ''' This is the native initialisation of a network from its input and output layers; it is
    ''' separate from the managed NetWorkInit below, which only checks the VB-side layer objects.
    ''' </summary>
    Public Declare Function api_NetWorkInit Lib ".\Calculator\MathLib.dll" (net As IntPtr, input As IntPtr, output As IntPtr) As Integer

    Public Declare Function api_CreateSolver Lib ".\Calculator\MathLib.dll" (type As Integer) As IntPtr
    Public Declare Function api_CreateNetDenseSolver Lib ".\Calculator\MathLib.dll" (type As Integer) As IntPtr
    ''' <summary>
    ''' All six solver settings cross the boundary as Double, maxIter included, so an integer count
    ''' is passed as its floating-point value.
    ''' </summary>
    Public Declare Sub api_SetSolverVar Lib ".\Calculator\MathLib.dll" (solver As IntPtr, beta1 As Double, beta2 As Double, beta3 As Double, initAlpha As Double, finalAlpha As Double, maxIter As Double)

    Public Declare Function api_CreateOptimizer Lib ".\Calculator\MathLib.dll" () As IntPtr
    Public Declare Sub api_SetEvaluateByClass Lib ".\Calculator\MathLib.dll" (opt As IntPtr, s As Double)
    Public Declare Sub api_SetEvaluateBySquaredError Lib ".\Calculator\MathLib.dll" (opt As IntPtr, s As Double)
    Public Declare Sub api_SetNewWork Lib ".\Calculator\MathLib.dll" (opt As IntPtr, net As IntPtr)
    Public Declare Sub api_SetSolver Lib ".\Calculator\MathLib.dll" (opt As IntPtr, solver As IntPtr)
    Public Declare Sub api_SetCostFun Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ty As Integer)
    Public Declare Sub api_SetTryNum Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ty As Integer)
    Public Declare Sub api_SetPreprocessType Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ty As Integer)
    Public Declare Sub api_SetIterCount Lib ".\Calculator\MathLib.dll" (opt As IntPtr, itersum As Double, calsum As Double, batchnum As Double)
    ''' <summary>
    ''' The two ByRef buffers hold one sample's inputs and outputs, and xsize and ysize tell the
    ''' native side how many Doubles to read from each address.
    ''' </summary>
    Public Declare Sub api_AddTrainData Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ByRef x As Double, ByRef y As Double, xsize As Integer, ysize As Integer)
    Public Declare Sub api_AddTestData Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ByRef x As Double, ByRef y As Double, xsize As Integer, ysize As Integer)
    ''' <summary>
    ''' Unlike the Add variants, this passes several samples at once, with size as the sample count,
    ''' so each buffer holds several rows laid end to end.
    ''' </summary>
    Public Declare Sub api_SetTrainData Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ByRef x As Double, ByRef y As Double, size As Integer, xsize As Integer, ysize As Integer)
    Public Declare Sub api_SetTestData Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ByRef x As Double, ByRef y As Double, size As Integer, xsize As Integer, ysize As Integer)
    Public Declare Function api_SolveInit Lib ".\Calculator\MathLib.dll" (opt As IntPtr) As Integer
    Public Declare Sub api_Solve Lib ".\Calculator\MathLib.dll" (opt As IntPtr)
    Public Declare Sub api_ClearData Lib ".\Calculator\MathLib.dll" (opt As IntPtr, istraindata As Boolean)
    Public Declare Sub api_Stop Lib ".\Calculator\MathLib.dll" (opt As IntPtr)
    Public Declare Function api_IsRun Lib ".\Calculator\MathLib.dll" (opt As IntPtr) As Boolean
    Public Declare Function api_GetOptVarSize Lib ".\Calculator\MathLib.dll" (opt As IntPtr) As Integer
    Public Declare Sub api_GetOptRes Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ByRef res As Double)
    Public Declare Sub api_setRegForVar Lib ".\Calculator\MathLib.dll" (opt As IntPtr, var As IntPtr, r As Double, fun As Integer)
    Public Declare Sub api_setRegForAllVar Lib ".\Calculator\MathLib.dll" (opt As IntPtr, r As Double, fun As Integer)
    Public Declare Sub api_SetData Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ByRef x As Double, ByRef y As Double, trainratio As Double, size As Integer, xsize As Integer, ysize As Integer)
    ''' <summary>
    ''' Here the first argument is the address of an IntPtr rather than of a Double, so it takes the
    ''' first element of an IntPtr array.
    ''' </summary>
    Public Declare Sub api_RandomShuffle Lib ".\Calculator\MathLib.dll" (ByRef x As IntPtr, n As Integer, tp As Integer)
    Public Declare Sub api_SetLayerInputDim Lib ".\Calculator\MathLib.dll" (layer As IntPtr, rowNum As Integer, colNum As Integer)
    Public Declare Sub api_SetLayerWindowDim Lib ".\Calculator\MathLib.dll" (layer As IntPtr, rowNum As Integer, colNum As Integer)
    Public Declare Sub api_SetMoveDiff Lib ".\Calculator\MathLib.dll" (layer As IntPtr, dx As Integer, dy As Integer)
    ''' <summary>
    ''' The file name travels as a raw IntPtr, not a String, so the caller must marshal the text
    ''' itself and keep that memory alive for the whole call.
    ''' </summary>
    Public Declare Sub api_OptReadDataFromFile Lib ".\Calculator\MathLib.dll" (opt As IntPtr, file As IntPtr, samplesize As Integer, xsize As Integer, ysize As Integer, train As Boolean)
    Public Declare Sub api_OptSetOptVarValue Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ByRef v As Double, vsize As Integer)
    Public Declare Sub api_OptGetOptVarValue Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ByRef v As Double)
    Public Declare Sub api_OptSetDxCorrectByMaxStep Lib ".\Calculator\MathLib.dll" (opt As IntPtr, maxstep As Double)
    Public Declare Sub api_SetVarFlag Lib ".\Calculator\MathLib.dll" (var As IntPtr, flag As Integer)
    Public Declare Sub api_optSetLookahead Lib ".\Calculator\MathLib.dll" (opt As IntPtr, a As Double, n As Double)
    Public Declare Sub api_OptSetData Lib ".\Calculator\MathLib.dll" (opt As IntPtr, var As IntPtr, flag As Boolean, isTrain As Boolean)
    Public Declare Sub api_OptSetData2 Lib ".\Calculator\MathLib.dll" (opt As IntPtr, ByRef v As Double, m As Integer, n As Integer, flag As Boolean, isTrain As Boolean)
    Public Declare Sub api_AddVarToNetLayer Lib ".\Calculator\MathLib.dll" (layer As IntPtr, var As IntPtr)
    Public Declare Sub api_NetRandValue Lib ".\Calculator\MathLib.dll" (net As IntPtr, amp As Double)

    Public Declare Function action_Create Lib ".\Calculator\MathLib.dll" (type As Integer) As IntPtr
    ''' <summary>
    ''' The type argument is declared as Byte and so crosses as a single byte; the declaration
    ''' continues on the next line through implicit line continuation.
    ''' </summary>
    Public Declare Sub action_OptNetSet_SetDataByData2D Lib ".\Calculator\MathLib.dll" (ptr As IntPtr,
                                                                                data As IntPtr, type As Byte)
    Public Declare Sub action_OptNetSet_SetDataByArray Lib ".\Calculator\MathLib.dll" (ptr As IntPtr,
                                                              ByRef data As Double, m As Integer, n As Integer, type As Byte)
    Public Declare Sub action_OptNetSet_SetDataByRow Lib ".\Calculator\MathLib.dll" (ptr As IntPtr,
                                                                    ByRef data As Double, rowIndex As Integer, type As Byte)
    Public Declare Sub action_OptNetSet_SetDataDim Lib ".\Calculator\MathLib.dll" (ptr As IntPtr, m As Integer, n As Integer, type As Byte)
    Public Declare Sub action_OptNetSet_SetRoot Lib ".\Calculator\MathLib.dll" (ptr As IntPtr, root As IntPtr)
    Public Declare Sub action_OptNetSet_Stop Lib ".\Calculator\MathLib.dll" (ptr As IntPtr)
    Public Declare Sub action_OptNetSet_Optimize Lib ".\Calculator\MathLib.dll" (ptr As IntPtr)
    Public Declare Function action_OptNetSet_Init Lib ".\Calculator\MathLib.dll" (ptr As IntPtr) As Integer

    Public Declare Sub action_OptNetSetAction_AddOptNet Lib ".\Calculator\MathLib.dll" (ptr As IntPtr, net As IntPtr)
    Public Declare Sub action_OptNetAction_SetNetOptimizer Lib ".\Calculator\MathLib.dll" (ptr As IntPtr, opt As IntPtr)

    Public Declare Sub action_NetSetAction_AddAction Lib ".\Calculator\MathLib.dll" (ptr As IntPtr, fun As IntPtr)
    Public Declare Sub action_NetAction_SetNetWork Lib ".\Calculator\MathLib.dll" (ptr As IntPtr, net As IntPtr)
    ''' <summary>
    ''' Predict writes its result through y, so the output buffer must be sized beforehand, for
    ''' example from action_NetAction_GetOutputSize.
    ''' </summary>
    Public Declare Sub action_NetAction_Predict Lib ".\Calculator\MathLib.dll" (ptr As IntPtr, ByRef x As Double, ByRef y As Double)
    Public Declare Function action_NetAction_Check Lib ".\Calculator\MathLib.dll" (ptr As IntPtr) As Integer
    Public Declare Function action_NetAction_GetInputSize Lib ".\Calculator\MathLib.dll" (ptr As IntPtr) As Integer
    Public Declare Function action_NetAction_GetOutputSize Lib ".\Calculator\MathLib.dll" (ptr As IntPtr) As Integer

    Public Declare Function action_OptNetSet_CurrentOptimizer Lib ".\Calculator\MathLib.dll" (ptr As IntPtr) As IntPtr

    Public Declare Sub action_OptNetSet_SetPreDotValue Lib ".\Calculator\MathLib.dll" (opt As IntPtr, flag As Boolean)

    ''' <summary>
    ''' Maps a solver name to a code through a fixed dictionary, and returns SolverType_E.Nothing_E
    ''' when the name is not one of its keys.
    ''' </summary>
    Function GetSolveType(fun As String) As SolverType_E
        Dim ndic As New Dictionary(Of String, ActionType_E) From {
            {"dogleg", ActionType_E.Net_E},
            {"lm", ActionType_E.NetBoosting_E},
            {"adamw", SolverType_E.Adamw_E},
            {"ademamix", SolverType_E.Ademamix_E},
            {"lion", SolverType_E.Lion_E},
            {"adam", ActionType_E.NetBaggingVote_E},
            {"radam", ActionType_E.NetBaggingMean_E},
            {"nadam2", SolverType_E.Nadam2_E},
            {"nadam", SolverType_E.Nadam_E},
            {"adamax", ActionType_E.NetStacking_E},
            {"amsgrad", SolverType_E.Amsgrad_E},
            {"adadelta", SolverType_E.Adadelta_E},
            {"nosadam", SolverType_E.NoSadam_E},
            {"adamod", SolverType_E.Adamod_E},
            {"adabelief", SolverType_E.Adabelief_E},
            {"adabound", SolverType_E.Adabound_E},
            {"amsbound", SolverType_E.Amsbound_E}
        }
        ' Spaces are stripped and case is folded before lookup, so "Ada Belief" becomes
        ' "adabelief" and matches; tabs and other whitespace are not removed.
        Dim s As String = fun.ToLower.Replace(" ", "")
        If ndic.ContainsKey(s) Then
            ' Using ContainsKey before indexing avoids the KeyNotFoundException that ndic(s) would
            ' throw on an unknown key.
            Return ndic(s)
        Else
            Return SolverType_E.Nothing_E
        End If
    End Function

    ''' <summary>
    ''' Maps an ensemble-style name to an ActionType_E value, normalising it the same way
    ''' GetSolveType does.
    ''' </summary>
    Function GetNetSetType(f As String) As ActionType_E
        Dim ndic As New Dictionary(Of String, ActionType_E) From {
            {"boostingsum", ActionType_E.NetBoosting_E},
            {"baggingmean", ActionType_E.NetBaggingMean_E},
            {"baggingvote", ActionType_E.NetBaggingVote_E},
            {"stacking", ActionType_E.NetStacking_E}
        }
        Dim s As String = f.ToLower.Replace(" ", "")
        If ndic.ContainsKey(s) Then
            Return ndic(s)
        Else
            ' Unknown names fall back to Nothing_E, so the caller must check for that value rather
            ' than expect an exception.
            Return ActionType_E.Nothing_E
        End If
    End Function

    ''' <summary>
    ''' Sorts a layer function name into a small numbered group rather than naming the exact
    ''' function. For example "sin", "tanh" and "relu" all give 4, the seven pool variants all give
    ''' 10, and " X1 + X2 " normalises to "x1+x2" and gives 3. Although fun is ByRef, it is only
    ''' read.
    ''' </summary>
    Function NetGetFunType(ByRef fun As String) As Byte
        Dim s As String = fun.Replace(" ", "").ToLower
        ' A name may take part in more than one group table, so a name added to NetGetFunType2
        ' must also be added here with its group number, or it will fall through to 255 in this
        ' function.
        Dim dic2 As New Dictionary(Of String, Byte) From {
            {"", 0},
            {"w*x", 1},
            {"(w-x)^2", 1},
            {"x+a", 2},
            {"x-a", 2},
            {"x*a", 2},
            {"x/a", 2},
            {"x^a", 2},
            {"a-x", 2},
            {"a/x", 2},
            {"a^x", 2},
            {"swish", 2},
            {"elu", 2},
            {"isrlu", 2},
            {"(x-a)^2", 2},
            {"prelu", 2},
            {"sqnl", 2},
            {"sline", 2},
            {"x1+x2", 3},
            {"x1-x2", 3},
            {"x1*x2", 3},
            {"x1/x2", 3},
            {"x1^x2", 3},
            {"max(x1,x2)", 3},
            {"min(x1,x2)", 3},
            {"sin", 4},
            {"cos", 4},
            {"tan", 4},
            {"sinh", 4},
            {"cosh", 4},
            {"tanh", 4},
            {"asin", 4},
            {"acos", 4},
            {"atan", 4},
            {"log", 4},
            {"sqrt", 4},
            {"exp", 4},
            {"sign", 4},
            {"stepfun", 4},
            {"logsign", 4},
            {"expsign", 4},
            {"abs", 4},
            {"gauss", 4},
            {"sigmod", 4},
            {"mish", 4},
            {"xtanhexp", 4},
            {"softsign", 4},
            {"softplus", 4},
            {"relu", 4},
            {"selu", 4},
            {"gelu", 4},
            {"lline", 4},
            {"lisht", 4},
            {"sqrtnorm", 4},
            {"squarednorm", 4},
            {"linenorm", 4},
            {"erf", 4},
            {"zscorenorm", 4},
            {"softmax", 4},
            {"copy", 4},
            {"unitstep", 4},
            {"-x", 4},
            {"antisym", 4},
            {"max", 5},
            {"sum", 5},
            {"copyvar", 6},
            {"getpart", 7},
            {"setpart", 8},
            {"convolution", 9},
            {"poolmax", 10},
            {"poolmean", 10},
            {"poolmin", 10},
            {"poolnorm2", 10},
            {"poolmedian", 10},
            {"poolvar", 10},
            {"poolstochastic", 10},
            {"assembly", 11},
            {"zoom", 12},
            {"sqnl2", 13},
            {"mpelu", 13},
            {"xcos", 13},
            {"xsin", 13},
            {"xcos2", 13},
            {"xsin2", 13},
            {"xsin3", 13},
            {"xsin4", 13},
            {"weibull", 13},
            {"a*x+b", 13},
            {"signmap", 14},
            {"vecmask", 15},
            {"layernorm", 16},
            {"maxoutmul", 17},
            {"rotation3d", 18},
            {"poly3", 20},
            {"rbf1", 21},
            {"rbf2", 21},
            {"rbf3", 21},
            {"mixproduct2(x1,x2)", 22},
            {"append(x1,x2)", 23}
        }
        If dic2.ContainsKey(s) Then
            Return dic2(s)
        Else
            ' 255 is the not-found marker, outside every group number that the table uses.
            Return 255
        End If
    End Function

    ''' <summary>
    ''' Gives the exact function code for a name, in contrast with the group code from
    ''' NetGetFunType. Some entries use LayerFunType_E members and the rest use raw integers, for
    ''' example "sin" gives 61 and "x/a" gives LayerFunType_E.x_div_a_E.
    ''' </summary>
    Function NetGetFunType2(ByRef fun As String) As LayerFunType_E
        Dim s As String = fun.Replace(" ", "").ToLower
        ' The dictionary holds Integer values, so enum members are widened on the way in and each
        ' result is converted back to LayerFunType_E on return. The literals must therefore stay
        ' equal to the values the native library expects, because nothing here checks them against
        ' the enum.
        Dim dic2 As New Dictionary(Of String, Integer) From {
            {"w*x", LayerFunType_E.W_dot_x_E},
            {"(w-x)^2", LayerFunType_E.W_sub_x_squared_E},
            {"quadratic", LayerFunType_E.Quadratic_E},
            {"x+a", 11},
            {"x-a", 12},
            {"(x-a)^2", LayerFunType_E.x_sub_a_squared_E},
            {"a-x", LayerFunType_E.a_sub_x_E},
            {"x*a", LayerFunType_E.x_mul_a_E},
            {"x/a", LayerFunType_E.x_div_a_E},
            {"a/x", 17},
            {"x^a", 18},
            {"a^x", 19},
            {"swish", 20},
            {"elu", 21},
            {"isrlu", 22},
            {"prelu", 23},
            {"x1+x2", 41},
            {"x1-x2", 42},
            {"x1*x2", 43},
            {"x1/x2", 44},
            {"x1^x2", 45},
            {"max(x1,x2)", 46},
            {"min(x1,x2)", 47},
            {"append(x1,x2)", 48},
            {"mixproduct2(x1,x2)", 49},
            {"sin", 61},
            {"cos", 62},
            {"tan", 63},
            {"sinh", 64},
            {"cosh", 65},
            {"tanh", 66},
            {"asin", 67},
            {"acos", 68},
            {"atan", 69},
            {"log", 70},
            {"exp", 71},
            {"sqrt", 72},
            {"abs", 73},
            {"sign", 74},
            {"sqrtnorm", 75},
            {"squarednorm", 76},
            {"sigmod", 77},
            {"relu", 78},
            {"softsign", 79},
            {"softplus", 80},
            {"softmax", 81},
            {"gauss", 82},
            {"copy", 83},
            {"unitstep", 84},
            {"-x", 85},
            {"selu", 86},
            {"gelu", 87},
            {"zscorenorm", 88},
            {"linenorm", 89},
            {"erf", 90},
            {"mish", 91},
            {"xtanhexp", 101},
            {"sqnl", 92},
            {"sqnl2", 100},
            {"sline", 93},
            {"lline", 94},
            {"signmap", 95},
            {"vecmask", 96},
            {"layernorm", 97},
            {"lisht", 98},
            {"antisym", 99},
            {"mpelu", 140},
            {"xsin", 141},
            {"xcos", 142},
            {"xsin2", 145},
            {"xcos2", 146},
            {"xsin3", 147},
            {"xsin4", 148},
            {"weibull", 143},
            {"a*x+b", 144},
            {"poly3", 150},
            {"max", 160},
            {"sum", 161},
            {"copyvar", 180},
            {"zoom", 198},
            {"assembly", 199},
            {"setpart", 200},
            {"getpart", 201},
            {"convolution", 202},
            {"poolmax", 203},
            {"poolmean", 204},
            {"poolmin", 205},
            {"poolnorm2", 206},
            {"poolstochastic", 207},
            {"poolmedian", 208},
            {"poolvar", 209},
            {"rbf1", 220},
            {"rbf2", 221},
            {"rbf3", 222},
            {"maxoutmul", 230},
            {"rotation3d", 181},
            {"logsign", 102},
            {"expsign", 103},
            {"stepfun", 104},
            {"", 255}
        }
        If dic2.ContainsKey(s) Then
            Return dic2(s)
        Else
            ' Unknown names return LayerFunType_E.Nothing_E, while the empty string has its own
            ' entry in the table.
            Return LayerFunType_E.Nothing_E
        End If
    End Function

    ''' <summary>
    ''' Turns a cost function name into the integer that is passed to the native optimizer, for
    ''' example "Cross Error 2" gives 2.
    ''' </summary>
    Function NetGetCostFun(s As String) As Integer
        Dim dic As New Dictionary(Of String, Integer) From {
           {"squarederror", 0},
            {"crosserror", 1},
            {"crosserror2", 2},
            {"hingeerror", 3},
            {"cosineerror", 4},
            {"abserror", 5}
        }
        Dim f As String = s.Replace(" ", "").ToLower
        If dic.ContainsKey(f) Then
            Return dic(f)
        Else
            ' An unknown name returns 0, the same code as "squarederror", so a misspelt cost name
            ' silently selects squared error instead of failing.
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Checks the layer graph backward from output and stops at the first problem, returning a
    ''' message that names the layer. It returns "" only when every layer it visits passes the check
    ''' for its function type. The input argument is not read by the walk.
    ''' </summary>
    Function NetWorkInit(ByRef input As NetLayer_c, ByRef output As NetLayer_c) As String
        ' dicRemain is the work list of layers still to check and dicOk is the set already taken
        ' from it, both keyed by the native handle, so each layer is checked once even when it is
        ' reached by more than one path.
        Dim dicOk As New Dictionary(Of IntPtr, NetLayer_c)
        Dim dicRemain As New Dictionary(Of IntPtr, NetLayer_c)
        dicRemain.Add(output.ptr, output)
        While Not dicRemain.Count = 0
            ' First returns whatever entry the Dictionary enumerates first, so the visiting order
            ' is arbitrary; when the graph has several faults, a different one may be reported
            ' depending on that order.
            Dim tl As NetLayer_c = dicRemain.First.Value
            dicRemain.Remove(tl.ptr)
            ' The layer is marked as seen before its checks run, so a layer that refers back to
            ' itself is not queued again.
            dicOk.Add(tl.ptr, tl)
            ' The walk moves past a layer only in the cases that add input1 or input2 to
            ' dicRemain; the other cases check just the current layer. A new case that should
            ' reach the layers before it must enqueue its inputs in the same way.
            Select Case tl.funType
                ' For W_dot_x the weight matrix must have one row per node of this layer and one
                ' column per node of input1; for example, with 10 nodes and a 784-node input, var
                ' must be 10 by 784.
                Case LayerFunType_E.W_dot_x_E
                    If tl.var Is Nothing Then
                        Return "层" & tl.name & "未设置变量"
                    Else
                        If tl.input1 Is Nothing Then
                            Return "层" & tl.name & "未设置输入层"
                        Else
                            If Not tl.n = tl.var.m Then
                                Return "层" & tl.name & "与其设置的变量维度不匹配"
                            Else
                                If Not tl.input1.n = tl.var.n Then
                                    Return "层" & tl.name & "的变量与输入层维度不匹配"
                                Else
                                    If Not dicOk.ContainsKey(tl.input1.ptr) Then
                                        dicRemain.Add(tl.input1.ptr, tl.input1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' For W_sub_x_squared the variable's column count must match both the input width
                ' and this layer's width, so all three sizes are equal.
                Case LayerFunType_E.W_sub_x_squared_E
                    If tl.var Is Nothing Then
                        Return "层" & tl.name & "未设置变量"
                    Else
                        If tl.input1 Is Nothing Then
                            Return "层" & tl.name & "未设置输入层"
                        Else
                            If Not tl.var.n = tl.input1.n Then
                                Return "层" & tl.name & "的变量与输入层维度不匹配"
                            Else
                                If Not tl.var.n = tl.n Then
                                    Return "层" & tl.name & "与其设置的变量维度不匹配"
                                Else
                                    If Not dicOk.ContainsKey(tl.input1.ptr) Then
                                        dicRemain.Add(tl.input1.ptr, tl.input1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Quadratic needs two inputs of the same width as this layer, and both are queued
                ' so that the walk continues down both branches.
                Case LayerFunType_E.Quadratic_E
                    If tl.input1 Is Nothing Then
                        Return "层" & tl.name & "未设置第1输入层"
                    Else
                        If tl.input2 Is Nothing Then
                            Return "层" & tl.name & "未设置第2输入层"
                        Else
                            If Not tl.input1.n = tl.n Then
                                Return "层" & tl.name & "与其第1输入层维度不匹配"
                            Else
                                If Not tl.input1.n = tl.input2.n Then
                                    Return "层" & tl.name & "的第1,2输入层维度不匹配"
                                Else
                                    If Not dicOk.ContainsKey(tl.input1.ptr) Then
                                        dicRemain.Add(tl.input1.ptr, tl.input1)
                                    End If
                                    If Not dicOk.ContainsKey(tl.input2.ptr) Then
                                        dicRemain.Add(tl.input2.ptr, tl.input2)
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' The numeric cases compare the raw value of funType. Here the layer keeps its
                ' input's width: one input, with n equal to input1.n.
                Case 4
                    If tl.input1 Is Nothing Then
                        Return "层" & tl.name & "未设置输入层"
                    Else
                        If Not tl.input1.n = tl.n Then
                            Return "层" & tl.name & "与其输入层维度不匹配"
                        Else
                            If Not dicOk.ContainsKey(tl.input1.ptr) Then
                                dicRemain.Add(tl.input1.ptr, tl.input1)
                            End If
                        End If
                    End If
                ' This case reduces its input to one node, so only the output size is checked, and
                ' input1 may have any width.
                Case 5
                    If tl.input1 Is Nothing Then
                        Return "层" & tl.name & "未设置输入层"
                    Else
                        If Not tl.n = 1 Then
                            Return "层" & tl.name & "节点大小必须为1"
                        Else
                            If Not dicOk.ContainsKey(tl.input1.ptr) Then
                                dicRemain.Add(tl.input1.ptr, tl.input1)
                            End If
                        End If
                    End If
                ' This case needs only a variable; it has no input to check or queue.
                Case 6
                    If tl.var Is Nothing Then
                        Return "层" & tl.name & "未设置变量"
                    End If
                ' The range check n + startIndex <= input1.n + 1 allows a window that ends exactly
                ' at the last input node. With 10 input nodes and n = 3, startIndex 8 passes
                ' because 11 <= 11, while startIndex 9 fails because 12 > 11.
                Case 7
                    If tl.input1 Is Nothing Then
                        Return "层" & tl.name & "未设置输入层"
                    Else
                        If tl.n + tl.startIndex > tl.input1.n + 1 Then
                            Return "层" & tl.name & "的位置索引范围有误"
                        End If
                    End If
                ' The same range rule as case 7 applies here: with 10 input nodes, a 3-node part
                ' may start at index 8 at most.
                Case 8
                    If tl.input1 Is Nothing Then
                        Return "层" & tl.name & "未设置输入层"
                    Else
                        If tl.n + tl.startIndex > tl.input1.n + 1 Then
                            Return "层" & tl.name & "的位置索引范围有误"
                        End If
                    End If
                ' Besides checking, this case fills in the layer's window size from the shape of
                ' W, so calling NetWorkInit changes windowRow and windowCol on the layer.
                Case 9
                    If tl.input1 Is Nothing Then
                        Return "层" & tl.name & "未设置输入层"
                    Else
                        If tl.var Is Nothing Then
                            Return "层" & tl.name & "未设置共享权重变量W"
                        Else
                            If tl.var2 Is Nothing Then
                                Return "层" & tl.name & "未设置共享偏置变量b"
                            Else
                                ' The shared bias must have a single column.
                                If Not tl.var2.n = 1 Then
                                    Return "层" & tl.name & "的共享偏置变量节点数不为1"
                                Else
                                    tl.windowRow = tl.var.m
                                    tl.windowCol = tl.var.n
                                    Dim th As Integer = tl.inputRow
                                    Dim tw As Integer = tl.inputCol
                                    ' inputRow = 0 is taken to mean that the 2D input shape was
                                    ' never set.
                                    If th = 0 Then
                                        Return "层" & tl.name & "未给输入层设置维度"
                                    Else
                                        ' The declared 2D shape must cover the input exactly; for
                                        ' example 28 rows by 28 columns requires input1.n = 784.
                                        If Not tw * th = tl.input1.n Then
                                            Return "层" & tl.name & "设置的维度尺寸大小与其输入层节点数不一致"
                                        Else
                                            ' The window taken from W must fit inside the input
                                            ' grid in both directions; for example a 5 by 5 W
                                            ' passes on a 28 by 28 input, and a 30-row W fails.
                                            If th < tl.windowRow Or tl.windowRow < 1 Then
                                                Return "层" & tl.name & "滑动窗口维度无效"
                                            Else
                                                If tw < tl.windowCol Or tl.windowCol < 1 Then
                                                    Return "层" & tl.name & "滑动窗口维度无效"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Here the window size is not taken from a variable, so it must already be set on
                ' the layer. The chain of checks then requires that the window fits, that it
                ' divides the input exactly and that this layer has one node per window.
                Case 10
                    If tl.input1 Is Nothing Then
                        Return "层" & tl.name & "未设置输入层"
                    Else
                        If tl.inputRow = 0 Then
                            Return "层" & tl.name & "未给输入层设置维度"
                        Else
                            If tl.windowRow = 0 Then
                                Return "层" & tl.name & "未设置滑窗维度"
                            Else
                                ' Or does not short-circuit, so both the row and the column
                                ' comparisons are always evaluated.
                                If tl.windowRow > tl.inputRow Or tl.windowCol > tl.inputCol Then
                                    Return "层" & tl.name & "设置的滑窗维度超过了输入层维度的范围"
                                Else
                                    ' Each input dimension must be an exact multiple of the
                                    ' window's: 28 by 28 with a 2 by 2 window passes, and a 3 by 3
                                    ' window fails because 28 Mod 3 = 1.
                                    If Not tl.inputRow Mod tl.windowRow = 0 Or Not tl.inputCol Mod tl.windowCol = 0 Then
                                        Return "层" & tl.name & "设置的输入层维度的行列必须为对应滑窗维度行列的整数倍"
                                    Else
                                        ' With a 28 by 28 input and a 2 by 2 window there are 14 *
                                        ' 14 = 196 windows, so n must be 196.
                                        If Not (tl.inputRow \ tl.windowRow) * (tl.inputCol \ tl.windowCol) = tl.n Then
                                            Return "层" & tl.name & "设置的滑窗维度与输入层维度、当前层节点数不统一"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Both var and var2 must have the input's width, while this layer's own n is not
                ' compared here.
                Case LayerFunType_E.x_sub_a_squared_E
                    If tl.var Is Nothing Then
                        Return "层" & tl.name & "未设置变量"
                    Else
                        If tl.input1 Is Nothing Then
                            Return "层" & tl.name & "未设置输入层"
                        Else
                            If Not tl.var.n = tl.input1.n Then
                                Return "层" & tl.name & "的变量与输入层维度不匹配"
                            Else
                                If tl.var2 Is Nothing Then
                                    Return "层" & tl.name & "未设置第2变量"
                                Else
                                    ' The empty Then branch is the passing path; only a mismatch
                                    ' returns an error.
                                    If tl.var2.n = tl.input1.n Then
                                    Else
                                        Return "层" & tl.name & "第2变量与输入层维度不匹配"
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' This case accepts only a single input and no variables: var, var2 and input2
                ' must all be unset, and input1 must have exactly one node.
                Case LayerFunType_E.a_sub_x_E
                    If tl.var Is Nothing And tl.var2 Is Nothing And tl.input2 Is Nothing Then
                        If tl.input1 Is Nothing Then
                            Return "层" & tl.name & "未设置输入层"
                        Else
                            If Not tl.input1.n = 1 Then
                                Return "层" & tl.name & "输入层节点数不为1"
                            End If
                        End If
                    Else
                        Return "层" & tl.name & "参数设置有误"
                    End If
                ' This case also rejects any variable or second input, but it sets no limit on the
                ' input's width.
                Case LayerFunType_E.x_mul_a_E
                    If tl.input1 Is Nothing Then
                        Return "层" & tl.name & "未设置输入层"
                    Else
                        If tl.var Is Nothing And tl.var2 Is Nothing And tl.input2 Is Nothing Then

                        Else
                            Return "层" & tl.name & "参数设置有误"
                        End If
                    End If
                ' This case allows var but not var2 or input2. The width must match input1, and
                ' var must be a single-row vector of exactly two elements.
                Case LayerFunType_E.x_div_a_E
                    If tl.input1 Is Nothing Then
                        Return "层" & tl.name & "未设置输入层"
                    Else
                        If Not tl.var2 Is Nothing Or Not tl.input2 Is Nothing Then
                            Return "层" & tl.name & "参数设置有误"
                        Else
                            If Not tl.input1.n = tl.n Then
                                Return "层" & tl.name & "与其第1输入层维度不匹配"
                            Else
                                ' AndAlso stops at the null test, so var.m and var.n are read only
                                ' when var is set; the empty Then branch is the passing path.
                                If tl.var IsNot Nothing AndAlso tl.var.m = 1 AndAlso tl.var.n = 2 Then
                                Else
                                    Return "层" & tl.name & "变量必须为2个元素的向量"
                                End If
                            End If
                        End If
                    End If
            End Select
        End While
        ' The empty string means that the walk ran out of layers without finding a problem.
        Return ""
    End Function

    ''' <summary>
    ''' Maps a regularisation name to the code passed to the native calls: "L1" gives 1 and "l 2"
    ''' gives 2; any other name gives 255.
    ''' </summary>
    Function NetGetRegFun(ByRef f As String) As Integer
        Dim dic As New Dictionary(Of String, Integer) From {
           {"l1", 1},
            {"l2", 2}
        }
        Dim s As String = f.Replace(" ", "").ToLower
        If dic.ContainsKey(s) Then
            Return dic(s)
        Else
            Return 255
        End If
    End Function

    ''' <summary>
    ''' Reads a label file into a ClassData2d with one row per item and labelNum columns, each byte
    ''' multiplied by 1/div. It returns Nothing when the file is too short for its header or for the
    ''' item count stated in it.
    ''' </summary>
    Function NetReadMnistLabel(f As String, div As Double, Optional labelNum As Integer = 1) As ClassData2d
        Dim fs As New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        ' The 8 bytes are the two header integers; at least one record of labelNum bytes must
        ' follow them.
        If fs.Length < 8 + labelNum Then
            fs.Close()
            Return Nothing
        End If
        ' The first header integer is read only to move past it, and its value is not checked.
        ReadInteger(fs)
        Dim n As Integer = rReadInteger(fs)
        ' The size test is done in Double so that labelNum * n cannot overflow Integer; for
        ' example 60000 single-byte labels need at least 60008 bytes.
        If n < 1 Or fs.Length < 8.0 + labelNum * CDbl(n) Then
            fs.Close()
            Return Nothing
        End If
        Dim maxIndex As Integer = labelNum - 1
        ' VB arrays are declared by upper bound, so labelNum - 1 gives exactly labelNum elements
        ' in each buffer.
        Dim buf(maxIndex) As Byte
        Dim buf2(maxIndex) As Double
        Dim res As New ClassData2d(n, labelNum)
        ' The reciprocal is computed once and multiplied in for every byte; with div = 1 the raw
        ' byte values are kept, and with div = 255 a byte of 255 becomes 1.0.
        Dim r As Double = 1 / div
        For i = 1 To n
            fs.Read(buf, 0, labelNum)
            For j = 0 To maxIndex
                buf2(j) = buf(j) * r
            Next
            ' Passing buf2(0) hands over the start of the row buffer, and the same buffer is
            ' reused for each row, so the row is filled completely just before each call.
            api_Data2D_SetRowValue(res.ptr, i - 1, buf2(0))
        Next
        fs.Close()
        Return res
    End Function

    ''' <summary>
    ''' Reads an image file with a 16-byte header of four integers (an unchecked first value, then
    ''' count, rows and columns). Each image becomes one ClassData2d row of rows times columns
    ''' pixels, scaled by 1/div.
    ''' </summary>
    Function NetReadMnistImage(f As String, div As Double) As ClassData2d
        Dim fs As New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        ' 17 bytes means the full 16-byte header plus at least one pixel byte.
        If fs.Length < 17 Then
            fs.Close()
            Return Nothing
        End If
        ReadInteger(fs)
        Dim n As Integer = rReadInteger(fs)
        Dim h As Integer = rReadInteger(fs)
        Dim w As Integer = rReadInteger(fs)
        ' Each image is stored flattened row by row, so m is its pixel count; 28 by 28 images give
        ' m = 784.
        Dim m As Integer = h * w
        Dim r As Double = 1 / div
        ' The whole stated payload must be present; 60000 images of 784 pixels need 16 +
        ' 47,040,000 bytes, computed in Double to avoid Integer overflow.
        If n < 1 Or h < 1 Or w < 1 Or fs.Length < 16.0 + m * CDbl(n) Then
            fs.Close()
            Return Nothing
        End If
        Dim maxIndex As Integer = m - 1
        Dim buf(maxIndex) As Byte
        Dim res As New ClassData2d(n, m)
        Dim buf2(maxIndex) As Double
        ' Each pass reads one image of m bytes, scales it into buf2 and writes it as row i - 1 of
        ' the zero-based result.
        For i = 1 To n
            fs.Read(buf, 0, m)
            For j = 0 To maxIndex
                buf2(j) = buf(j) * r
            Next
            api_Data2D_SetRowValue(res.ptr, i - 1, buf2(0))
        Next
        fs.Close()
        Return res
    End Function

End Module

' Gathers what a calculator plugin needs to reach its native math library and the outside world:
' byte-valued enums whose numbers go straight into MathLib.dll, Declare statements for that
' library and three shell32 calls, and standalone helper routines. Arrays reach native code by
' passing their first element ByRef, so the library sees the whole contiguous row-major buffer and
' is told its size separately. Native objects come back as IntPtr handles that later calls take as
' their first argument. The helpers copy arrays, filter, count code lines, read and write raw
' binary matrices, send TCP and HTTP requests, host a browser form, split arguments and copy
' files.
Option Explicit On
Imports TalteVio
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Linq.Expressions
Imports System.Threading
Imports System.Text
Imports System.Text.RegularExpressions

Public Module ModuleFun2
    ''' <summary>
    ''' One process-wide dictionary of ClassHPPlural objects keyed by string. It starts empty and
    ''' this module never writes to it. A plain Dictionary is not synchronized, so concurrent
    ''' writers must coordinate among themselves.
    ''' </summary>
    Public GlobalPluralData As New Dictionary(Of String, ClassHPPlural)
    ''' <summary>
    ''' Maps a lowercase function name to its APIFunType_E code and its argument count. The 23 keys
    ''' are lowercase and the default comparer is case-sensitive, so a lookup of "Sin" misses unless
    ''' the caller lowercases first. Both "log" and "ln" map to Log_E. "pow" is the only entry that
    ''' takes 2 arguments; every other entry takes 1.
    ''' </summary>
    Public GlobalMapAPIFun As New Dictionary(Of String, KeyValuePair(Of APIFunType_E, Integer)) From {
        {"abs", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Abs_E, 1)},
        {"sqrt", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Sqrt_E, 1)},
        {"log", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Log_E, 1)},
        {"ln", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Log_E, 1)},
        {"exp", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Exp_E, 1)},
        {"pow", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Pow_E, 2)},
        {"sin", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Sin_E, 1)},
        {"cos", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Cos_E, 1)},
        {"tan", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Tan_E, 1)},
        {"cot", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Cot_E, 1)},
        {"asin", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.ASin_E, 1)},
        {"acos", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.ACos_E, 1)},
        {"atan", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.ATan_E, 1)},
        {"acot", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.ACot_E, 1)},
        {"sinh", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Sinh_E, 1)},
        {"cosh", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Cosh_E, 1)},
        {"tanh", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Tanh_E, 1)},
        {"coth", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Coth_E, 1)},
        {"asinh", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.ASinh_E, 1)},
        {"acosh", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.ACosh_E, 1)},
        {"atanh", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.ATanh_E, 1)},
        {"acoth", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.ACoth_E, 1)},
        {"sign", New KeyValuePair(Of APIFunType_E, Integer)(APIFunType_E.Sign_E, 1)}}
    Public Const ConstEps1E14 As Double = 0.00000000000001
    Public Const ConstEps1E16 As Double = 0.0000000000000001
    ''' <summary>
    ''' Filter kinds handed to fir_setType as a Byte, so these numbers must match what the native
    ''' library expects. Nothing_E is 255, outside the 0–4 range of the real kinds.
    ''' </summary>
    Public Enum FirFilterType_E As Byte
        LowPass_E = 0
        HighPass_E = 1
        BandPass_E = 2
        BandStop_E = 3
        Custom_E = 4

        Nothing_E = 255
    End Enum
    'https://ww2.mathworks.cn/help/dsp/ref/windowfunction.html
    Public Enum FirWindowFunType_E As Byte
        BartlettHann_E = 0
        Blackman_E = 1 '布莱克曼窗
        BlackmanHarris_E = 2 '布莱克曼-哈里斯窗
        BlackmanNuttall_E = 3
        ConfinedGaussian_E = 4
        CosineSum_E = 5
        DolphChebyshev_E = 6
        Flattop_E = 7
        Gaussian_E = 8
        GPA_E = 9 '伽巴窗,为了计算任意矩形谐振腔的本征模归一化电场 RMS 最大加速场，提出了伽巴窗
        Hamming_E = 10 '海明窗
        Hanning_E = 11 '汉宁窗
        HannPoisson_E = 12
        Kaiser_E = 13 'kaiser窗是由J.F. Kaiser于1974年提出的一种广义余弦窗函数，能有效逼近最优窗函数
        Lanczos_E = 14
        Nuttall_E = 15
        Parzen_E = 16
        PlanckTaper_E = 17
        PowerSine_E = 18
        Rectangular_E = 19
        Sine_E = 20
        Triangular_E = 21
        Tukey_E = 22
        Ultraspherical_E = 23
        Welch_E = 24

        Nothing_E = 255
    End Enum
    ''' <summary>
    ''' Passed to fir_solveByIIR. Only the first two members carry explicit values; ChebyshevI_E and
    ''' ChebyshevII_E take 2 and 3 by counting on, so inserting a member before them renumbers them.
    ''' </summary>
    Public Enum IIRType_E As Byte
        Bessel_E = 0 '(besself) 贝塞尔滤波器――对自变量作线性变换，可使贝塞尔滤波器的频率特性达到预定要求
        Butterworth_E = 1 '(butter) 巴特沃思滤波器是一个典型的最大平坦幅度的滤波器
        ChebyshevI_E '(cheby1) 切比雪夫I型(等波纹)滤波器
        ChebyshevII_E '(cheby2) 在阻带内具有波纹，通带中头单调
    End Enum
    ''' <summary>
    ''' Loss kinds given to api_initLossFun, whose returned handle is used by api_setLossParam and
    ''' api_calcLossFun. Values are grouped as 0–2, 10–19, 60–64 and 100, with unused gaps between
    ''' the groups. A new member needs an explicit number that the library knows.
    ''' </summary>
    Public Enum LossFunType_E As Byte
        L1_E = 0
        L2_E = 1
        La_E = 2

        GemanMcClure_E = 10
        Huber_E = 11
        PseudoHuber_E = 12

        Andrews_E = 13
        Bisquare_E = 14
        Cauchy_E = 15
        Fair_E = 16
        Logistic_E = 17
        Talwar_E = 18
        Welsch_E = 19

        Cross1_E = 60
        Cross2_E = 61
        Cos1_E = 62
        Cos2_E = 63
        Hinge_E = 64

        Class_E = 100
    End Enum
    ''' <summary>
    ''' Numbered explicitly. The first group runs from 0 to 47 without gaps, and the coordinate
    ''' conversions are set apart at 200 to 212, so a new member in the first group must take 48 or
    ''' a number the library expects.
    ''' </summary>
    Public Enum SLAMFunType_E As Byte
        SLAM_AntiSymMatrix_E = 0
        SLAM_EssentialMatrixToRt_E = 1
        SLAM_EulerToQ_E = 2
        SLAM_EulerToR_E = 3
        SLAM_EulerToV_E = 4
        SLAM_FundamentalMatrix_E = 5
        SLAM_GetCenter_E = 6
        SLAM_HMatrixByPoint_E = 7
        SLAM_InterpolationR_E = 8
        SLAM_InterpolationT_E = 9
        SLAM_IsRotationMatrix_E = 10
        SLAM_Plot_E = 11
        SLAM_PoseTransform_E = 12
        SLAM_QToEuler_E = 13
        SLAM_QToR_E = 14
        SLAM_QToV_E = 15
        SLAM_RandMatrix_E = 16
        SLAM_Reprojection_E = 17
        SLAM_RigidTransformation_E = 18
        SLAM_RToEuler_E = 19
        SLAM_RToQ_E = 20
        SLAM_RToV_E = 21
        SLAM_SE3_E = 22
        SLAM_SE3_Adj_E = 23
        SLAM_SE3_AntiSym_E = 24
        SLAM_SE3_AntiSym2_E = 25
        SLAM_SE3_GetR_E = 26
        SLAM_SE3_GetT_E = 27
        SLAM_SE3_invJl_E = 28
        SLAM_SE3_invJr_E = 29
        SLAM_SE3_Jl_E = 30
        SLAM_SE3_Jr_E = 31
        SLAM_SE3_PAntiSym_E = 32
        SLAM_SE3_PAntiSym2_E = 33
        SLAM_SE3_Ql_E = 34
        SLAM_SE3_Qr_E = 35
        SLAM_SE3_TtoV_E = 36
        SLAM_SE3_VtoT_E = 37
        SLAM_SO3_invJl_E = 38
        SLAM_SO3_invJr_E = 39
        SLAM_SO3_Jl_E = 40
        SLAM_SO3_Jr_E = 41
        SLAM_VToEuler_E = 42
        SLAM_VToQ_E = 43
        SLAM_VToR_E = 44

        SLAM_PC2DTo2D_Create_E = 45
        SLAM_PC2DTo2D_SetT_E = 46
        SLAM_PC2DTo2D_GetError2_E = 47

        CoorLLAtoECEF_E = 200
        CoorECEFtoLLA_E = 201
        CoorLLAtoENU_E = 202
        CoorENUtoLLA_E = 203
        CoorENUtoECEF_E = 204
        CoorECEFtoENU_E = 205
        CoorDistForLLA_E = 206

        CoorWGS84ToGCJ02_E = 207
        CoorGCJ02ToWGS84_E = 208
        CoorBD09ToWGS84_E = 209
        CoorBD09ToGCJ02_E = 210
        CoorWGS84ToBD09_E = 211
        CoorGCJ02ToBD09_E = 212
    End Enum
    Public Enum StockType_E As Byte
        ShangHaiStock_E = 0
        ShenZhenStock_E = 1
    End Enum
    Public Enum StockVar_E As Byte
        ClosePrice_E = 0
        Code_E = 1
        MaxPrice_E = 2
        MinPrice_E = 3
        OpenPrice_E = 4
        StockType_E = 5
        SumMarketValue_E = 6
        Time_E = 7
        TradableMarketValue_E = 8
        TransMoney_E = 9
        TransNum_E = 10
        TurnoerRate_E = 11
        Name_E = 12
    End Enum
    Public Enum ApplicationType_E As Byte
        WindowNorm_E = 0
        WindowMaximize_E = 1
        WindowMinimization_E = 2
        Hide_E = 3
        Show_E = 4
        TopMost = 5
        Path_E = 6
        Restart_E = 7
        Exit_E = 8
    End Enum
    ''' <summary>
    ''' Language filter for the code-line counter. CountCodeLineByDirectory matches file extensions
    ''' by these values, and any value it has no case for, such as Max_E (6), counts every file.
    ''' </summary>
    Public Enum CodeType_E As Byte
        C_E = 0
        VB_E
        CShape_E
        Python_E
        Matlab_E
        Java_E
        Max_E
    End Enum
    ''' <summary>
    ''' Function codes passed as one Byte to apiFun_calcFun, apiFun_calcFun2, apiFun_randFun,
    ''' matrixFun, matrixFunByPlural and math_PluralSetExpressFun. Only Abs_E, RandNorm_E and
    ''' Nothing_E have explicit values, and the rest count up from the previous member. Abs_E
    ''' through AiryAi_E take 0 to 9, so Sin_E is 10. Inserting or moving any member shifts every
    ''' later value up to the next explicit one, and the library would then compute a different
    ''' function.
    ''' </summary>
    Public Enum APIFunType_E As Byte
        Abs_E = 0
        ACos_E
        ACosh_E
        ACot_E
        ACoth_E
        ACsc_E
        ACsch_E
        Add_E
        AGM_E
        AiryAi_E
        Sin_E
        AiryAiZero_E
        AiryBi_E
        AiryBiZero_E
        AiryGi_E
        ASinh_E
        AiryHi_E
        And_E
        AngerJ_E
        ASec_E
        ASech_E
        ASin_E
        ATan_E
        ATanh_E
        BernoulliNumber_E
        BernoulliPolyValue_E
        BesselI_E
        BesselJ_E
        BesselY_E
        BulirschCel_E
        Beta_E
        BulirschEl1_E
        BulirschEl2_E
        Ceiling_E
        Clausen_E
        ClausenC_E
        Atan2_E
        ClausenS_E
        Cos_E
        Cosh_E
        CoshIntegral_E
        CosineIntegral_E
        Cot_E
        Coth_E
        Csc_E
        Csch_E
        BarnesG_E
        Dawson_E
        BesselK_E
        DegreeToRadian_E
        DHT_E
        DiffAiryAi_E
        DiffAiryAiZero_E
        DiffAiryBi_E
        DiffAiryBiZero_E
        DiffAiryGi_E
        DiffAiryHi_E
        Digamma_E
        DirichletBeta_E
        DirichletEta_E
        EllipticE_E
        EllipticF_E
        EllipticK_E
        EllipticPI_E
        EllipticRC_E
        EllipticRD_E
        EllipticRE_E
        EllipticRF_E
        EllipticRG_E
        EllipticRJ_E
        EllipticRK_E
        EllipticRM_E
        Erf_E
        Erfc_E
        Erfi_E
        ExpIntegral_E
        ExpIntegralP_E
        ExpSign_E
        Floor_E
        FresnelC_E
        FresnelS_E
        Gamma_E
        ParabolicCylinderV_E
        GoodwinStaton_E
        HeumannLambda_E
        HurwitzZeta_E
        Hyperfactorial_E
        Hypergeometric_mFn_E
        Hypergeometric0F1_E
        Hypergeometric1F1_E
        Hypergeometric2F1_E
        IncompleteGammaLower_E
        IncompleteGammaUpper_E
        InverseBeta_E
        InverseGamma_E
        InverseCoshIntegral_E
        InverseErf_E
        InverseErfc_E
        InverseErfi_E
        InverseLambertW_E
        InverseLnErfi_E
        InverseSinhIntegral_E
        InverseZeta_E
        Exp_E
        JacobianAmp_E
        JacobianCn_E
        JacobianDn_E
        JacobianSn_E
        JacobiTheta1_E
        JacobiTheta2_E
        JacobiTheta3_E
        JacobiTheta4_E
        JacobiZeta_E
        LambertW_E
        Lg_E
        LnBarnesG_E
        LnErfi_E
        LnGamma_E
        Sign_E
        Log_E
        LogIntegral_E
        LogSign_E
        MittagLeffler_E
        Mod_E
        Mul_E
        Or_E
        ParabolicCylinderD_E
        ParabolicCylinderU_E
        Sech_E
        PolyGamma_E
        BulirschEl3_E
        PolyLogarithm2_E
        Pow_E
        RadianToDegree_E
        RIncompleteGammaLower_E
        RIncompleteGammaUpper_E
        Round_E
        Rounding_E
        RoundZero_E
        Sec_E
        SineIntegral_E
        Sinh_E
        SinhIntegral_E
        SphericalBesselJ_E
        VoightDiffKY_E
        SphericalBesselY_E
        Div_E
        Sqrt_E
        StruveH_E
        StruveL_E
        Sub_E
        Tan_E
        Tanh_E
        Truncate_E
        VoightDiffKX_E
        VoightDiffLX_E
        VoightDiffLY_E
        VoightK_E
        VoightL_E
        WeberE_E
        Zeta_E
        LegendrePoly_E
        LaguerrePoly_E
        HermitePoly_E
        StepFun_E
        WrightOmega_E
        ' Commands of the main window that share OneVarFun1 / API_Function (not passed to MathLib)
        MaxIndexInRow_E
        GeoConvexHull_E
        GeoLineLength_E
        GoToFile_E
        '随机数
        RandNorm_E = 200
        RandCauchy_E
        RandUniform_E
        RandLogNorm_E
        RandGamma_E

        Nothing_E = 255
    End Enum
    ''' <summary>
    ''' The UnmanagedFunctionPointer attribute makes these delegates callable from the native
    ''' library with the stdcall convention. A delegate handed to native code, as with os_setFun or
    ''' os_setDoneFun, must stay referenced from managed code for as long as the library may call
    ''' it. Otherwise the garbage collector can reclaim it and the later callback lands on freed
    ''' code.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.StdCall)>
    Public Delegate Sub ODEFunPtr(ByVal x As Double, ByRef y As Double, ByRef dy As Double)
    Public Delegate Sub ODEFunPtr2(ByVal x As Double, ByRef y As Double(), ByRef dy As Double())
    <UnmanagedFunctionPointer(CallingConvention.StdCall)>
    Public Delegate Sub DoneFunPtr(ByVal n As Integer)
    <UnmanagedFunctionPointer(CallingConvention.StdCall)>
    Public Delegate Sub TargetDiffPtr(ByRef x As Double, ByRef dx As Double)
    <UnmanagedFunctionPointer(CallingConvention.StdCall)>
    Public Delegate Function FunPtr(ByRef x As Double) As Double
    <UnmanagedFunctionPointer(CallingConvention.StdCall)>
    Public Delegate Sub OneFunPtr()
    ''' <summary>
    ''' Operator codes for the sym_* expression builders: sym_funOneParam, sym_funTwoParam,
    ''' sym_funMulParam, sym_sameTwoFun and sym_oneFun. Values are explicit with gaps; for example,
    ''' 4 and 9 are not assigned, and the matrix operations start at 200. A new member therefore
    ''' needs a number the library already recognises.
    ''' </summary>
    Public Enum SymExpressType_E As Byte '运算符号类型
        LongDouble_E = 0
        BaseSym_E = 1 '基本符号
        SumAdd_E = 2 '求和
        SumMul_E = 3 '连乘
        Pow_E = 5 '幂函数

        Sign_E = 6
        Sub_E = 7 '减。相当于加法
        Div_E = 8 '除法。相当于乘法

        Sqrt_E = 10 '求平方根
        Log_E = 11 '求log
        Exp_E = 12 '指数函数
        Abs_E = 13 '求绝对值

        Sin_E = 20 '基本三角函数
        Cos_E = 21
        Tan_E = 22
        Cot_E = 23
        ArcSin_E = 24 '反三角函数
        ArcCos_E = 25
        ArcTan_E = 26
        ArcCot_E = 27

        Sinh_E = 30 '双曲函数
        Cosh_E = 31
        Tanh_E = 32
        Coth_E = 33
        ArcSinh_E = 34 '反双曲函数
        ArcCosh_E = 35
        ArcTanh_E = 36
        ArcCoth_E = 37

        Erf_E = 50 '高斯误差函数
        Gamma_E = 51
        Beta_E = 52
        LnGamma_E = 53 '对数gamma函数
        besselI_E = 54 '修正的第一类贝塞尔函数I(x) 
        besselJ_E = 55 '第一类贝塞尔函数J(x)
        besselK_E = 56 '修正的第二类贝塞尔函数K(x)
        besselY_E = 57 '第二类贝塞尔函数Y(x)-----Neumann(诺依曼Neumann 乌黎Weber 施列夫Schlafi解释)函数
        DiGamma_E = 58 '双伽玛函数

        EllipticF_E = 62 '椭圆函数F(f|m)
        EllipticK_E = 63 '完全椭圆积分的第一类
        EllipticE_E = 64 '完全椭圆积分的第二类
        StruveH_E = 65 '施特鲁韦函数
        StruveL_E = 66 '修正施特鲁韦函数L
        AngerJ_E = 67 '安格尔函数
        WeberE_E = 68 '韦伯函数
        BarnesG_E = 69 '巴恩斯G函数
        LambertW_E = 70
        WrightOmega_E = 71
        WrightBessel_E = 72

        ParabolicCylinderD_E = 73
        ParabolicCylinderU_E = 74
        ParabolicCylinderV_E = 75

        ClausenC_E = 76
        ClausenS_E = 77

        Hyperfactorial_E = 78

        WhittakerM_E = 79
        WhittakerW_E = 80

        JacobiZeta_E = 81

        IncompleteGammaUpper_E = 82 '不完全上gamma函数

        InverseLambertW_E = 83
        InverseErf_E = 84
        InverseErfc_E = 85
        InverseErfi_E = 86

        SinIntegral_E = 91
        CosIntegral_E = 92
        SinhIntegral_E = 93
        CoshIntegral_E = 94
        PolyGamma_E = 95
        AGM_E = 96
        Erfi_E = 97
        Erfc_E = 98
        Dawson_E = 99
        PolyLogarithm2_E = 100
        LogSign_E = 101
        ExpSign_E = 102
        FresnelC_E = 103 '　菲涅尔余弦积分
        FresnelS_E = 104
        ExpIntegral_E = 105
        LogIntegral_E = 106
        StepFun_E = 107


        Trace_E = 200 '矩阵的迹
        Inverse_E = 201 '逆矩阵
        Det_E = 202 '行列式
        Diff_E = 203 '求导数

        Transpose_E = 204
        Dot_E = 205
        Sum_E = 206
        Cross_E = 207
        AntiSym_E = 208

        SymMatrixToString_E = 240
        SymMatrixToMatrix_E = 241
        MatrixToSymMatrix_E = 242
        Size_E = 243
    End Enum
    ''' <summary>
    ''' Distribution functions for the stat_* calls. From PDFByBeta_E = 1, each density or mass
    ''' function is followed by its CDF, and the restarts at 11 and 23 keep that pairing. Every PDF
    ''' or PMF has an odd value and its CDF the next even one, for example PDFByGamma_E 17 and
    ''' CDFByGamma_E 18. Values 9, 10, 21 and 22 are unassigned, and the goodness-of-fit tests sit
    ''' at 200 and 201.
    ''' </summary>
    Public Enum StatFun_E As Byte
        PDFByBeta_E = 1
        CDFByBeta_E
        PDFByBurrTypeXII_E
        CDFByBurrTypeXII_E
        PDFByCauchy_E
        CDFByCauchy_E
        PDFByChiSquared_E
        CDFByChiSquared_E
        PDFByExponential_E = 11
        CDFByExponential_E
        PDFByFoldedNormal_E
        CDFByFoldedNormal_E
        PDFByFrechet_E
        CDFByFrechet_E
        PDFByGamma_E
        CDFByGamma_E
        PDFByGompertz_E
        CDFByGompertz_E
        PDFByGumbel_E = 23
        CDFByGumbel_E
        PDFByHalfNormal_E
        CDFByHalfNormal_E
        PDFByInverseChiSquared_E
        CDFByInverseChiSquared_E
        PDFByInverseGamma_E
        CDFByInverseGamma_E
        PDFByInverseGaussian_E
        CDFByInverseGaussian_E
        PDFByInverseUniform_E
        CDFByInverseUniform_E
        PDFByLaplace_E
        CDFByLaplace_E
        PDFByLevy_E
        CDFByLevy_E
        PDFByLogCauchy_E
        CDFByLogCauchy_E
        PDFByLogistic_E
        CDFByLogistic_E
        PDFByLogLogistic_E
        CDFByLogLogistic_E
        PDFByLogNormal_E
        CDFByLogNormal_E
        PDFByLomax_E
        CDFByLomax_E
        PDFByMaxwellBoltzmann_E
        CDFByMaxwellBoltzmann_E
        PDFByNormal_E
        CDFByNormal_E
        PDFByPareto_E
        CDFByPareto_E
        PDFByQExp_E
        CDFByQExp_E
        PDFByQWeibull_E
        CDFByQWeibull_E
        PDFByRayleigh_E
        CDFByRayleigh_E
        PDFByShiftedLogLogistic_E
        CDFByShiftedLogLogistic_E
        PDFByTruncatedNormal_E
        CDFByTruncatedNormal_E
        PDFByUniform_E
        CDFByUniform_E
        PDFByWeibull_E
        CDFByWeibull_E
        PMFByPoisson_E
        CDFByPoisson_E

        KolmogorovSmirnov_E = 200
        AndersonDarling_E

        Nothing_E = 255
    End Enum
    ''' <summary>
    ''' The MathLib Declares below load the library from the relative path .\Calculator on their
    ''' first call. A ByRef As Double parameter receives the address of one element. Callers pass
    ''' arr(0) or arr(0, 0) so that the library sees the whole contiguous buffer, which for a .NET
    ''' two-dimensional array is row-major. The sizes passed alongside are the only bound the
    ''' library gets, so they must match the buffer.
    ''' </summary>
    Public Declare Sub matrixSVD Lib ".\Calculator\MathLib.dll" (ByRef A As Double, ByVal m As Int32, ByVal n As Int32, ByRef U As Double, ByRef D As Double, ByRef V As Double)
    Public Declare Function matrixEVD Lib ".\Calculator\MathLib.dll" (ByRef A As Double, ByVal n As Integer, ByRef U As Double, ByRef D As Double) As Byte
    Public Declare Sub matrixSVD2 Lib ".\Calculator\MathLib.dll" (ByRef A As Double, ByVal m As Int32, ByVal n As Int32, ByRef U As Double, ByRef D As Double, ByRef V As Double)
    Public Declare Function matrixFunForPow Lib ".\Calculator\MathLib.dll" (ByRef A As Double, ByVal n As Int32, ByRef real As Double, ByRef imag As Double, ByVal v As Double) As Byte
    Public Declare Function matrixFun Lib ".\Calculator\MathLib.dll" (ByRef A As Double, ByVal n As Int32, ByRef real As Double, ByVal tp As APIFunType_E) As Byte
    Public Declare Function matrixFunByPlural Lib ".\Calculator\MathLib.dll" (ByRef A As Double, ByVal n As Int32, ByRef real As Double, ByRef imag As Double, ByVal tp As APIFunType_E) As Byte
    Public Declare Function matrixSingularValues Lib ".\Calculator\MathLib.dll" (ByRef A As Double, ByVal m As Int32, ByVal n As Int32, ByRef v As Double) As Integer
    ''' <summary>
    ''' Handle-based complex-number API. math_PluralNewCmd and math_PluralNewExpress(cmd) return
    ''' IntPtr handles that the setter calls take first. math_PluralRun takes the command handle
    ''' plus a freecmd flag, and math_PluralFreeCmd and math_PluralFreeData each take a single
    ''' handle.
    ''' </summary>
    Public Declare Function math_PluralAddData Lib ".\Calculator\MathLib.dll" (ByVal real As IntPtr, ByVal imag As IntPtr) As IntPtr
    Public Declare Function math_PluralFreeData Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr) As Boolean
    Public Declare Function math_PluralFreeCmd Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr) As Boolean
    Public Declare Function math_PluralNewCmd Lib ".\Calculator\MathLib.dll" () As IntPtr
    Public Declare Function math_PluralNewExpress Lib ".\Calculator\MathLib.dll" (ByVal cmd As IntPtr) As IntPtr
    Public Declare Sub math_PluralAddSortExpress Lib ".\Calculator\MathLib.dll" (ByVal cmd As IntPtr, ByVal express As IntPtr)
    Public Declare Sub math_PluralSetExpressValue Lib ".\Calculator\MathLib.dll" (ByVal express As IntPtr, ByVal real As IntPtr, ByVal imag As IntPtr)
    Public Declare Function data_normEllipse Lib ".\Calculator\MathLib.dll" (ByRef s As Double, ByRef R As Double, ByRef t As Double, ByRef ab As Double) As Byte
    Public Declare Function data_normEllipsoid Lib ".\Calculator\MathLib.dll" (ByRef s As Double, ByRef R As Double, ByRef t As Double, ByRef abc As Double) As Byte
    Public Declare Sub data_calcEllipseParam Lib ".\Calculator\MathLib.dll" (ByVal a As Double, ByVal b As Double, ByRef S As Double, ByRef C As Double)
    Public Declare Sub math_bernoulli Lib ".\Calculator\MathLib.dll" (ByVal n As Integer, ByRef b As Double)
    Public Declare Function math_polyByBernoulli Lib ".\Calculator\MathLib.dll" (ByVal n As Integer, ByVal x As Double) As Double
    Public Declare Sub data_calcEllipsoidParam Lib ".\Calculator\MathLib.dll" (ByVal a As Double, ByVal b As Double, ByVal c As Double, ByRef S As Double, ByRef V As Double)
    Public Declare Function data_fitEllipse Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Integer, ByRef a As Double) As Double
    Public Declare Function data_fitEllipsoid Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByRef z As Double, ByVal n As Integer, ByRef a As Double) As Double

    ''' <summary>
    ''' api_initLossFun returns the loss handle. api_setLossParam takes paramNum Doubles starting at
    ''' param, and api_calcLossFun takes two arrays, y0 and y1, of n values each.
    ''' </summary>
    Public Declare Function api_initLossFun Lib ".\Calculator\MathLib.dll" (ByVal lossType As LossFunType_E) As IntPtr
    Public Declare Function api_calcLossFun Lib ".\Calculator\MathLib.dll" (ByVal loss As IntPtr, ByRef y0 As Double, ByRef y1 As Double, ByVal n As Integer) As Double
    Public Declare Sub api_setLossParam Lib ".\Calculator\MathLib.dll" (ByVal loss As IntPtr, ByRef param As Double, ByVal paramNum As Integer)

    Public Declare Sub data_smoothByWindowMean Lib ".\Calculator\MathLib.dll" (ByRef inputData As Double, ByVal dataSize As Int32, ByVal winSize As Int32, ByRef outData As Double)
    Public Declare Sub data_smoothByWindowMedian Lib ".\Calculator\MathLib.dll" (ByRef inputData As Double, ByVal dataSize As Int32, ByVal winSize As Int32, ByRef outData As Double)
    Public Declare Sub math_PluralSetExpressValue2 Lib ".\Calculator\MathLib.dll" (ByVal express As IntPtr, ByVal value As IntPtr)
    Public Declare Sub math_PluralAddExpressParam Lib ".\Calculator\MathLib.dll" (ByVal express As IntPtr, ByVal param As IntPtr)
    Public Declare Sub math_PluralSetExpressFun Lib ".\Calculator\MathLib.dll" (ByVal express As IntPtr, ByVal fun As APIFunType_E)
    Public Declare Function math_PluralRun Lib ".\Calculator\MathLib.dll" (ByVal cmd As IntPtr, ByVal freecmd As Byte) As IntPtr
    Public Declare Function math_PluralGetStrValue Lib ".\Calculator\MathLib.dll" (ByVal value As IntPtr, ByVal outStr As IntPtr, ByVal n As Integer) As Integer
    ''' <summary>
    ''' os_createOptSolver returns the optimizer handle that each later os_* call takes as opt.
    ''' os_setFun hands managed delegates to the library for later calls, so the FunPtr and
    ''' TargetDiffPtr instances given to it must be kept in a variable or field that outlives
    ''' os_solve.
    ''' </summary>
    Public Declare Function os_createOptSolver Lib ".\Calculator\MathLib.dll" (ByVal runNum As Integer) As IntPtr

    Public Declare Sub data_SmoothWhittaker1D Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal n As Int32, ByVal alpha As Double, ByRef y As Double)

    Public Declare Sub os_setFun Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr, ByVal f As FunPtr, ByVal diff As TargetDiffPtr, ByVal vNorm As FunPtr, ByVal diffIsNull As Byte, ByVal varSize As Integer)
    Public Declare Sub lineEqu_solveTridiagonalEqu Lib ".\Calculator\MathLib.dll" (ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef x As Double, ByRef y As Double, ByVal n As Integer)

    Public Declare Sub os_setDoneFun Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr, ByVal f As DoneFunPtr)
    Public Declare Sub os_setInitValue Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr, ByRef x As Double, ByVal n As Integer)
    Public Declare Sub os_setMaxVar Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr, ByRef x As Double, ByVal xSize As Integer)
    Public Declare Sub os_setMinVar Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr, ByRef x As Double, ByVal xSize As Integer)
    Public Declare Sub os_setOptimizer Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr, ByVal ty As Integer, ByVal diffNum As Integer, ByVal populationSize As Integer, ByVal localIter As Integer, ByVal localAnchorIter As Integer, ByVal iterCount As Int64, ByVal stopError As Double)
    Public Declare Function os_getState Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr) As Integer
    Public Declare Function os_stop Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr) As Byte
    Public Declare Function os_solve Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr) As Byte
    Public Declare Function os_randValue Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr) As Byte
    Public Declare Function os_getCurrentInfo Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr, ByRef res As Double) As Byte
    Public Declare Function os_getOptVar Lib ".\Calculator\MathLib.dll" (ByVal opt As IntPtr, ByRef res As Double) As Double


    'Accord作者没有提供VC代码。
    'Accord.NET Statistics Distributions Extensions
    'http://www.nudoq.org/#!/Libraries/Accord-Math/Accord-Statistics/Distributions

    Public Declare Sub stat_calcInvCDFFun Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByVal tp As StatFun_E, ByRef x As Double, ByVal xSize As Integer, ByRef y As Double)
    ''' <summary>
    ''' stat_CreateSBD builds a handle from n Doubles starting at data, and stat_Free takes that
    ''' handle. The calc, info, parameter and test calls in between all take it as h.
    ''' </summary>
    Public Declare Sub stat_Free Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr)
    Public Declare Function stat_CreateSBD Lib ".\Calculator\MathLib.dll" (ByRef data As Double, ByVal n As Integer) As IntPtr
    Public Declare Function stat_GetFunInfo Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByVal tp As StatFun_E, ByVal sPtr As IntPtr) As Integer
    Public Declare Sub stat_SetParam Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByRef param As Double, ByVal paramNum As Integer)
    Public Declare Sub stat_calcFun Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByVal tp As StatFun_E, ByRef x As Double, ByVal n As Integer, ByRef y As Double)
    Public Declare Sub stat_GetData Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByVal tp As StatFun_E, ByRef data As Double)
    Public Declare Function stat_testByADForFun Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByVal tp As StatFun_E) As Double
    Public Declare Function stat_testByADForData Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByRef data As Double, ByVal dataNum As Integer) As Double
    Public Declare Function stat_testByKSForFun Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByVal tp As StatFun_E) As Double
    Public Declare Function stat_testByKSForData Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByRef data As Double, ByVal dataNum As Integer) As Double

    Public Declare Function data_calcMax Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal xSize As Integer, ByVal index As Integer) As Double

    Public Declare Function data_normTestByKolmogorovSmirnov Lib ".\Calculator\MathLib.dll" (ByRef data As Double, ByVal dataNum As Integer) As Double
    Public Declare Function data_twoTestByKolmogorovSmirnov Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal xNum As Integer, ByRef y As Double, ByVal yNum As Integer) As Double

    Public Declare Function data_getPeakData Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal n As Integer, ByRef outIndex As Double, ByRef outPeak As Double, ByVal isUp As Byte) As Integer

    ''' <summary>
    ''' lineProg_CreateSolver returns the handle taken by the SetVarCount, AddConstraint,
    ''' SetMaxExpress, Solve, GetVar and GetMaxValue calls. lineProg_solve2, lineProg_ResetMaxMin
    ''' and quadProg_solve work on plain arrays and take no handle.
    ''' </summary>
    Public Declare Function lineProg_CreateSolver Lib ".\Calculator\MathLib.dll" () As IntPtr
    Public Declare Function lineProg_Solve Lib ".\Calculator\MathLib.dll" (ByVal solver As IntPtr) As LineProgResType_E
    Public Declare Function quadProg_solve Lib ".\Calculator\MathLib.dll" (ByRef G As Double, ByRef vg As Double, ByRef A As Double, ByRef va As Double, ByRef B As Double, ByRef vb As Double, ByVal n As Integer, ByVal an As Integer, ByVal bn As Integer, ByRef x As Double) As Double
    Public Declare Function lineProg_solve2 Lib ".\Calculator\MathLib.dll" (ByRef vg As Double, ByRef A As Double, ByRef va As Double, ByRef B As Double, ByRef vb As Double, ByVal n As Integer, ByVal an As Integer, ByVal bn As Integer, ByRef x As Double) As Double
    Public Declare Function lineProg_ResetMaxMin Lib ".\Calculator\MathLib.dll" (ByRef rMax As Double, ByRef rMin As Double, ByRef a As Double, ByRef index As Int32, ByRef ty As Byte, ByVal c As Double, ByVal n As Int32) As Byte
    Public Declare Sub lineProg_SetVarCount Lib ".\Calculator\MathLib.dll" (ByVal solver As IntPtr, ByRef tp As Byte, ByVal n As Int32)
    Public Declare Sub lineProg_AddConstraint Lib ".\Calculator\MathLib.dll" (ByVal solver As IntPtr, ByRef var As Int32, ByRef v As Double, ByVal n As Int32, ByVal tp As Byte, ByVal b As Double)
    Public Declare Sub lineProg_SetMaxExpress Lib ".\Calculator\MathLib.dll" (ByVal solver As IntPtr, ByRef var As Int32, ByRef v As Double, ByVal n As Int32)
    Public Declare Sub lineProg_GetVar Lib ".\Calculator\MathLib.dll" (ByVal solver As IntPtr, ByRef var As Double)
    Public Declare Function lineProg_GetMaxValue Lib ".\Calculator\MathLib.dll" (ByVal solver As IntPtr) As Double

    Public Declare Function geo_calcDistPointToLines Lib ".\Calculator\MathLib.dll" (ByRef line As Double, ByVal linePtSize As Integer, ByRef p As Double, ByVal dimNum As Integer) As Double
    Public Declare Function geo_calcDistLineSegmentToLineSegment Lib ".\Calculator\MathLib.dll" (ByRef line1 As Double, ByRef line2 As Double, ByVal dimNum As Integer) As Double
    Public Declare Function geo_calcConvexHull Lib ".\Calculator\MathLib.dll" (ByRef data As Double, ByVal row As UInt32, ByVal col As UInt32, ByRef retIndex As UInt32) As UInt32
    Public Declare Function geo_calcLineLength Lib ".\Calculator\MathLib.dll" (ByRef data As Double, ByVal ptDim As UInt32, ByVal ptSize As UInt32) As Double

    ''' <summary>
    ''' quadProg_createSolver returns h, which is used by initTempVar, addConstraint, setMaxExpress,
    ''' getTempResult and solveSym. quadProg_solve above works on plain arrays instead.
    ''' </summary>
    Public Declare Function quadProg_createSolver Lib ".\Calculator\MathLib.dll" () As IntPtr
    Public Declare Sub quadProg_initTempVar Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByVal varSize As Integer)
    Public Declare Sub quadProg_addConstraint Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByRef ids As Integer, ByRef v As Double, ByVal n As Integer, ByVal c As Double, ByVal tp As LineProgEquation_E)
    Public Declare Sub quadProg_setMaxExpress Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByRef id1 As Integer, ByRef id2 As Integer, ByRef quadParam As Double, ByVal quadNum As Integer, ByRef ids As Integer, ByRef lineParam As Double, ByVal lineNum As Integer, ByVal c As Double)
    Public Declare Function quadProg_getTempResult Lib ".\Calculator\MathLib.dll" (ByVal h As IntPtr, ByRef x As Double) As Double
    Public Declare Function quadProg_solveSym Lib ".\Calculator\MathLib.dll" (ByRef edges As UInt64, ByRef [type] As LineProgEquation_E, ByVal n As Integer, ByVal h As IntPtr) As LineProgResType_E

    Public Declare Sub math_netFunByTwoVar Lib ".\Calculator\MathLib.dll" (ByVal a As Double, ByRef x As Double, ByVal n As Int32, ByRef y As Double, ByVal tp As LayerFunType_E)
    Public Declare Sub math_netFunByOneVar Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal n As Int32, ByRef y As Double, ByVal tp As LayerFunType_E)

    Public Declare Sub calcMatrixExp Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef exp As Double, ByVal n As Int32)
    Public Declare Sub calFirstOrderDiff Lib ".\Calculator\MathLib.dll" (ByRef t As Double, ByRef y As Double, ByRef dy As Double, ByVal m As Int32, ByVal n As Int32)
    Public Declare Function money_calcLendingRate Lib ".\Calculator\MathLib.dll" (ByRef index As Double, ByRef paymentMoney As Double, ByRef servicCharge As Double, ByRef lendMoney As Double, ByVal num As Integer, ByVal vsum As Double, ByVal vserviceCharge As Double, ByVal repeatRate As Byte, ByVal time As Byte) As Double

    ''' <summary>
    ''' ILCreateFromPathW returns an item ID list for a path, and that list must be released with
    ''' ILFree. SHOpenFolderAndSelectItems takes such a list to open its folder with the item
    ''' selected. The W function expects UTF-16 text, hence the Unicode keyword on that Declare.
    ''' </summary>
    Public Declare Sub ILFree Lib "shell32.dll" (ByVal ptr As IntPtr)
    Public Declare Unicode Function ILCreateFromPathW Lib "shell32.dll" (ByVal path As String) As IntPtr
    Public Declare Function SHOpenFolderAndSelectItems Lib "shell32.dll" (ByVal ptr As IntPtr, ByVal clid As UInt32, ByVal children As IntPtr, ByVal dwFlags As UInt32) As Int32

    ''' <summary>
    ''' fir_Create returns the filter handle that each fir_* call after it takes as ptr.
    ''' fir_setWindowParam2 takes vSize Doubles starting at v.
    ''' </summary>
    Public Declare Function fir_Create Lib ".\Calculator\MathLib.dll" () As IntPtr
    Public Declare Sub fir_setSamplingFrequency Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal f As Double)
    Public Declare Sub fir_setLimitFrequency Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal f As Double)
    Public Declare Function fir_getWindowParam Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal id As Int32) As Double
    Public Declare Sub fir_setLowLimitFrequency Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal f As Double)
    Public Declare Sub fir_setHighLimitFrequency Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal f As Double)
    Public Declare Sub fir_setWindow Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal tp As FirWindowFunType_E)
    Public Declare Sub fir_setWindowParam Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal v As Double)
    Public Declare Sub fir_setWindowParam2 Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef v As Double, ByVal vSize As Integer)
    Public Declare Sub fir_setMethod Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal tp As Byte)

    Public Declare Sub fir_solveByIIR Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal gain As Double, ByVal tp As IIRType_E, ByVal param1 As Double, ByVal param2 As Double, ByVal param3 As Double)
    Public Declare Sub fir_getIIRCoefficient Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef a As Double, ByRef b As Double, ByRef aSize As Integer, ByRef bSize As Integer)
    Public Declare Sub fir_setFilterOrder Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal n As Integer)
    Public Declare Sub fir_setIIRCoefficient Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef a As Double, ByRef b As Double, ByVal aSize As Integer, ByVal bSize As Integer)
    Public Declare Sub fir_createIIR Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr)
    Public Declare Sub fir_norm Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal norm As Double)
    Public Declare Function fir_getCoefficientSize Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr) As Integer
    Public Declare Function fir_getCoefficient Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef c As Double) As Int32
    Public Declare Function fir_setCoefficient Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef c As Double) As Byte
    Public Declare Function fir_filter Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef x As Double, ByRef y As Double, ByVal n As Int32) As Byte

    Public Declare Sub fir_solveByWindow Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr)

    Public Declare Sub fir_setType Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal tp As FirFilterType_E)
    Public Declare Sub data_Smooth1D Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal xsize As Integer, ByRef w As Double, ByVal wSize As Integer)
    Public Declare Sub data_Smooth1D2 Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal xsize As Integer, ByRef w As Double, ByVal wSize As Integer)

    Public Declare Sub fir_lineSolverClear Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr)
    Public Declare Sub fir_addSample Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef srt As Double, ByRef dst As Double, ByVal n As Int32)
    Public Declare Function fir_solveByLineFIRSolver Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal tp As Byte) As Double

    Public Declare Function fir_judgeCoefficient Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr) As Byte

    ''' <summary>
    ''' filter_Create returns the handle that the filter_optFun, filter_setFIROpt, filter_setIIROpt
    ''' and filter_set* calls take as ptr.
    ''' </summary>
    Public Declare Function filter_Create Lib ".\Calculator\MathLib.dll" () As IntPtr
    Public Declare Function filter_optFun Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef x As Double) As Double
    Public Declare Function filter_setFIROpt Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal upNum As Integer) As Byte
    Public Declare Sub filter_setSampleData Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef w As Double, ByRef h As Double, ByVal num As Integer)
    Public Declare Sub filter_setSampleSize Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal num As Integer)
    Public Declare Sub filter_setParam Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef var As Double)
    Public Declare Sub filter_setImagWeight Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal w As Double)
    Public Declare Function filter_setIIROpt Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal upNum As Integer, ByVal downNum As Integer) As Byte

    Public Declare Sub apiFun_SortForIndex Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal xSize As Integer, ByVal ascend As Byte, ByRef outIndex As Integer)
    Public Declare Sub apiFun_SortForValue Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal xSize As Integer, ByVal ascend As Byte)
    Public Declare Sub apiFun_Copy Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal xSize As Integer, ByRef y As Double)
    Public Declare Sub apiFun_calcFun Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal xSize As Integer, ByRef y As Double, ByVal tp As APIFunType_E)
    Public Declare Sub apiFun_calcFun2 Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal xSize As Integer, ByRef y As Double, ByVal ySize As Integer, ByRef z As Double, ByVal tp As APIFunType_E)
    Public Declare Sub apiFun_randFun Lib ".\Calculator\MathLib.dll" (ByVal a As Double, ByVal b As Double, ByRef z As Double, ByVal n As Integer, ByVal tp As APIFunType_E)

    ''' <summary>
    ''' slam_CreatePoleConstraint2DTo2D builds a handle from n entries of the two point arrays and
    ''' weights. The slam_PloeCon2DTo2D_* calls that follow take it as ptr.
    ''' </summary>
    Public Declare Function slam_CreatePoleConstraint2DTo2D Lib ".\Calculator\MathLib.dll" (ByRef vK1 As Double, ByRef vK2 As Double, ByRef vR As Double, ByRef vt As Double, ByRef vecPt1 As Double, ByRef vecPt2 As Double, ByRef weight As Double, ByVal n As Integer) As IntPtr
    Public Declare Function slam_PloeCon2DTo2D_getSquaredError Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr) As Double
    Public Declare Function slam_PloeCon2DTo2D_calcOptError Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef rerror As Double) As Integer
    Public Declare Function slam_PloeCon2DTo2D_calcOptJacobi Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef jacobi As Double) As Integer
    Public Declare Sub slam_PloeCon2DTo2D_calcOptUpdate Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef dx As Double)

    Public Declare Sub slam_PloeCon2DTo2D_setT12 Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef v6 As Double)
    Public Declare Sub slam_PloeCon2DTo2D_getT12 Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByRef v6 As Double)

    Public Declare Sub slam_UpdateLeftDx Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef dx As Double, ByRef newX As Double)

    ''' <summary>
    ''' slam_SO3_create returns the handle that each slam_SO3_* call below takes as so3.
    ''' </summary>
    Public Declare Function slam_SO3_create Lib ".\Calculator\MathLib.dll" () As IntPtr
    Public Declare Sub slam_SO3_setByQuaternion Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef q As Double)
    Public Declare Sub slam_SO3_setByAxis Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef v As Double)
    Public Declare Sub slam_SO3_setByR Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef vR As Double)
    Public Declare Sub slam_SO3_toQuaternion Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef q As Double)
    Public Declare Sub slam_SO3_toAxis Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef v As Double)
    Public Declare Sub slam_SO3_toR Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef vR As Double)
    Public Declare Sub slam_SO3_updateLeftDx Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef dx As Double)
    Public Declare Sub slam_SO3_leftJacobi Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef vJl As Double)
    Public Declare Sub slam_SO3_rightJacobi Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef vJr As Double)
    Public Declare Sub slam_SO3_invLeftJacobi Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef invJl As Double)
    Public Declare Sub slam_SO3_invRightJacobi Lib ".\Calculator\MathLib.dll" (ByVal so3 As IntPtr, ByRef invJr As Double)
    Public Declare Sub slam_coorGCJ02ToBD09 Lib ".\Calculator\MathLib.dll" (ByRef gcj As Double, ByRef bd As Double, ByVal m As Int32)
    Public Declare Sub slam_coorBD09ToGCJ02 Lib ".\Calculator\MathLib.dll" (ByRef bd As Double, ByRef gcg As Double, ByVal m As Int32)
    Public Declare Sub slam_coorLLAtoGCJ02 Lib ".\Calculator\MathLib.dll" (ByRef lla As Double, ByRef gcj02 As Double, ByVal m As Int32, ByVal refLon As Double, ByVal refLat As Double, ByVal a As Double, ByVal e As Double)
    Public Declare Sub slam_coorGCJ02toLLA Lib ".\Calculator\MathLib.dll" (ByRef gcj02 As Double, ByRef lla As Double, ByVal m As Int32, ByVal refLon As Double, ByVal refLat As Double, ByVal a As Double, ByVal e As Double)
    Public Declare Sub slam_coorLLAtoECEF Lib ".\Calculator\MathLib.dll" (ByRef lla As Double, ByRef ecef As Double, ByVal m As Int32, ByVal a As Double, ByVal e As Double)
    Public Declare Sub slam_coorECEFtoLLA Lib ".\Calculator\MathLib.dll" (ByRef ecef As Double, ByRef lla As Double, ByVal m As Int32, ByVal a As Double, ByVal e As Double)
    Public Declare Sub slam_coorECEFtoENU Lib ".\Calculator\MathLib.dll" (ByRef anchor As Double, ByRef ecef As Double, ByRef enu As Double, ByVal m As Int32, ByVal a As Double, ByVal e As Double)
    Public Declare Sub slam_coorENUtoECEF Lib ".\Calculator\MathLib.dll" (ByRef anchor As Double, ByRef enu As Double, ByRef ecef As Double, ByVal m As Int32, ByVal a As Double, ByVal e As Double)
    Public Declare Sub slam_coorLLAtoENU Lib ".\Calculator\MathLib.dll" (ByRef anchor As Double, ByRef lla As Double, ByRef enu As Double, ByVal m As Int32, ByVal a As Double, ByVal e As Double)
    Public Declare Sub slam_coorENUtoLLA Lib ".\Calculator\MathLib.dll" (ByRef anchor As Double, ByRef enu As Double, ByRef lla As Double, ByVal m As Int32, ByVal a As Double, ByVal e As Double)
    Public Declare Function slam_coorDistByLLA Lib ".\Calculator\MathLib.dll" (ByRef pa As Double, ByRef pb As Double, ByVal a As Double, ByVal e As Double) As Double

    'Mesh-begin
    Public Declare Function mesh2D_addNode Lib ".\Calculator\MathLib.dll" (ByVal id As Integer, ByVal x As Double, ByVal y As Double) As Byte
    Public Declare Function mesh2D_addElement Lib ".\Calculator\MathLib.dll" (ByVal id As Integer, ByRef nodeId As Integer, ByVal nodeSize As Integer) As Byte
    Public Declare Function mesh2D_getNodeSize Lib ".\Calculator\MathLib.dll" () As Integer
    Public Declare Function mesh2D_getElementSize Lib ".\Calculator\MathLib.dll" () As Integer
    Public Declare Sub mesh2D_getAllNodeID Lib ".\Calculator\MathLib.dll" (ByRef outID As Integer)
    Public Declare Sub mesh2D_getAllElementID Lib ".\Calculator\MathLib.dll" (ByRef outID As Integer)
    Public Declare Sub mesh2D_getNodePosition Lib ".\Calculator\MathLib.dll" (ByVal id As Integer, ByRef x As Double, ByRef y As Double)
    Public Declare Function mesh2D_getElementNodeID Lib ".\Calculator\MathLib.dll" (ByVal id As Integer, ByRef outNodeID As Integer) As Integer

    Public Declare Function mesh2D_findNearestNodeID Lib ".\Calculator\MathLib.dll" (ByVal x As Double, ByVal y As Double, ByRef dist As Double) As Integer
    Public Declare Function mesh2D_loadNode Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByVal startLine As Integer, ByVal nodeSize As Integer) As Byte
    Public Declare Function mesh2D_getNodeIndex Lib ".\Calculator\MathLib.dll" (ByRef ids As Integer, ByVal n As Integer, ByRef outIndex As Integer) As Byte
    Public Declare Function mesh2D_loadElement Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByVal startLine As Integer, ByVal elementSize As Integer, ByVal nodeSize As Integer) As Boolean
    Public Declare Function mesh2D_saveNode Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr) As Byte
    Public Declare Function mesh2D_saveElement Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr) As Byte

    Public Declare Sub mesh2D_initBuild Lib ".\Calculator\MathLib.dll" ()
    Public Declare Sub mesh2D_getRange Lib ".\Calculator\MathLib.dll" (ByRef xy As Double)
    Public Declare Sub mesh2D_getCurrentRange Lib ".\Calculator\MathLib.dll" (ByRef xy As Double)
    Public Declare Sub mesh2D_setCurrentRange Lib ".\Calculator\MathLib.dll" (ByRef xy As Double)
    Public Declare Sub mesh2D_getSortNodePosition Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double)
    Public Declare Function mesh2D_getAllElementNodeID Lib ".\Calculator\MathLib.dll" (ByRef outID As Integer) As Integer
    'Mesh-end

    Public Declare Function timeToDouble Lib ".\Calculator\MathLib.dll" (ByVal year As Int32, ByVal month As Int32, ByVal day As Integer, ByVal hour As Integer, ByVal minute As Int32, ByVal second As Int32) As Double

    Public Declare Function filter_calcErrorByIIR Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef var As Double, ByVal xSize As Integer, ByVal aSize As Integer, ByVal b As Integer) As Double

    ''' <summary>
    ''' Symbolic objects travel as IntPtr handles. Functions with an outStr and a size, such as
    ''' sym_getSymStr, write text into a buffer that the caller allocates in unmanaged memory. The
    ''' size argument tells the library how large that buffer is.
    ''' </summary>
    Public Declare Function sym_createBaseSymVar Lib ".\Calculator\MathLib.dll" (ByVal name As IntPtr) As IntPtr
    Public Declare Function sym_getSymStr Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal i As Int32, ByVal j As Int32, ByVal outStr As IntPtr, ByVal cacheSize As Int32) As Int32
    Public Declare Function sym_getLatexStr Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal i As Int32, ByVal j As Int32, ByVal outStr As IntPtr, ByVal cacheSize As Int32) As Int32
    Public Declare Sub sym_clearTempVar Lib ".\Calculator\MathLib.dll" ()
    Public Declare Sub sym_integral1D Lib ".\Calculator\MathLib.dll" (ByVal name As IntPtr, ByVal x As IntPtr, ByVal a As Double, ByVal b As Double, ByRef outF As Double)
    Public Declare Sub sym_solveODE Lib ".\Calculator\MathLib.dll" (ByVal ptr As IntPtr, ByVal var As IntPtr, ByVal x0 As Double, ByRef y0 As Double, ByVal yn As Integer, ByRef x As Double, ByRef y As Double, ByVal xySize As Integer, ByVal tp As Byte, ByVal minStep As Double)
    Public Declare Sub sym_setSymValue Lib ".\Calculator\MathLib.dll" (ByVal name As IntPtr, ByVal v As Double)
    Public Declare Function sym_calcExpress Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr) As Double

    Public Declare Function sym_createDouble Lib ".\Calculator\MathLib.dll" (ByVal v As Double) As IntPtr
    Public Declare Function sym_funOneParam Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal ty As SymExpressType_E) As IntPtr
    Public Declare Function sym_funTwoParam Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal b As IntPtr, ByVal ty As SymExpressType_E) As IntPtr
    Public Declare Function sym_funMulParam Lib ".\Calculator\MathLib.dll" (ByRef params As IntPtr, ByVal num As Integer, ByVal ty As SymExpressType_E) As IntPtr
    Public Declare Function sym_createSymMatrix Lib ".\Calculator\MathLib.dll" (ByVal rowNum As Integer, ByVal colNum As Integer) As IntPtr
    Public Declare Sub sym_integralEquByVolterra Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByVal g As IntPtr, ByVal a As Double, ByRef x As Double, ByRef y As Double, ByVal n As Integer)
    Public Declare Function sym_integralEquByFredholm Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByVal g As IntPtr, ByVal a As Double, ByVal b As Double, ByRef x As Double, ByRef y As Double, ByVal n As Integer) As Double

    Public Declare Function sym_getSymMatrixData Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal rowIndex As Integer, ByVal colIndex As Integer) As IntPtr
    Public Declare Sub sym_setSymMatrixData Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal data As IntPtr)
    Public Declare Sub sym_setSymMatrixData2 Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal data As IntPtr)
    Public Declare Sub sym_setSymMatrixData3 Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal rowIndex As Integer, ByVal colIndex As Integer, ByVal data As Double)
    Public Declare Function sym_getBaseSymName Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal outStr As IntPtr, ByVal n As Int32) As Integer
    Public Declare Sub sym_selfMul Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal v As Double)
    Public Declare Function sym_sameTwoFun Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal b As IntPtr, ByVal tp As SymExpressType_E) As IntPtr
    Public Declare Function sym_dot Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal b As IntPtr) As IntPtr
    Public Declare Function sym_cross Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal b As IntPtr) As IntPtr
    Public Declare Function sym_oneFun Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal tp As SymExpressType_E) As IntPtr
    Public Declare Function sym_toMatrix2dDouble Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByRef outData As Double) As Byte
    Public Declare Function sym_fromMatrix2dDouble Lib ".\Calculator\MathLib.dll" (ByRef data As Double, ByVal row As Integer, ByVal col As Integer) As IntPtr
    Public Declare Function sym_diff Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal n As Integer, ByVal var As IntPtr) As IntPtr

    Public Declare Function sym_createSO3ByAxis Lib ".\Calculator\MathLib.dll" (ByVal var As IntPtr, ByVal axis As Byte) As IntPtr

    Public Declare Sub sym_getDataDim Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByRef outDim As Integer)
    Public Declare Function sym_replaceSym Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByRef src As IntPtr, ByRef dst As IntPtr, ByRef isSym As Byte, ByVal num As Integer) As IntPtr
    Public Declare Function sym_getRowCol Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal index As Integer, ByVal isRow As Byte) As IntPtr
    Public Declare Function sym_cloneMatrix2d Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr) As IntPtr

    Public Declare Function sym_taylor Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal x As IntPtr, ByVal v As Double, ByVal n As Integer) As IntPtr

    ''' <summary>
    ''' Symbol addresses come back as UInt64 values in a caller-supplied array of n slots. They can
    ''' be converted to IntPtr handles for other sym_* calls.
    ''' </summary>
    Public Declare Function sym_getAllBaseSym Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal row As Int32, ByVal col As Int32, ByRef symAddress As UInt64, ByVal n As Int32) As Integer
    Public Declare Function sym_calcExpressValue Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal row As Int32, ByVal col As Int32) As Double
    Public Declare Function sym_getBaseSymValue Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr) As Double
    Public Declare Function sym_isLineExpress Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal row As Int32, ByVal col As Int32) As Byte
    Public Declare Function sym_isQuadExpress Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal row As Int32, ByVal col As Int32) As Byte
    Public Declare Function sym_getLineExpress Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByVal row As Int32, ByVal col As Int32, ByRef symAddress As UInt64, ByRef outK As Double) As Int32

    Public Declare Sub sym_freeMatrix2d Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr)
    Public Declare Function sym_write Lib ".\Calculator\MathLib.dll" () As Int32
    Public Declare Sub sym_read Lib ".\Calculator\MathLib.dll" (ByRef bt As Byte, ByVal n As Int32)
    Public Declare Sub sym_getDataStr Lib ".\Calculator\MathLib.dll" (ByRef bt As Byte)
    Public Declare Function sym_getMatrixID Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr) As Int32
    Public Declare Function sym_getMatrixByID Lib ".\Calculator\MathLib.dll" (ByVal id As Int32) As IntPtr

    Public Declare Function sym_diffVector Lib ".\Calculator\MathLib.dll" (ByVal a As IntPtr, ByVal x As IntPtr) As IntPtr

    Public Declare Sub filterByConvFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByRef weight As Double, ByVal winSize As Integer)
    Public Declare Sub filterBySquaredFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByVal winSize As Integer)

    Public Declare Sub filterByMaxFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByVal winSize As Integer)
    Public Declare Sub filterByMinFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByVal winSize As Integer)
    Public Declare Sub filterByMeanFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByVal winSize As Integer)
    Public Declare Sub filterByMeanSquaredFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByVal winSize As Integer)
    Public Declare Sub filterByMedianFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByVal winSize As Integer)
    Public Declare Sub filterBySqrtFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByVal winSize As Integer)

    Public Declare Sub filterByHardLimitFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByVal limitAmp As Double, ByVal zero As Double)
    Public Declare Sub filterByLimitAmpFilter Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal n As Int32, ByVal limitAmp As Double)
    Public Declare Sub filterByNLSM Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal xSize As Integer, ByVal weightSize As Integer, ByVal iterNum As Integer, ByVal mu As Double, ByVal split As Integer)
    Public Declare Sub filterByEKF Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal xSize As Integer, ByVal a As Double, ByVal b As Double, ByVal h As Double, ByVal q As Double, ByVal r As Double)
    Public Declare Sub filterBySavitzkyGolay Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal xSize As Integer, ByVal a As Double, ByVal n As Integer, ByVal m As Integer)
    Public Declare Sub filterByRadialFun Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByVal xSize As Integer, ByVal halfWinSize As Integer, ByVal a As Double, ByVal tp As Byte)
    Public Declare Sub optFun_setVar Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef var As Double)
    Public Declare Sub optFun_setRange Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByVal minVar As Double, ByVal maxVar As Double)
    Public Declare Sub optFun_getRangeVar Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef outMin As Double, ByRef outMax As Double)
    Public Declare Sub optFun_getInitOptVar Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef outVar As Double)
    Public Declare Sub optFun_autoRange Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr)
    Public Declare Sub optFun_setOptVarRange Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef vmin As Double, ByRef vmax As Double, ByRef Index As Integer, ByVal num As Integer, ByVal tp As Byte)

    Public Declare Function optFun_getResult Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByVal outStr As IntPtr, ByVal inStrSize As Integer) As Integer
    Public Declare Function optFun_setAllParam Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef inParam As Double, ByVal n As Integer) As Integer
    Public Declare Function optFun_getAllParam Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef outParam As Double, ByVal n As Integer) As Integer

    Public Declare Sub optFun_calcExpress Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef t As Double, ByVal n As Integer, ByRef dy As Double)
    Public Declare Sub optFun_calcFirstDiff Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef t As Double, ByVal n As Integer, ByRef dy As Double)
    Public Declare Sub optFun_calcSecondDiff Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef t As Double, ByVal n As Integer, ByRef dy As Double)

    Public Declare Function optFun_getLatexInfo Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByVal outStr As IntPtr, ByVal inStrSize As Integer) As Integer
    Public Declare Function optFun_getCurrentInfo Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByVal outStr As IntPtr, ByVal inStrSize As Integer) As Integer
    Public Declare Function optFun_getVarSize Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr) As Integer

    Public Declare Function optFun_calcError Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr) As Double
    Public Declare Sub optFun_setData Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByRef data As Double, ByVal row As Integer, ByVal col As Integer)
    Public Declare Sub optFun_setConstFlag Lib ".\Calculator\MathLib.dll" (ByVal f As IntPtr, ByVal flag As Byte)
    Public Declare Function optFun_createVibration Lib ".\Calculator\MathLib.dll" (ByVal n1 As Int32, ByVal n2 As Int32, ByVal n3 As Int32, ByVal n4 As Int32, ByVal n5 As Int32, ByVal n6 As Int32) As IntPtr
    Public Declare Function data_lineSpace Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal s As Double, ByVal e As Double, ByVal n As Int32, ByVal isEnd As Byte) As Byte
    Public Declare Sub data_segmentCount Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByVal xSize As Integer, ByVal n As Int32, ByRef outX As Double, ByRef outN As Double)

    Public Declare Function poly_calcLegendrePoly Lib ".\Calculator\MathLib.dll" (ByVal n As Int32, ByVal x As Double) As Double
    Public Declare Function poly_calcLegendrePolyParams Lib ".\Calculator\MathLib.dll" (ByVal n As Int32, ByRef a As Double) As Byte

    Public Declare Function lineEqu_solveEquBySylvester Lib ".\Calculator\MathLib.dll" (ByRef a As Double, ByRef b As Double, ByRef c As Double, ByVal m As Integer, ByVal n As Integer, ByRef x As Double) As Double
    Public Declare Sub matrixSchur Lib ".\Calculator\MathLib.dll" (ByRef src As Double, ByRef outT As Double, ByRef outU As Double, ByVal n As Integer)

    Public Declare Sub data_Shift Lib ".\Calculator\MathLib.dll" (ByRef src As Double, ByRef dst As Double, ByVal n As Int32)
    Public Declare Sub data_calcDataDiffBySameDh Lib ".\Calculator\MathLib.dll" (ByRef y As Double, ByVal h As Double, ByRef dy As Double, ByVal n As Int32)
    Public Declare Sub data_calcDataDiffByUnSameDh Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByRef dy As Double, ByVal n As Int32)
    Public Declare Sub data_calcDataDiffByPiecePoly Lib ".\Calculator\MathLib.dll" (ByRef x As Double, ByRef y As Double, ByRef dy As Double, ByVal n As Int32)

    Public Declare Sub data_InvShift Lib ".\Calculator\MathLib.dll" (ByRef src As Double, ByRef dst As Double, ByVal n As Int32)
    Public Declare Sub data_Detrend Lib ".\Calculator\MathLib.dll" (ByRef src As Double, ByRef dst As Double, ByVal dataSize As Integer, ByVal n As Int32)
    Public Declare Sub data_Integral Lib ".\Calculator\MathLib.dll" (ByRef src As Double, ByRef dst As Double, ByVal w As Double, ByVal dataSize As Int32, ByVal n As Int32)

    ''' <summary>
    ''' Square-matrix routines: src holds n*n Doubles in row-major order, and invSrc needs room for
    ''' n*n values. matrixRank alone takes m and n, for a rectangular matrix.
    ''' </summary>
    Public Declare Sub matrixInverse Lib ".\Calculator\MathLib.dll" (ByRef src As Double, ByRef invSrc As Double, ByVal n As Int32)
    Public Declare Function matrixDet Lib ".\Calculator\MathLib.dll" (ByRef src As Double, ByVal n As Int32) As Double
    Public Declare Function matrixRank Lib ".\Calculator\MathLib.dll" (ByRef src As Double, ByVal m As Integer, ByVal n As Int32) As Int32
    Public Declare Sub matrixEig Lib ".\Calculator\MathLib.dll" (ByRef a As Double, ByVal n As Int32, ByRef value As Double, ByRef real As Double, ByRef imag As Double)

    ''' <summary>
    ''' specialEqu_create returns the handle that the addA to addD and setG calls take with m×n
    ''' Double blocks before specialEqu_solve writes into x.
    ''' </summary>
    Public Declare Function specialEqu_create Lib ".\Calculator\MathLib.dll" () As IntPtr
    Public Declare Sub specialEqu_addA Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByRef x As Double, ByVal m As Integer, ByVal n As Integer)
    Public Declare Sub specialEqu_addB Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByRef x As Double, ByVal m As Integer, ByVal n As Integer)
    Public Declare Sub specialEqu_addC Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByRef x As Double, ByVal m As Integer, ByVal n As Integer)
    Public Declare Sub specialEqu_addD Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByRef x As Double, ByVal m As Integer, ByVal n As Integer)
    Public Declare Sub specialEqu_setG Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByRef x As Double, ByVal m As Integer, ByVal n As Integer)
    Public Declare Function specialEqu_solve Lib ".\Calculator\MathLib.dll" (ByVal obj As IntPtr, ByRef x As Double) As Byte

    ''' <summary>
    ''' Copies a 2-D Double array into dst through the native apiFun_Copy. dst is reallocated only
    ''' when its total size or its row count differs from src. src must hold at least one element,
    ''' since src(0, 0) gives the library its start address.
    ''' </summary>
    Public Sub Copy(ByRef src As Double(,), ByRef dst As Double(,))
        Dim row As Integer = src.GetLength(0)
        ' Example: src is 3×4 (Length 12, row 3). A 4×3 dst has the same Length but 4 rows, so it
        ' is replaced by a new 3×4 array with upper bounds (2, 3). Because dst is ByRef, the
        ' caller's variable receives the new array.
        If dst.Length <> src.Length Or dst.GetLength(0) <> row Then
            Dim col As Integer = src.Length \ row
            row -= 1
            col -= 1
            ReDim dst(row, col)
        End If

        ' The library copies src.Length contiguous Doubles from the first element of src to the
        ' first element of dst. The resize above guarantees that dst holds that many.
        apiFun_Copy(src(0, 0), src.Length, dst(0, 0))
    End Sub
    ''' <summary>
    ''' Runs x through a FIR filter whose coefficients are h, using a fresh ClassFIR on each call,
    ''' and returns the output array y.
    ''' </summary>
    Public Function DataFilterByFIR(ByRef x As Double(,), ByRef h As Double(,)) As Double(,)
        Dim fir As New ClassFIR
        Dim y(0, 0) As Double

        ' The sampling frequency is set from the two sizes alone: 100 samples in x and 11
        ' coefficients in h give 111. y starts as a 1×1 array and holds whatever fir.Filter leaves
        ' in it.
        fir.SetSamplingFrequency(x.Length + h.Length)
        fir.SetCoefficient(h)
        fir.Filter(x, y)

        Return y
    End Function
    ''' <summary>
    ''' Counts the non-empty lines of a UTF-8 text file after removing spaces, tabs and carriage
    ''' returns, so whitespace-only lines vanish and runs of blank lines merge. Comment lines are
    ''' counted like code.
    ''' </summary>
    Private Function CountCodeLineByFile(ByRef f As String) As Integer
        Dim s As String = My.Computer.FileSystem.ReadAllText(f, System.Text.Encoding.UTF8).Replace(" ", "").Replace(vbTab, "").Replace(vbCr, "")
        Dim re As New Regex("\n{2,}")

        ' Two or more line feeds in a row collapse to one, which drops blank lines. Example: "a\n
        ' \n\nb\n" becomes "a\n\n\nb\n" after stripping and "a\nb\n" here, which counts as 2.
        s = re.Replace(s, vbLf)
        If s.Length = 0 Then
            Return 0
        End If

        ' A trailing line feed leaves an empty last piece after Split, and that piece is
        ' subtracted; without one, every piece counts as a line. A text that starts with a blank
        ' line keeps one leading line feed, and that empty first piece is counted. A file made
        ' only of blank lines reduces to one line feed and counts as 1.
        If s.EndsWith(vbLf) = True Then
            Dim arrayStr() As String

            arrayStr = s.Split(vbLf)
            Return arrayStr.Count - 1
        End If

        Return s.Split(vbLf).Count
    End Function
    ''' <summary>
    ''' Recursively sums line counts. Each subdirectory is walked before the files of the current
    ''' directory. A file is counted when its lower-cased full path ends with an extension that
    ''' belongs to tp.
    ''' </summary>
    Private Function CountCodeLineByDirectory(ByRef dir As String, tp As CodeType_E) As Integer
        Dim count As Integer = 0

        For Each d As String In My.Computer.FileSystem.GetDirectories(dir)
            count += CountCodeLineByDirectory(d, tp)
        Next

        For Each f As String In My.Computer.FileSystem.GetFiles(dir)
            Dim s_ext As String = f.ToLower

            Select Case tp
                Case CodeType_E.C_E
                    ' C_E accepts four extensions: .c, .cpp, .h and .hpp. The test runs on the
                    ' lower-cased path, so "MAIN.CPP" qualifies.
                    If s_ext.EndsWith(".c") = True Or s_ext.EndsWith(".cpp") = True Or s_ext.EndsWith(".h") = True Or s_ext.EndsWith(".hpp") = True Then
                        count += CountCodeLineByFile(f)
                    End If
                Case CodeType_E.VB_E
                    If s_ext.EndsWith(".vb") = True Then
                        count += CountCodeLineByFile(f)
                    End If
                Case CodeType_E.CShape_E
                    If s_ext.EndsWith(".cs") = True Then
                        count += CountCodeLineByFile(f)
                    End If
                Case CodeType_E.Python_E
                    If s_ext.EndsWith(".py") = True Then
                        count += CountCodeLineByFile(f)
                    End If
                Case CodeType_E.Matlab_E
                    If s_ext.EndsWith(".m") = True Then
                        count += CountCodeLineByFile(f)
                    End If
                Case CodeType_E.Java_E
                    If s_ext.EndsWith(".java") = True Then
                        count += CountCodeLineByFile(f)
                    End If
                ' Max_E, and any other value without a case, counts every file whatever its
                ' extension.
                Case Else
                    count += CountCodeLineByFile(f)
            End Select
        Next

        Return count
    End Function
    ''' <summary>
    ''' Entry point for counting lines. A file path is counted directly and ignores tp. A directory
    ''' is counted recursively using tp. An empty string opens a folder picker. A path that is
    ''' neither a file nor a directory, or a cancelled picker, yields 0.
    ''' </summary>
    Public Function CountCodeLine(obj As String, tp As CodeType_E) As Integer
        If My.Computer.FileSystem.FileExists(obj) = True Then
            Return CountCodeLineByFile(obj)
        ElseIf My.Computer.FileSystem.DirectoryExists(obj) = True Then
            Return CountCodeLineByDirectory(obj, tp)
        ElseIf obj = "" Then
            ' ShowDialog needs an STA thread, such as the UI thread, so this branch must not run
            ' on a worker thread.
            Dim dialog As New System.Windows.Forms.FolderBrowserDialog

            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                With dialog
                    Return CountCodeLineByDirectory(.SelectedPath, tp)
                End With
            End If
        End If

        Return 0
    End Function
    ''' <summary>
    ''' Fills existing matrices in place, in list order, from a headerless file of raw 8-byte
    ''' Doubles. Shapes come from the matrices themselves, so the caller must know the layout, as
    ''' written by SaveDataToBin with the same isRow. Returns False if the file cannot be opened or
    ''' if any exception occurs while reading. Matrices read before the failure keep their new
    ''' values.
    ''' </summary>
    Public Function ReadDataFromBin(f As String, ByRef vecListM As List(Of Matrix), ByRef vecSize As List(Of Integer), Optional isRow As Boolean = True) As Boolean
        Dim fs As FileStream = Nothing

        Try
            ' FileShare.ReadWrite lets other processes keep the file open for reading or writing
            ' while this one reads it.
            fs = New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Catch ex As Exception
            Return False
        End Try

        Dim row, col, maxRow, maxCol As Integer
        Dim buff(7) As Byte

        Try
            For i As Integer = 0 To vecListM.Count - 1
                Dim m As Matrix = vecListM(i)

                If m Is Nothing Then
                    'Matrix对象为Nothing时，需要根据vecSize跳过指定的字节数
                    maxRow = vecSize(i)
                    ' The seek distance is in bytes, not values: skipping a 2×3 block written by
                    ' SaveDataToBin needs vecSize(i) = 48. vecSize is indexed in step with
                    ' vecListM and is only read for Nothing entries.
                    fs.Seek(maxRow, SeekOrigin.Current)
                    Continue For
                End If

                ' The row count comes from m.m and the column count from the element total: 12
                ' elements with m.m = 3 give maxRow 2 and maxCol 3.
                maxRow = m.m - 1
                maxCol = m.K1.Length \ m.m - 1

                ' isRow picks the order of values in the file. For a 2×2 matrix, row order reads
                ' (0,0), (0,1), (1,0), (1,1), and column order reads (0,0), (1,0), (0,1), (1,1).
                ' BitConverter uses the machine's byte order, which is little-endian on x86 and
                ' x64.
                If isRow = True Then
                    For row = 0 To maxRow
                        For col = 0 To maxCol
                            fs.Read(buff, 0, 8)
                            m.K1(row, col) = BitConverter.ToDouble(buff, 0)
                        Next
                    Next
                Else
                    For col = 0 To maxCol
                        For row = 0 To maxRow
                            fs.Read(buff, 0, 8)
                            m.K1(row, col) = BitConverter.ToDouble(buff, 0)
                        Next
                    Next
                End If
            Next

            fs.Close()

            Return True
        Catch ex As Exception
            fs.Close()

            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes matrices and ClassData2d objects back to back as raw 8-byte Doubles, in list order,
    ''' with no header or sizes. A True key means the value is a Matrix, and False means a
    ''' ClassData2d; a value of another type fails the CType and throws. Returns False only when the
    ''' file cannot be created. Errors during writing propagate to the caller.
    ''' </summary>
    Public Function SaveDataToBin(f As String, vecData As List(Of KeyValuePair(Of Boolean, Object)), Optional isRow As Boolean = True) As Boolean
        Dim fs As FileStream = Nothing

        Try
            ' FileMode.Create replaces any existing file, so its earlier content is lost even if
            ' writing fails later.
            fs = New FileStream(f, FileMode.Create)
        Catch ex As Exception
            Return False
        End Try

        Dim row, col, maxRow, maxCol As Integer
        Dim buff() As Byte
        Dim tmp(0) As Double

        buff = New Byte(7) {}

        For Each kvp As KeyValuePair(Of Boolean, Object) In vecData
            If kvp.Key = True Then
                ' Matrix entries are written with the same indexing that ReadDataFromBin uses. A
                ' file saved and then read with the same isRow and the same shapes restores the
                ' values.
                Dim m As Matrix = CType(kvp.Value, Matrix)
                maxRow = m.m - 1
                maxCol = m.K1.Length \ m.m - 1

                If isRow = True Then
                    For row = 0 To maxRow
                        For col = 0 To maxCol
                            buff = BitConverter.GetBytes(m.K1(row, col))
                            fs.Write(buff, 0, 8)
                        Next
                    Next
                Else
                    For col = 0 To maxCol
                        For row = 0 To maxRow
                            buff = BitConverter.GetBytes(m.K1(row, col))
                            fs.Write(buff, 0, 8)
                        Next
                    Next
                End If
            Else
                Dim m As ClassData2d = CType(kvp.Value, ClassData2d)

                ' For ClassData2d, Width is treated as the row count and Height as the column
                ' count. A Width of 4 and a Height of 3 writes 4 rows of 3 values when isRow is
                ' True.
                maxRow = m.Width - 1
                maxCol = m.Height - 1

                If isRow = True Then
                    ' tmp is shared across the list and only grows. It is sized here to hold at
                    ' least one row (Height values), or below to hold one column (Width values).
                    ' Slots beyond maxCol or maxRow are not written to the file.
                    If maxCol + 1 > tmp.Length Then
                        ReDim tmp(maxCol)
                    End If

                    For row = 0 To maxRow
                        m.GetDataByRow(row, tmp)

                        For col = 0 To maxCol
                            buff = BitConverter.GetBytes(tmp(col))
                            fs.Write(buff, 0, 8)
                        Next
                    Next
                Else
                    If maxRow + 1 > tmp.Length Then
                        ReDim tmp(maxRow)
                    End If

                    For col = 0 To maxCol
                        m.GetDataByCol(col, tmp)

                        For row = 0 To maxRow
                            buff = BitConverter.GetBytes(tmp(row))
                            fs.Write(buff, 0, 8)
                        Next
                    Next
                End If
            End If
        Next

        fs.Close()

        Return True
    End Function
    ''' <summary>
    ''' Sends bytes to an IPv4 address and port over TCP and returns one reply. The result pairs a
    ''' message with data. On success the key is an empty string and the value holds the reply
    ''' bytes, or Nothing if the stream cannot be read. On any failure the key holds a message and
    ''' the value is Nothing. t is used as both the send and receive timeout, in milliseconds.
    ''' </summary>
    Public Function SendDataByTCP(address As String, t As Int32, data() As Byte) As KeyValuePair(Of String, Byte())
        Dim re As New Regex("\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}:\d{1,6}")
        Dim retData() As Byte

        address = address.Replace(" ", "")
        If address.Length < 8 Or address.Length <> re.Match(address).Length Then
            Return New KeyValuePair(Of String, Byte())("访问链接有误", Nothing)
        End If

        Dim p() As String = address.Split(":")

        ' The client is closed on every way out, which also closes its stream and socket.
        Dim tcp As System.Net.Sockets.TcpClient = Nothing
        Try
            tcp = New System.Net.Sockets.TcpClient
            tcp.ReceiveTimeout = t
            tcp.SendTimeout = t
            ' The port text is at most six digits, so CInt cannot overflow. A value above 65535
            ' makes Connect throw, and the Catch turns that into a message. A timeout of 0 leaves
            ' the socket waiting without limit.
            tcp.Connect(p(0), CInt(p(1)))
            If tcp.Connected = False Then
                Return New KeyValuePair(Of String, Byte())("网络连接失败", Nothing)
            End If

            Dim ns As System.Net.Sockets.NetworkStream = tcp.GetStream

            ns.Write(data, 0, data.Length)
            If ns.CanRead = True Then
                Dim offset As Integer

                ReDim retData(0)
                ReDim retData(100000)

                ' Only one Read is made, into a 100001-byte buffer. The reply is whatever that
                ' call delivers, which may be only the first part of a longer answer.
                offset = ns.Read(retData, 0, retData.Length)
                ' offset is the number of bytes actually read. A peer that closes without sending
                ' gives 0, and ReDim Preserve retData(-1) then produces an empty array.
                ReDim Preserve retData(offset - 1)
                Return New KeyValuePair(Of String, Byte())("", retData)
            Else
                Return New KeyValuePair(Of String, Byte())("", Nothing)
            End If
        Catch ex As Exception
            Return New KeyValuePair(Of String, Byte())(ex.Message, Nothing)
        Finally
            If tcp IsNot Nothing Then tcp.Close()
        End Try
    End Function
    ''' <summary>
    ''' Sends one HTTP request and reads the whole response body. links must be an http or https
    ''' URI, since the result of WebRequest.Create is assigned to an HttpWebRequest. t is the
    ''' request timeout in milliseconds, and method is used as given. The returned pair has an empty
    ''' key and the body bytes on success, or an error message and Nothing on failure.
    ''' </summary>
    Public Function SendDataToWeb(links As String, method As String, t As Integer, ByRef data() As Byte) As KeyValuePair(Of String, Byte())
        Try
            Dim v As System.Net.HttpWebRequest = System.Net.WebRequest.Create(links)
            Dim resp As System.Net.HttpWebResponse
            Dim st As Stream
            Dim m As MemoryStream

            v.Timeout = t
            v.Method = method 'POST

            ' A body is written only when data is not Nothing. With GET or HEAD the framework
            ' rejects a request stream, so callers must pass Nothing for those methods.
            If data IsNot Nothing Then
                st = v.GetRequestStream
                st.Write(data, 0, data.Length)
                st.Close()
            End If

            ' GetResponse throws for non-success status codes and for network errors. The Catch
            ' below returns the exception message in those cases.
            resp = v.GetResponse
            st = resp.GetResponseStream
            If st.CanRead = False Then
                resp.Close()
                Return New KeyValuePair(Of String, Byte())("无返回数据", Nothing)
            End If

            m = New MemoryStream
            ' CopyTo reads until the response stream ends, so the full body is buffered in memory.
            st.CopyTo(m)
            resp.Close()

            Return New KeyValuePair(Of String, Byte())("", m.ToArray)
        Catch ex As Exception
            ' An exception with an empty message still yields a non-empty key, so callers can
            ' detect success by testing for an empty key.
            If ex.Message <> "" Then
                Return New KeyValuePair(Of String, Byte())(ex.Message, Nothing)
            Else
                Return New KeyValuePair(Of String, Byte())("访问出错", Nothing)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Builds, but does not show, a simple browser window. It has an address box, three buttons and
    ''' a WebBrowser, takes its size and icon from FormNumber, and starts loading link before
    ''' returning. The buttons find their browser and address box by scanning the form's controls,
    ''' so the form must hold one WebBrowser and one TextBox.
    ''' </summary>
    Public Function NewWebForm(link As String) As Form
        Dim f As New Form
        Dim t As New TextBox
        Dim b1, b2 As New Button
        Dim b3 As New Button
        Dim w As New WebBrowser

        f.Width = FormNumber.Width
        f.Height = FormNumber.Height
        f.Icon = FormNumber.Icon
        f.Text = "浏览器"

        t.Left = 6
        t.Top = 6
        t.Font = New Font(FormNumber.Font.FontFamily.Name, 12.0F, FormNumber.Font.Style)
        t.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        t.Text = link
        t.Height = 36
        f.Controls.Add(t)

        b3.Font = t.Font
        b3.Top = t.Top
        b3.Text = "访问"
        b3.Width = 86
        b3.Height = t.Height
        ' The navigate button is placed at the right edge: Left = form width - 86 - 12. With an
        ' 800-pixel form that is 702. The other two buttons then go at 610 and 518, each 92 pixels
        ' further left (86 wide plus a 6-pixel gap).
        b3.Left = f.Width - b3.Width - t.Left * 2
        b3.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        f.Controls.Add(b3)
        AddHandler b3.Click, AddressOf ButtonWeb_Click

        t.Width = b3.Left - t.Left - t.Left

        b1.Font = b3.Font
        b1.Top = b3.Top
        b1.Text = "上一页"
        b1.Width = b3.Width
        b1.Height = b3.Height
        b1.Left = b3.Left - b1.Width - 6
        b1.Anchor = b3.Anchor
        f.Controls.Add(b1)
        AddHandler b1.Click, AddressOf ButtonGoBack_Click

        b2.Font = b3.Font
        b2.Top = b3.Top
        b2.Text = "下一页"
        b2.Width = b3.Width
        b2.Height = b3.Height
        b2.Left = b1.Left - b2.Width - 6
        b2.Anchor = b3.Anchor
        f.Controls.Add(b2)
        AddHandler b2.Click, AddressOf ButtonGoForward_Click

        ' The final address-box width ends 6 pixels before the leftmost button: 518 - 6 - 6 = 506
        ' in the 800-pixel example. This replaces the width set earlier.
        t.Width = b2.Left - t.Left - 6

        w.ScriptErrorsSuppressed = True
        w.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom Or AnchorStyles.Top
        ' The browser starts below the address box with the same 6-pixel margins (6 + 36 + 6 =
        ' 48). Being anchored on all four sides, it grows and shrinks with the form.
        w.Top = t.Top + t.Height + t.Top
        w.Left = t.Left
        w.Width = f.Width - t.Left
        w.Height = f.Height - w.Top
        ' Popups are intercepted by WebNewWindow, which keeps them in this same browser.
        AddHandler w.NewWindow, AddressOf WebNewWindow
        f.Controls.Add(w)

        ' Calling the click handler directly loads link right away. This works only because the
        ' button, text box and browser were all added to f above, since the handler reaches them
        ' through bt.Parent.
        ButtonWeb_Click(b3, Nothing)

        Return f
    End Function
    ''' <summary>
    ''' Loads the address in the text box into the browser that shares the button's parent. Controls
    ''' are matched by the text of their type name, and if several qualify, the last one found wins.
    ''' </summary>
    Private Sub ButtonWeb_Click(bt As Button, e As EventArgs)
        Dim link As String = ""
        Dim web As WebBrowser = Nothing

        For Each obj As Object In bt.Parent.Controls
            Dim s As String = obj.GetType.ToString

            If s.IndexOf("WebBrowser") <> -1 Then
                web = CType(obj, WebBrowser)
            ElseIf s.IndexOf("TextBox") <> -1 Then
                link = obj.Text
            End If
        Next

        web.Navigate(link)
    End Sub
    ''' <summary>
    ''' Goes back one page in the first WebBrowser among the button's siblings, doing nothing if
    ''' there is no history. ButtonGoForward_Click below does the same for the forward direction.
    ''' </summary>
    Private Sub ButtonGoBack_Click(bt As Button, e As EventArgs)
        For Each obj As Object In bt.Parent.Controls
            If obj.GetType.ToString.IndexOf("WebBrowser") <> -1 Then
                With CType(obj, WebBrowser)
                    If .CanGoBack = True Then .GoBack()
                End With

                Return
            End If
        Next
    End Sub
    Private Sub ButtonGoForward_Click(bt As Button, e As EventArgs)
        For Each obj As Object In bt.Parent.Controls
            If obj.GetType.ToString.IndexOf("WebBrowser") <> -1 Then
                With CType(obj, WebBrowser)
                    If .CanGoForward = True Then .GoForward()
                End With

                Return
            End If
        Next
    End Sub
    ''' <summary>
    ''' Splits s on commas but keeps commas that sit inside parentheses, so "f(a,b),c" yields
    ''' "f(a,b)" and "c". Pieces are rejoined while the running count of '(' minus ')' is nonzero.
    ''' Returns Nothing when the parentheses are unbalanced at the end or when a group closes before
    ''' it opens. Empty pieces are kept, so "a,,b" gives three items.
    ''' </summary>
    Public Function SplitExpressVar(ByRef s As String) As String()
        Dim w As String() = s.Split(",")

        ' Text without a comma is returned as a single item with no parenthesis check, so "f(a"
        ' comes back unchanged.
        If w.Length = 1 Then
            Return w
        End If

        Dim ss As New System.Text.StringBuilder
        Dim retVec As New List(Of String)
        Dim cou As Integer = 0 '括号计数
        Dim bl As Boolean = False
        Dim pos1, pos2 As Integer
        Dim ret1, ret2, ret3 As Integer

        pos2 = -1
        For Each s In w
            pos1 = -1
            ret2 = -1
            ret3 = -1

            ' pos1 ends at the last '(' in this piece, and ret2, set only while a new group is
            ' starting, marks the first one. The loop below does the same for ')' with pos2 and
            ' ret3. cou carries across pieces, and that is what joins them.
            Do
                ret1 = s.IndexOf("(", pos1 + 1)
                If ret1 = -1 Then
                    Exit Do
                End If

                If bl = False And ret2 = -1 Then
                    ret2 = ret1
                End If

                pos1 = ret1
                cou += 1
            Loop

            pos2 = -1
            Do
                ret1 = s.IndexOf(")", pos2 + 1)
                If ret1 = -1 Then
                    Exit Do
                End If

                If bl = False And ret3 = -1 Then
                    ret3 = ret1
                End If

                pos2 = ret1
                cou -= 1
            Loop

            ' When a continued group closes in this piece, its last '(' must not come after its
            ' last ')'. For example, "f(a,))(" gives the piece "))(", which brings the count back
            ' to zero with a '(' last, so it returns Nothing.
            If (bl = True) And (cou = 0) Then
                If pos1 > pos2 Then
                    Return Nothing
                End If
            End If

            ' A piece that starts a new group and contains any parenthesis must contain a '(', and
            ' its first ')' may not come before its first '('. So "a),b" and "x,)a(b" both return
            ' Nothing.
            If (bl = False) AndAlso (Not ((ret2 = -1) And (ret3 = -1))) Then
                If (ret2 = -1) Then
                    Return Nothing
                End If

                If ((Not (ret3 = -1)) And (ret3 < ret2)) Then
                    Return Nothing
                End If
            End If

            If bl = True Then
                ss.Append(",")
            End If

            ss.Append(s)

            ' A zero count closes the group: the text gathered so far, including the commas put
            ' back above, becomes one result item.
            If cou = 0 Then
                retVec.Add(ss.ToString)
                ss.Clear()
                bl = False
            Else
                bl = True
            End If
        Next

        ' A group still open after the last piece, as in "f(a,b", means unbalanced input and gives
        ' Nothing.
        If cou <> 0 Then
            Return Nothing
        End If

        Return retVec.ToArray
    End Function
    ''' <summary>
    ''' Cancels the popup and loads its target in the same browser. The target is taken from
    ''' StatusText, the link shown in the status bar at that moment. If that text is empty or not an
    ''' absolute URI, the popup is dropped and the page stays.
    ''' </summary>
    Private Sub WebNewWindow(web As WebBrowser, e As System.ComponentModel.CancelEventArgs)
        e.Cancel = True
        Dim u As Uri = Nothing
        If Uri.TryCreate(web.StatusText, UriKind.Absolute, u) Then web.Url = u
    End Sub
    ''' <summary>
    ''' Returns the singular values of p as a column matrix computed by matrixSingularValues. A 3×2
    ''' input gets a buffer of min(3, 2) = 2 values. The count the library returns can trim that
    ''' buffer further, and a count of 0 gives Nothing. p must hold at least one element, since p(0,
    ''' 0) is passed as the start address.
    ''' </summary>
    Public Function SvdValue(ByRef p As Double(,)) As Double(,)
        Dim row As Integer = p.GetLength(0)
        Dim col As Integer = CInt(p.Length / row)
        Dim vec(0) As Double

        If row > col Then ReDim vec(col - 1) Else ReDim vec(row - 1)

        Dim len As Integer = matrixSingularValues(p(0, 0), row, col, vec(0))
        Dim ret(,) As Double

        If len = 0 Then Return Nothing
        If vec.Length > len Then ReDim Preserve vec(len - 1)
        ReDim ret(vec.Length - 1, 0)
        ' Copy1DTo2D fills the len×1 result, one value per row.
        Copy1DTo2D(vec, vec.Length, ret)

        Return ret
    End Function
    ''' <summary>
    ''' Copies files from one directory to another and returns an empty string on success, or a
    ''' message naming the problem. With an empty fileList, every top-level file is copied.
    ''' Otherwise fileList names a UTF-8 text file listing the names to copy.
    ''' </summary>
    Public Function FileCopyByList(srcFileDir As String, dstFileDir As String, fileList As String) As String
        If My.Computer.FileSystem.DirectoryExists(srcFileDir) = False Then
            Return "目录不存在:" & srcFileDir
        End If

        If My.Computer.FileSystem.DirectoryExists(dstFileDir) = False Then
            ' A failed create is ignored here, because the existence check just below reports it
            ' as a message instead.
            Try
                My.Computer.FileSystem.CreateDirectory(dstFileDir)
            Catch ex As Exception
            End Try
        End If
        If My.Computer.FileSystem.DirectoryExists(dstFileDir) = False Then
            Return "目录不存在:" & dstFileDir
        End If

        ' A trailing backslash is added so that names can be appended directly: "src" plus "a.txt"
        ' becomes "src\a.txt".
        If srcFileDir.EndsWith("\") = False Then
            srcFileDir &= "\"
        End If

        If dstFileDir.EndsWith("\") = False Then
            dstFileDir &= "\"
        End If

        If fileList = "" Then
            ' Subdirectories are not copied. CopyFile here does not overwrite, so an existing
            ' target file raises an IOException. That exception is not caught in this branch and
            ' reaches the caller.
            For Each file As String In My.Computer.FileSystem.GetFiles(srcFileDir)
                My.Computer.FileSystem.CopyFile(file, dstFileDir & My.Computer.FileSystem.GetFileInfo(file).Name)
            Next

            Return ""
        End If

        If My.Computer.FileSystem.FileExists(fileList) = False Then
            Return "文件不存在:" & fileList
        End If

        ' All spaces and carriage returns are stripped, and line feeds become commas, so names may
        ' be separated by newlines, commas or both. A name containing spaces is looked up without
        ' them, so "my file.txt" is sought as "myfile.txt".
        Dim array() As String = My.Computer.FileSystem.ReadAllText(fileList, System.Text.Encoding.UTF8).Replace(" ", "").Replace(vbCr, "").Replace(vbLf, ",").Split(",")
        Dim count As Integer = 0

        For Each v As String In array
            If v = "" Then Continue For

            Dim orgF As String = srcFileDir & v

            ' Listed names that are missing from the source directory are skipped silently. A copy
            ' that throws, for example because the target already exists, is also skipped and not
            ' counted.
            If My.Computer.FileSystem.FileExists(orgF) = False Then Continue For

            Try
                My.Computer.FileSystem.CopyFile(orgF, dstFileDir & v)
                count += 1
            Catch ex As Exception
            End Try
        Next

        ' The only failure this loop reports is copying nothing at all; a partial copy still
        ' returns an empty string.
        If count = 0 Then Return "没有任何文件被复制"

        Return ""
    End Function
End Module

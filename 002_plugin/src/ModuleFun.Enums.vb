' Declares the ModuleFun module's shared enumerations and small types: byte-sized codes that
' select a numeric or special function, special matrix kinds, solver outcome states, a
' window-enumeration style callback delegate and a private key-plus-array record. Every enum fixes
' its numbers explicitly, so any stored or compared code depends on the values rather than the
' member order.
Imports MathSwordDraw.DrawCurve
Imports c_int = System.Int32
Imports c_int64 = System.Int64
Imports c_uint = System.UInt32

Imports System.Runtime.InteropServices

Partial Public Module ModuleFun
    ''' <summary>
    ''' Sequential layout keeps key before v; v is an array reference, so copying a TmpData_S shares
    ''' the same array elements.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential)>
    Private Structure TmpData_S
        Dim key As Double
        Dim v As Double()
    End Structure

    ''' <summary>
    ''' Backed by Byte, so codes must stay within 0 to 255; values are explicit and not contiguous,
    ''' so range checks or loops over the numbers must not assume a dense sequence.
    ''' </summary>
    Public Enum CalFunType_E As Byte
        Abs_E = 0
        Sin_E = 1
        Cos_E = 2
        Tan_E = 3
        Cot_E = 4
        aSin_E = 5
        aCos_E = 6
        aTan_E = 7
        aCot_E = 8
        Sinh_E = 9
        Cosh_E = 10
        Tanh_E = 11
        Coth_E = 12
        aSinh_E = 13
        aCosh_E = 14
        aTanh_E = 15
        aCoth_E = 16
        Log_E = 17
        Exp_E = 18
        Sqrt_E = 19
        Ceiling_E = 20
        Floor_E = 21
        Rounding_E = 22
        Round_E = 23
        Truncate_E = 24
        Lg_E = 25
        Sign_E = 26
        Csc_E = 27
        Sec_E = 28
        aCsc_E = 29
        aSec_E = 30
        Csch_E = 31
        Sech_E = 32
        aCsch_E = 33
        aSech_E = 34
        DegreeToRadian_E = 35
        RadianToDegree_E = 36
        RoundUp_E = 37
        RoundDown_E = 38
        RoundZero_E = 39
        SineIntegral_E = 40
        CosineIntegral_E = 41
        LogIntegral_E = 42
        ExpIntegral_E = 43
        EllipticF_E = 44
        EllipticK_E = 45
        EllipticE_E = 46
        EllipticRF_E = 47
        EllipticRC_E = 48
        EllipticRJ_E = 49
        EllipticRD_E = 50
        EllipticPI_E = 51
        EllipticRG_E = 52
        JacobianAmp_E = 53
        JacobianSn_E = 54
        JacobianCn_E = 55
        JacobianDn_E = 56
        IncompleteGammaLower_E = 57
        IncompleteGammaUpper_E = 58
        Erf_E = 59
        InvGamma_E = 60
        InvBeta_E = 61
        PoissonDistribution_E = 62
        Studis_E = 63
        Digamma_E = 64
        DawSon_E = 65
        Erfc_E = 66
        Erfi_E = 67
        X2Dis_E = 68
        Zeta_E = 69
        Ai_E = 70
        Bi_E = 71
        BernoulliNumber_E = 72
        MittagLeffler_E = 73
        InvErf_E = 74
        IncompleteBeta_E = 75
        ''' <summary>
        ''' Numbering jumps here from 75, and each later family starts at its own round value (100,
        ''' 160, 170, 180).
        ''' </summary>
        PolyLogarithm2_E = 90
        PolyLaguerre_E = 100
        PolyHermite_E = 101
        PolyLegendre_E = 102
        BesselI_E = 160
        BesselJ_E = 161
        BesselK_E = 162
        BesselY_E = 163
        SphericalBesselJ_E = 164
        SphericalBesselY_E = 165
        WrightBessel_E = 166
        Hypergeometric0F1_E = 170
        Hypergeometric1F1_E = 171
        Hypergeometric2F1_E = 172
        Hypergeometric_mFn_E = 173
        HypergeometricU_E = 174
        WhittakerM_E = 180
        WhittakerW_E = 181
        ''' <summary>Matrix commands of the main window routed through OneVarFun1.</summary>
        Hess_E = 182
        Hamilton_E = 183
        Hankel_E = 184
    End Enum

    ''' <summary>The special matrices that FormNumber.Eye builds (its tp argument).</summary>
    Public Enum SpecialMatrixType
        Eye_E = 1
        Ones_E = 2
        Lehmer_E = 4
        Pascal_E = 6
        Magic_E = 7
        Zeros_E = 8
        Hadamard_E = 9
        Hilbert_E = 10
    End Enum

    ''' <summary>
    ''' Matches the Win32 window-enumeration callback shape; an instance handed to native code must
    ''' stay referenced while native code may call it.
    ''' </summary>
    Public Delegate Function EnumWindowProc(hWnd As IntPtr, lParam As IntPtr) As Boolean

    ''' <summary>
    ''' Ordinary outcomes use 0 to 3, while the two special states sit apart at 250 and 255, the top
    ''' of the Byte range.
    ''' </summary>
    Public Enum SolutionState_E As Byte
        Success_E = 0
        Failed_E = 1
        PossibleSuccess_E = 2
        NoSolution_E = 3
        ParamIsError_E = 250
        Nothing_E = 255
    End Enum

#Region "parser of function"

#End Region

#Region "ODE"

#End Region

#Region "optimizer"


#End Region

#Region "symbolic calculation"


#End Region

#Region "differential"


#End Region

#Region "polynomial solve"


#End Region

End Module

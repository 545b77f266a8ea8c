Partial Module ModuleNetFun

    '初始化NET的函数
    Public Sub Net_InitFun(ByRef net As Object)
        ' Because net is typed Object, funType_, Fun_ and Diff_ are bound at run time. This needs
        ' Option Strict Off, and a net without one of these members throws MissingMemberException
        ' here instead of failing to compile.
        Select Case net.funType_
            Case 1
                ' Every case assigns Fun_ and Diff_ together from a matching pair. A new case must
                ' set both, or Diff_ would still hold the derivative of the previously chosen
                ' function.
                net.Fun_ = New Type_Fun(AddressOf Type001_Tan)
                net.Diff_ = New Type_Fun(AddressOf Type001_Diff_Tan)
            Case 2
                net.Fun_ = New Type_Fun(AddressOf Type002_Sigmoid)
                net.Diff_ = New Type_Fun(AddressOf Type002_Diff_Sigmoid)
            ' Codes are grouped in families with gaps between them (1–2, 21–32, 51–58, 80–98,
            ' 160–162, 200). The number in funType_ is the only link to a function, so renumbering
            ' a case changes what every existing funType_ value selects.
            Case 21
                net.Fun_ = New Type_Fun(AddressOf Type021_Logistic2)
                net.Diff_ = New Type_Fun(AddressOf Type021_Diff_Logistic2)
            Case 22
                net.Fun_ = New Type_Fun(AddressOf Type022_Sigmoid001)
                net.Diff_ = New Type_Fun(AddressOf Type022_Diff_Sigmoid001)
            Case 23
                net.Fun_ = New Type_Fun(AddressOf Type023_Sigmoid002)
                net.Diff_ = New Type_Fun(AddressOf Type023_Diff_Sigmoid002)
            Case 24
                net.Fun_ = New Type_Fun(AddressOf Type024_Sigmoid003)
                net.Diff_ = New Type_Fun(AddressOf Type024_Diff_Sigmoid003)
            Case 25
                net.Fun_ = New Type_Fun(AddressOf Type025_Sigmoid004)
                net.Diff_ = New Type_Fun(AddressOf Type025_Diff_Sigmoid004)
            Case 26
                net.Fun_ = New Type_Fun(AddressOf Type026_Sigmoid005)
                net.Diff_ = New Type_Fun(AddressOf Type026_Diff_Sigmoid005)
            Case 27
                net.Fun_ = New Type_Fun(AddressOf Type027_Sigmoid006)
                net.Diff_ = New Type_Fun(AddressOf Type027_Diff_Sigmoid006)
            Case 28
                net.Fun_ = New Type_Fun(AddressOf Type028_Sigmoid007)
                net.Diff_ = New Type_Fun(AddressOf Type028_Diff_Sigmoid007)
            Case 29
                net.Fun_ = New Type_Fun(AddressOf Type029_Sigmoid008)
                net.Diff_ = New Type_Fun(AddressOf Type029_Diff_Sigmoid008)
            Case 30
                net.Fun_ = New Type_Fun(AddressOf Type030_Sigmoid009)
                net.Diff_ = New Type_Fun(AddressOf Type030_Diff_Sigmoid009)
            Case 31
                net.Fun_ = New Type_Fun(AddressOf Type031_Sigmoid010)
                net.Diff_ = New Type_Fun(AddressOf Type031_Diff_Sigmoid010)
            Case 32
                net.Fun_ = New Type_Fun(AddressOf Type032_Sigmoid011)
                net.Diff_ = New Type_Fun(AddressOf Type032_Diff_Sigmoid011)
            ' 51–58 and 80–98 are separate ranges. A code that falls between them, such as 60,
            ' matches no case and changes nothing.
            Case 51
                net.Fun_ = New Type_Fun(AddressOf Type051_Relu)
                net.Diff_ = New Type_Fun(AddressOf Type051_Diff_Relu)
            Case 52
                net.Fun_ = New Type_Fun(AddressOf Type052_Relu002)
                net.Diff_ = New Type_Fun(AddressOf Type052_Diff_Relu002)
            Case 53
                net.Fun_ = New Type_Fun(AddressOf Type053_Relu003)
                net.Diff_ = New Type_Fun(AddressOf Type053_Diff_Relu003)
            Case 54
                net.Fun_ = New Type_Fun(AddressOf Type054_Relu004)
                net.Diff_ = New Type_Fun(AddressOf Type054_Diff_Relu004)
            Case 55
                net.Fun_ = New Type_Fun(AddressOf Type055_Relu005)
                net.Diff_ = New Type_Fun(AddressOf Type055_Diff_Relu005)
            Case 56
                net.Fun_ = New Type_Fun(AddressOf Type056_Relu006)
                net.Diff_ = New Type_Fun(AddressOf Type056_Diff_Relu006)
            Case 57
                net.Fun_ = New Type_Fun(AddressOf Type057_Relu007)
                net.Diff_ = New Type_Fun(AddressOf Type057_Diff_Relu007)
            Case 58
                net.Fun_ = New Type_Fun(AddressOf Type058_Relu008)
                net.Diff_ = New Type_Fun(AddressOf Type058_Diff_Relu008)
            Case 80
                net.Fun_ = New Type_Fun(AddressOf Type080_Sin)
                net.Diff_ = New Type_Fun(AddressOf Type080_Diff_Sin)
            Case 81
                net.Fun_ = New Type_Fun(AddressOf Type081_Sin002)
                net.Diff_ = New Type_Fun(AddressOf Type081_Diff_Sin002)
            Case 82
                net.Fun_ = New Type_Fun(AddressOf Type082_Sin003)
                net.Diff_ = New Type_Fun(AddressOf Type082_Diff_Sin003)
            Case 83
                net.Fun_ = New Type_Fun(AddressOf Type083_Sin004)
                net.Diff_ = New Type_Fun(AddressOf Type083_Diff_Sin004)
            Case 84
                net.Fun_ = New Type_Fun(AddressOf Type084_TanSig)
                net.Diff_ = New Type_Fun(AddressOf Type084_Diff_TanSig)
            Case 85
                net.Fun_ = New Type_Fun(AddressOf Type085_ArcSig1)
                net.Diff_ = New Type_Fun(AddressOf Type085_Diff_ArcSig1)
            Case 86
                net.Fun_ = New Type_Fun(AddressOf Type086_Gd)
                net.Diff_ = New Type_Fun(AddressOf Type086_Diff_Gd)
            Case 87
                net.Fun_ = New Type_Fun(AddressOf Type087_ASinh)
                net.Diff_ = New Type_Fun(AddressOf Type087_Diff_ASinh)
            Case 88
                net.Fun_ = New Type_Fun(AddressOf Type088_ACSch)
                net.Diff_ = New Type_Fun(AddressOf Type088_Diff_ACSch)
            Case 89
                net.Fun_ = New Type_Fun(AddressOf Type089_ASech)
                net.Diff_ = New Type_Fun(AddressOf Type089_Diff_ASech)
            Case 90
                net.Fun_ = New Type_Fun(AddressOf Type090_ACoth)
                net.Diff_ = New Type_Fun(AddressOf Type090_Diff_ACoth)
            Case 91
                net.Fun_ = New Type_Fun(AddressOf Type091_Exp001)
                net.Diff_ = New Type_Fun(AddressOf Type091_Diff_Exp001)
            Case 92
                net.Fun_ = New Type_Fun(AddressOf Type092_Exp002)
                net.Diff_ = New Type_Fun(AddressOf Type092_Diff_Exp002)
            Case 93
                net.Fun_ = New Type_Fun(AddressOf Type093_Exp003)
                net.Diff_ = New Type_Fun(AddressOf Type093_Diff_Exp003)
            Case 94
                net.Fun_ = New Type_Fun(AddressOf Type094_Xsin)
                net.Diff_ = New Type_Fun(AddressOf Type094_Diff_Xsin)
            Case 95
                net.Fun_ = New Type_Fun(AddressOf Type095_Xsin001)
                net.Diff_ = New Type_Fun(AddressOf Type095_Diff_Xsin001)
            Case 96
                net.Fun_ = New Type_Fun(AddressOf Type096_Xsin002)
                net.Diff_ = New Type_Fun(AddressOf Type096_Diff_Xsin002)
            Case 97
                net.Fun_ = New Type_Fun(AddressOf Type097_Xsin003)
                net.Diff_ = New Type_Fun(AddressOf Type097_Diff_Xsin003)
            Case 98
                net.Fun_ = New Type_Fun(AddressOf Type098_Xsin004)
                net.Diff_ = New Type_Fun(AddressOf Type098_Diff_Xsin004)
            Case 160
                net.Fun_ = New Type_Fun(AddressOf Type160_Bell)
                net.Diff_ = New Type_Fun(AddressOf Type160_Diff_Bell)
            Case 161
                net.Fun_ = New Type_Fun(AddressOf Type161_Bell002)
                net.Diff_ = New Type_Fun(AddressOf Type161_Diff_Bell002)
            Case 162
                net.Fun_ = New Type_Fun(AddressOf Type162_Bell003)
                net.Diff_ = New Type_Fun(AddressOf Type162_Diff_Bell003)
            ' A code above 200, or any value that matches no case after late-bound comparison,
            ' also leaves the net unchanged.
            Case 200
                net.Fun_ = New Type_Fun(AddressOf Type200_Xgauss3)
                net.Diff_ = New Type_Fun(AddressOf Type200_Diff_Xgauss3)
        End Select
    End Sub
End Module

' Holds two sets of labelled parameter values and switches registered mind-map nodes between them.
' The constructor fills three parallel lists of seven entries each, AddNode registers nodes in
' order, and UpdateTxt swaps each node's label and value on a mode change. At least seven nodes
' must be added before a switch, since node i is read for each label pair i.
Option Strict On
Option Explicit On
Imports MathSword

Public Class MindNetSolver_c

    ' LM神经网络求解器参数设置
    Dim stateLM_ As Boolean = False
    Dim vecNode_ As New List(Of ClassMindMapNode)
    Dim vecLabelTxt_ As New List(Of KeyValuePair(Of String, String))
    Dim vecLMValue_ As New List(Of String)
    Dim vecNoLMValue_ As New List(Of String)

    Public Sub New()
        vecLabelTxt_.Add(New KeyValuePair(Of String, String)("开始学习速率", "循环次数"))
        vecNoLMValue_.Add("0.16")
        vecLMValue_.Add("128")

        vecLabelTxt_.Add(New KeyValuePair(Of String, String)("结束学习速率", "迭代次数"))
        vecNoLMValue_.Add("0.1")
        vecLMValue_.Add("1024")

        vecLabelTxt_.Add(New KeyValuePair(Of String, String)("结束学习迭次", "重复次数"))
        vecNoLMValue_.Add("20000")
        vecLMValue_.Add("32")

        vecLabelTxt_.Add(New KeyValuePair(Of String, String)("Beta1", "种子数量"))
        vecNoLMValue_.Add("0.8")
        vecLMValue_.Add("90")

        vecLabelTxt_.Add(New KeyValuePair(Of String, String)("Beta2", "变量最小值"))
        vecNoLMValue_.Add("0.6")
        vecLMValue_.Add("-4")

        vecLabelTxt_.Add(New KeyValuePair(Of String, String)("Beta3", "变量最大值"))
        vecNoLMValue_.Add("0.9")
        vecLMValue_.Add("4")

        vecLabelTxt_.Add(New KeyValuePair(Of String, String)("批处理数量", "批处理数量"))
        vecNoLMValue_.Add("32")
        vecLMValue_.Add("1e100")
    End Sub

    Public Sub AddNode(ByRef node As ClassMindMapNode)
        vecNode_.Add(node)
    End Sub

    Public Function UpdateTxt(isLM As Boolean) As Boolean
        Dim node As ClassMindMapNode

        ' In the same mode nothing changes and False is returned, so saved values stay as they
        ' are.
        If isLM = stateLM_ Then
            Return False
        End If

        stateLM_ = isLM

        If isLM Then
            For i As Integer = 0 To vecLabelTxt_.Count - 1
                node = vecNode_(i)
                ' Keeps the node's possibly edited value before replacing it; for example, node 0
                ' then shows the first Value label, a colon and 128.
                vecNoLMValue_(i) = node.otherStr(1)

                node.otherStr(0) = vecLabelTxt_(i).Value
                node.otherStr(1) = vecLMValue_(i)
                node.text = node.otherStr(0) & ": " & node.otherStr(1)
            Next

        Else
            For i As Integer = 0 To vecLabelTxt_.Count - 1
                node = vecNode_(i)
                ' Mirror of the LM branch: LM values are saved so a later switch back restores
                ' them.
                vecLMValue_(i) = node.otherStr(1)

                node.otherStr(0) = vecLabelTxt_(i).Key
                node.otherStr(1) = vecNoLMValue_(i)
                node.text = node.otherStr(0) & ": " & node.otherStr(1)
            Next

        End If

        Return True
    End Function

End Class

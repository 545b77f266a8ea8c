' Routes one typed command to its handler: `comment` must exactly match one of the lowercase names
' below. `n` gives how many entries of `arry` are filled, and it is checked against the counts the
' chosen handler accepts. A count outside that range shows a message through `DispContant` and
' calls nothing. Short argument lists are padded with empty strings so each handler always gets
' its full parameter list.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller must guarantee that `arry` holds at least `n` elements, because only indexes 0
    ''' through `n`-1 are read.
    ''' </summary>
    Private Sub Case_k(ByRef comment As String, ByRef arry() As String, ByRef n As Integer, ByRef IsRun As Boolean, ByRef e As System.Windows.Forms.KeyEventArgs)
        Select Case comment
            Case "kakuro"
                Select Case n
                    Case 1
                        ' `Names(0)` is passed as the fourth argument whatever `n` is. For
                        ' example, n=1 calls `Kakuro(arry(0), "", "", Names(0))`.
                        Kakuro(arry(0), "", "", Names(0))
                    Case 2
                        Kakuro(arry(0), arry(1), "", Names(0))
                    Case 3
                        Kakuro(arry(0), arry(1), arry(2), Names(0))
                    Case Else
                        DispContant("Kakuro只接受1-3个参数", False)
                End Select
            Case "kdtreecreate"
                Select Case n
                    Case 1
                        ' Unused trailing slots of the six are filled with "". For example, n=3
                        ' passes `arry(0)`, `arry(1)` and `arry(2)`, followed by three empty
                        ' strings.
                        KdTreeCreate(arry(0), "", "", "", "", "")
                    Case 2
                        KdTreeCreate(arry(0), arry(1), "", "", "", "")
                    Case 3
                        KdTreeCreate(arry(0), arry(1), arry(2), "", "", "")
                    Case 4
                        KdTreeCreate(arry(0), arry(1), arry(2), arry(3), "", "")
                    Case 5
                        KdTreeCreate(arry(0), arry(1), arry(2), arry(3), arry(4), "")
                    Case 6
                        KdTreeCreate(arry(0), arry(1), arry(2), arry(3), arry(4), arry(5))
                    Case Else
                        DispContant("KdTreeCreate只接受1-6个参数", False)
                End Select
            Case "kdtreesearchnn"
                If n = 2 Then
                    KdtreeSearchNN(arry(0), arry(1))
                Else
                    DispContant("KdtreeSearchNN只接受2个参数", False)
                End If
            Case "kdtreesearchradius"
                If n = 3 Then
                    KdTreeSearchRadius(arry(0), arry(1), arry(2))
                Else
                    DispContant("KdTreeSearchRadius只接受3个参数", False)
                End If
            Case "kdeinitbytype"
                If n = 1 Then
                    InitKDEByType(arry(0))
                Else
                    DispContant("KDEInitByType只接受1个参数", False)
                End If
            Case "kdeinitbyauto"
                If n = 2 Then
                    InitKDEByAuto(arry(0), arry(1))
                Else
                    DispContant("KDEInitByAuto只接受2个参数", False)
                End If
            Case "kdegetparamsize"
                If n = 1 Then
                    ' Six commands share `KDEFun` and are told apart by its third argument.
                    ' getparamsize uses 0 and showexpress uses 1; both pass "" as the second
                    ' argument. setwidth, setparam, calccdf and calcpdf use 10 through 13 and
                    ' forward `arry(1)`.
                    KDEFun(arry(0), "", 0)
                Else
                    DispContant("KDEGetParamSize只接受1个参数", False)
                End If
            Case "kdeshowexpress"
                If n = 1 Then
                    KDEFun(arry(0), "", 1)
                Else
                    DispContant("KDEShowExpress只接受1个参数", False)
                End If
            Case "kdesetwidth"
                If n = 2 Then
                    KDEFun(arry(0), arry(1), 10)
                Else
                    DispContant("KDESetWidth只接受2个参数", False)
                End If
            Case "kdesetparam"
                If n = 2 Then
                    KDEFun(arry(0), arry(1), 11)
                Else
                    DispContant("KDESetParam只接受2个参数", False)
                End If
            Case "kdecalccdf"
                If n = 2 Then
                    KDEFun(arry(0), arry(1), 12)
                Else
                    DispContant("KDECalcCDF只接受2个参数", False)
                End If
            Case "kdecalcpdf"
                If n = 2 Then
                    KDEFun(arry(0), arry(1), 13)
                Else
                    DispContant("KDECalcPDF只接受2个参数", False)
                End If
            Case Else
                ' Setting the `ByRef` flag to True tells the caller that no name here matched, so
                ' the command was not handled.
                IsRun = True
        End Select
    End Sub


End Class

' Sends one ICMP echo carrying the ASCII bytes of a short text to ip, with maxTime as the timeout
' in milliseconds and fragmentation disabled, then records success, replying address and
' round-trip time.
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports System.Text


Public Class ClassPing

    Public index As Integer
    Public maxTime As Integer '最大时间
    Public returnTime As Integer '返回延时
    Public isSuccess As Boolean
    Public ip As String
    Public returnIP As String
    Public Sub Run()
        Using ping1 As Ping = New Ping()
        Dim netInfo_ As PingReply
        Dim options_ As PingOptions = New PingOptions()
        Dim buftest As Byte() = System.Text.Encoding.ASCII.GetBytes("ping")
        options_.DontFragment = True
        ' Results are reset first, so any non-success status leaves them empty, zero and False.
        returnIP = ""
        returnTime = 0
        isSuccess = False
        netInfo_ = ping1.[Send](ip, maxTime, buftest, options_)
        If (netInfo_.Status = IPStatus.Success) Then
            isSuccess = True
            returnIP = netInfo_.Address.ToString
            returnTime = CInt(netInfo_.RoundtripTime)
        End If
        End Using

    End Sub

End Class

''' <summary>
''' 公式搜索: the handle of one formula search in the native library (api_ES_*).
''' </summary>
Public Class ES_ExpressSearch_c
End Class

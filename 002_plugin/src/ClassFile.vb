''' <summary>
''' Serializable holder that pairs a file path and a relative path with a byte buffer. The buffer
''' starts as one zero byte until assigned, and each property reads and writes its field unchanged.
''' </summary>
<Serializable>
Public Class ClassFile
    Private filePath_ As String
    Private relativePath_ As String
    Private buffer_(0) As Byte

    Public Property filePath As String
        Get
            Return filePath_
        End Get
        Set(value As String)
            filePath_ = value
        End Set
    End Property
    Public Property relativePath As String
        Get
            Return relativePath_
        End Get
        Set(value As String)
            relativePath_ = value
        End Set
    End Property
    Public Property buffer As Byte()
        Get
            Return buffer_
        End Get
        Set(value As Byte())
            buffer_ = value
        End Set
    End Property
End Class

''' <summary>
''' Plain fields with no logic; nothing here checks or links id and fatherId.
''' </summary>
Public Class ClassFileInfo
    Public id As Integer
    Public fatherId As Integer
    Public name As String
    Public fullName As String
    Public flag As Byte
End Class

''' <summary>
''' Lets the user choose X and Y matrices from the owning form's Math1 collection and browse the
''' custom functions loaded by ClassFindExpress. On load it initialises the finder, fills both combo
''' boxes, and lists each function with its variable count, argument count and expression. Selecting
''' a row shows that function's details. objForm must be set before the form loads.
''' </summary>
Public Class FormDefineFind
    Private vObj_ As New ClassFindExpress

    Public objForm As FormNumber


    ' 定制公式的条目
    Private Sub LoadFun()
        Dim item As Matrix
        For Each item In objForm.Math1
            ComboBox_x.Items.Add(item.Name)
            ComboBox_y.Items.Add(item.Name)
        Next
        ' Y defaults to the last matrix and X to the one before it. For example, with 3 matrices Y
        ' gets index 2 and X gets index 1. With a single matrix, both get index 0.
        If ComboBox_y.Items.Count Then
            ComboBox_y.SelectedIndex = ComboBox_y.Items.Count - 1
            ' 不存在自变量
            If ComboBox_y.Items.Count = 1 Then
                ComboBox_x.SelectedIndex = 0
            Else
                ComboBox_x.SelectedIndex = ComboBox_y.Items.Count - 2
            End If
        End If
    End Sub
    '加载事件
    Private Sub FormDefineFind_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = FormNumber.Icon '使用主窗体的Icon
        ' 初始化插件
        vObj_.Init()
        ' 加载“Y”变量
        LoadFun()
        ComboBox_LimitError.SelectedIndex = 0
        ComboBox_StopError.SelectedIndex = 0
        ' The combo boxes are already filled at this point, so an empty function list still leaves
        ' them usable.
        If vObj_.vecExpress.Count = 0 Then
            ' 显示提示信息
            MessageBox.Show("当前没有自定义函数", "警告")
            Return
        End If
        ' 建立
        Dim vItem(0) As ListViewItem
        ReDim vItem(vObj_.vecExpress.Count - 1)
        ' 添加到列表中
        Dim index As Integer = 0
        For Each item As ClassDefExpress In vObj_.vecExpress
            Dim tmp As New ListViewItem((index + 1).ToString)
            tmp.SubItems.Add(item.vecVars.Length.ToString)
            tmp.SubItems.Add(item.vecArgs.Length.ToString)
            tmp.SubItems.Add(item.express)
            vItem(index) = tmp
            index = index + 1
        Next
        ListView_srcFun.Items.AddRange(vItem)
    End Sub
    '列表框改变事件
    Private Sub ListView_srcFun_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_srcFun.SelectedIndexChanged
        If Not ListView_srcFun.SelectedItems Is Nothing AndAlso Not ListView_srcFun.SelectedItems.Count = 0 Then
            ' The row index equals the position in vecExpress because rows are added in that same
            ' order.
            Dim index As Integer = ListView_srcFun.SelectedItems(0).Index
            RichTextBox_disp.Text = vObj_.vecExpress(index).GetInfo
        End If
    End Sub
End Class

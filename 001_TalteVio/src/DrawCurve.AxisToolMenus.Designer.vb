Partial Class DrawCurve
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents 隐藏ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents 文本ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents Y轴ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 隐藏ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents 文本ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents Y2轴ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 隐藏ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents 文本ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents 格式ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 数值ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 时分ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 月日ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 年月ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 时分秒ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 日时分ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 年月日ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 年月日时分ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 新建ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As ToolStripSeparator
    Friend WithEvents 清空ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem10 As ToolStripMenuItem
    Friend WithEvents 黑白ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 光亮ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 全白ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 全黑ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 全置一致ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 撤销ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem5 As ToolStripMenuItem
    Friend WithEvents 线宽ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As ToolStripMenuItem
    Friend WithEvents 导出数据ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents P_Main As PictureBox
End Class

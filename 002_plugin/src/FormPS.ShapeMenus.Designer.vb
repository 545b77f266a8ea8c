Partial Class FormPS
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripMenuItem30 As ToolStripSeparator
    Friend WithEvents 线宽ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem31 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem32 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem33 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem34 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem35 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem36 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents 闭合图形填充ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem37 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem7 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem38 As ToolStripMenuItem
    Friend WithEvents 距离ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem8 As ToolStripMenuItem
    Friend WithEvents 角度ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem9 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem39 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem10 As ToolStripMenuItem
    Friend WithEvents 填充ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem40 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem41 As ToolStripSeparator
    Friend WithEvents 直线箭头ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 曲线箭头ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 曲线箭头ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 完毕绘制ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem42 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem11 As ToolStripMenuItem
    Friend WithEvents 中间半径ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 两端半径ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem43 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem12 As ToolStripMenuItem
    Friend WithEvents 角度ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem44 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem13 As ToolStripMenuItem
    Friend WithEvents 半径ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem45 As ToolStripMenuItem
    Friend WithEvents 替换当前颜色ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 替换非当前颜色ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents 替换颜色容差ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 选取颜色为替换色ToolStripMenuItem As ToolStripMenuItem
End Class

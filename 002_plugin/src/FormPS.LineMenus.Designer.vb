Partial Class FormPS
    Inherits System.Windows.Forms.Form

    Friend WithEvents 开启ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 折线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 显示坐标ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 曲线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 其它ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 紧横向缩放ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 紧纵向缩放ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 纵横向缩放ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 其它ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 表格ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 行数ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 列数ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 闭合折线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 闭合曲线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem29 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 纵横比ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 箭头ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 尖长ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 角度ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class

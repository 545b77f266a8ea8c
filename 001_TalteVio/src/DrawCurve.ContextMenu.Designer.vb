Partial Class DrawCurve
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents ContextMenuStripM As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 曲线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 标签ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 背景ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 设置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 透明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 线长ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 背景ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 坐标轴ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 绘图区ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全置透明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 字体ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 标题ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 文本ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 字体ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 横坐标轴ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 字体ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 刻度ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 字体ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 长间距ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 短间距ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem3 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 隐藏ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem4 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 线型ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 线宽ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 直线ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 点线ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 段线ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 长段线ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 隐藏ToolStripMenuItem1 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents X轴ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
End Class

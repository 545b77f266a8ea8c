Partial Class FormPlotData
    Inherits System.Windows.Forms.Form

    Friend WithEvents 线宽ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 到IDToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 间隔ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 设置ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As ToolStripMenuItem
    Friend WithEvents 折线ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RadioButton_Mouse As RadioButton
    Friend WithEvents RadioButton_SelectID As RadioButton
    Friend WithEvents CheckBox_Draw As CheckBox
    Friend WithEvents 导入数据ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem22 As ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 线宽ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 据点ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 隐藏ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents 大小ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CheckBox_Append As CheckBox
    Friend WithEvents ToolStripMenuItem23 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_point1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_point2 As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton_open As ToolStripButton
    Friend WithEvents ToolStripButton_paste As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSplitButton_zoom As ToolStripSplitButton
    Friend WithEvents ToolStripMenuItem26 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem27 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem28 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem29 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem30 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem31 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem32 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem33 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents 重置ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSplitButton_image As ToolStripSplitButton
    Friend WithEvents 灰度图ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripSeparator
    Friend WithEvents 二值图ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 二值图阈值ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton_line As ToolStripDropDownButton
End Class

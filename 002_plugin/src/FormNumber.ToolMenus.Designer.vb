Partial Class FormNumber
    Inherits System.Windows.Forms.Form

    Friend WithEvents 导入ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示全部变量ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空全部变量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 单位换算ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 在线计算ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 选项设置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 关于程序ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MathicsToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MathWorldToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_查找 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_Net As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnitDLess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_SpecilFit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_FEM As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListBox_Command As System.Windows.Forms.ListBox
    Friend WithEvents ToolStripMenuItem_Tutorials As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 停止ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 贷款计算 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_Trans As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Prog As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_randSolver As System.Windows.Forms.ToolStripButton
    Friend WithEvents 串口调试ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_FIR As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem_web As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 多峰拟合ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 分段多项式拟合ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
End Class

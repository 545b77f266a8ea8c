Partial Class FormPS
    Inherits System.Windows.Forms.Form

    Friend WithEvents 选取颜色为被替换色ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem46 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 黑白ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 执行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 参数ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem47 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 圆形ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem48 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 比率ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示圆ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem49 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem51 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem52 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 形状ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 圆形ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem53 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 正方形ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 三角形ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 大小ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 倾角ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem54 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem55 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 比例矩形ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 长宽比ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 寸照ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 寸照ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents A3纸张ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents A4纸张ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents A5纸张ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem56 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem57 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem58 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem59 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 黄金分割ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 证件制图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem60 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 隐藏截屏ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class

Partial Class FormNumber
    Inherits System.Windows.Forms.Form

    Friend WithEvents ContextMenuStrip11 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 粘贴ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip13 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 粘贴ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tool_Plugin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 添加ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RichTextBox_math1 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox_express As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox3 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Panel_Key As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label_Jiantou As System.Windows.Forms.Label
    Friend WithEvents RichTextBox_HighlightFunction As Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox_Note As Windows.Forms.RichTextBox
    Friend WithEvents ToolStrip_Main As Windows.Forms.ToolStrip
    Friend WithEvents ToolStripComboBox_Type As Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripButton_代码编辑 As Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_优化 As Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton_提取数据 As Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDropDownButton1 As Windows.Forms.ToolStripDropDownButton
    Friend WithEvents 命令历史ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 查看ToolStripMenuItem1 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem2 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents 系统变量ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
End Class

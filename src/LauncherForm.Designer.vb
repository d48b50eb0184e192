<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LauncherForm
    Inherits Launcher.ndGuiForm

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnChooseiPhone = New Launcher.ndButton()
        Me.btnChooseWM = New Launcher.ndButton()
        Me.btnChooseS60 = New Launcher.ndButton()
        Me.lblText = New System.Windows.Forms.Label()
        Me.btnClose = New Launcher.ndButton()
        CType(Me.btnChooseiPhone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnChooseWM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnChooseS60, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnChooseiPhone
        '
        Me.btnChooseiPhone.BackColor = System.Drawing.Color.Transparent
        Me.btnChooseiPhone.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnChooseiPhone.Location = New System.Drawing.Point(85, 117)
        Me.btnChooseiPhone.Name = "btnChooseiPhone"
        Me.btnChooseiPhone.ndAutoSize = False
        Me.btnChooseiPhone.ndIconHoldPlace = True
        Me.btnChooseiPhone.ndIconImage = Nothing
        Me.btnChooseiPhone.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChooseiPhone.ndIconMore = False
        Me.btnChooseiPhone.ndImageMouseDown = My.Resources.Resources.Item_Selected
        Me.btnChooseiPhone.ndImageMouseHover = My.Resources.Resources.Item_Selected
        Me.btnChooseiPhone.ndImageMouseLeave = Nothing
        Me.btnChooseiPhone.ndShowToolTipOnButton = False
        Me.btnChooseiPhone.ndSplit = "19,15,19,15"
        Me.btnChooseiPhone.ndText = "for iPhone"
        Me.btnChooseiPhone.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnChooseiPhone.ndTextColor = System.Drawing.Color.Black
        Me.btnChooseiPhone.ndTextFont = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnChooseiPhone.ndToolTip = ""
        Me.btnChooseiPhone.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnChooseiPhone.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnChooseiPhone.Size = New System.Drawing.Size(261, 47)
        Me.btnChooseiPhone.TabIndex = 0
        Me.btnChooseiPhone.TabStop = False
        '
        'btnChooseWM
        '
        Me.btnChooseWM.BackColor = System.Drawing.Color.Transparent
        Me.btnChooseWM.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnChooseWM.Location = New System.Drawing.Point(85, 170)
        Me.btnChooseWM.Name = "btnChooseWM"
        Me.btnChooseWM.ndAutoSize = False
        Me.btnChooseWM.ndIconHoldPlace = True
        Me.btnChooseWM.ndIconImage = Nothing
        Me.btnChooseWM.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnChooseWM.ndIconMore = False
        Me.btnChooseWM.ndImageMouseDown = My.Resources.Resources.Item_Selected
        Me.btnChooseWM.ndImageMouseHover = My.Resources.Resources.Item_Selected
        Me.btnChooseWM.ndImageMouseLeave = Nothing
        Me.btnChooseWM.ndShowToolTipOnButton = False
        Me.btnChooseWM.ndSplit = "19,15,19,15"
        Me.btnChooseWM.ndText = "for Windows Mobile"
        Me.btnChooseWM.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnChooseWM.ndTextColor = System.Drawing.Color.Black
        Me.btnChooseWM.ndTextFont = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnChooseWM.ndToolTip = ""
        Me.btnChooseWM.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnChooseWM.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnChooseWM.Size = New System.Drawing.Size(261, 47)
        Me.btnChooseWM.TabIndex = 1
        Me.btnChooseWM.TabStop = False
        Me.btnChooseWM.Visible = False
        '
        'btnChooseS60
        '
        Me.btnChooseS60.BackColor = System.Drawing.Color.Transparent
        Me.btnChooseS60.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnChooseS60.Location = New System.Drawing.Point(141, 55)
        Me.btnChooseS60.Name = "btnChooseS60"
        Me.btnChooseS60.ndAutoSize = False
        Me.btnChooseS60.ndIconHoldPlace = True
        Me.btnChooseS60.ndIconImage = Nothing
        Me.btnChooseS60.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnChooseS60.ndIconMore = False
        Me.btnChooseS60.ndImageMouseDown = My.Resources.Resources.Item_Selected
        Me.btnChooseS60.ndImageMouseHover = My.Resources.Resources.Item_Selected
        Me.btnChooseS60.ndImageMouseLeave = Nothing
        Me.btnChooseS60.ndShowToolTipOnButton = False
        Me.btnChooseS60.ndSplit = "19,15,19,15"
        Me.btnChooseS60.ndText = "for S60"
        Me.btnChooseS60.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnChooseS60.ndTextColor = System.Drawing.Color.Black
        Me.btnChooseS60.ndTextFont = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnChooseS60.ndToolTip = ""
        Me.btnChooseS60.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnChooseS60.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnChooseS60.Size = New System.Drawing.Size(261, 47)
        Me.btnChooseS60.TabIndex = 2
        Me.btnChooseS60.TabStop = False
        Me.btnChooseS60.Visible = False
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.BackColor = System.Drawing.Color.White
        Me.lblText.Location = New System.Drawing.Point(28, 68)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(107, 12)
        Me.lblText.TabIndex = 6
        Me.lblText.Text = "请选择对应的手机:"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnClose.Location = New System.Drawing.Point(331, 242)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.ndAutoSize = False
        Me.btnClose.ndIconHoldPlace = True
        Me.btnClose.ndIconImage = Nothing
        Me.btnClose.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.ndIconMore = False
        Me.btnClose.ndImageMouseDown = My.Resources.Resources.btn_d
        Me.btnClose.ndImageMouseHover = My.Resources.Resources.btn_h
        Me.btnClose.ndImageMouseLeave = My.Resources.Resources.btn
        Me.btnClose.ndShowToolTipOnButton = False
        Me.btnClose.ndSplit = "3,3,3,3"
        Me.btnClose.ndText = "关闭"
        Me.btnClose.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.ndTextColor = System.Drawing.Color.White
        Me.btnClose.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnClose.ndToolTip = ""
        Me.btnClose.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnClose.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnClose.Size = New System.Drawing.Size(87, 26)
        Me.btnClose.TabIndex = 7
        Me.btnClose.TabStop = False
        '
        'LauncherForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(430, 280)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.btnChooseS60)
        Me.Controls.Add(Me.btnChooseWM)
        Me.Controls.Add(Me.btnChooseiPhone)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "LauncherForm"
        Me.ndGuiBackground = My.Resources.Resources.background_white
        Me.ndSplit = "140,60,20,55"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.btnChooseiPhone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnChooseWM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnChooseS60, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnChooseiPhone As Launcher.ndButton
    Friend WithEvents btnChooseWM As Launcher.ndButton
    Friend WithEvents btnChooseS60 As Launcher.ndButton
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents btnClose As Launcher.ndButton

End Class

' A picture-box-based button that paints its own face: a background image stretched around fixed
' borders, an optional icon, the main text, and optional tooltip text drawn on the face. Property
' setters store a value and then call InvalidateEx or ReSetSize to repaint. The mouse handlers
' choose which of the leave, hover and down images goes into m_imgBackImage, and OnPaint reads
' that field. OnPaint draws the background first, then the icon, and then the text, placing the
' text in whatever area the icon does not reserve.
Imports System.ComponentModel

<DefaultEvent("Click")> _
Public Class ndButton
    Inherits System.Windows.Forms.PictureBox

    Private m_imgMouseLeave As Image
    Private m_imgMouseHover As Image
    Private m_imgMouseDown As Image
    Private m_Text As String
    Private m_TextColor As Color
    Private m_TextAlign As System.Drawing.ContentAlignment
    Private m_imgIcon As Image
    Private m_IconImageAlign As System.Drawing.ContentAlignment
    Private m_IconHoldPlace As Boolean
    Private m_ShowMoreIcon As Boolean
    Private m_ToolTip As String
    Private m_ToolTipColor As Color
    Private m_ToolTipFont As Font
    Private m_ToolTipShowOnButton As Boolean
    ''' <summary>
    ''' The image OnPaint draws as the background. It is never a separate image; it always refers to
    ''' whichever of the leave, hover or down images the setters or mouse handlers last chose, or
    ''' Nothing.
    ''' </summary>
    Private m_imgBackImage As Image
    Private m_AutoSize As Boolean
    ''' <summary>
    ''' Border sizes used to slice the background image. The ndSplit setter builds this by parsing
    ''' the string.
    ''' </summary>
    Private m_Split As ndGuiSplitStructure
    ''' <summary>
    ''' The tooltip control is created with the button. Its text is registered by the ndToolTip
    ''' setter and registered again on MouseUp.
    ''' </summary>
    Private m_ToolTipControl As ToolTip = New ToolTip

    ''' <summary>
    ''' Shares m_Text with ndText, so setting either one changes the text both return.
    ''' </summary>
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
            InvalidateEx()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("背景图片的切割位置（Width1,Height1,Width2,Height2）")> _
    Public Property ndSplit() As String
        Get
            Return m_Split.GetString
        End Get
        Set(ByVal Value As String)
            m_Split = New ndGuiSplitStructure(Value)
            InvalidateEx()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("鼠标离开后显示的图片")> _
    Public Property ndImageMouseLeave() As Image
        Get
            Return m_imgMouseLeave
        End Get
        Set(ByVal Value As Image)
            ' Unlike the hover and down setters, this one always replaces the current background.
            ' The leave image therefore becomes the resting look no matter in which order the
            ' three images are assigned.
            m_imgMouseLeave = Value
            m_imgBackImage = Value
            ReSetSize()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("鼠标移到按钮上时显示的图片")> _
    Public Property ndImageMouseHover() As Image
        Get
            Return m_imgMouseHover
        End Get
        Set(ByVal Value As Image)
            m_imgMouseHover = Value
            ' The hover image becomes the current background only when nothing is shown yet.
            If m_imgBackImage Is Nothing Then m_imgBackImage = Value
            ReSetSize()
        End Set

    End Property

    <Category("PriviZo 属性"), Description("鼠标按下时显示的图片")> _
    Public Property ndImageMouseDown() As Image
        Get
            Return m_imgMouseDown
        End Get
        Set(ByVal Value As Image)
            m_imgMouseDown = Value
            If m_imgBackImage Is Nothing Then m_imgBackImage = Value
            ReSetSize()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("是否根据图片大小自动调整按钮大小"), Browsable(True)> _
    Public Property ndAutoSize() As Boolean
        Get
            Return m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            m_AutoSize = Value
            ReSetSize()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("是否根据图片大小自动调整按钮大小"), Browsable(True)> _
    Public Property AutoSize() As Boolean
        Get
            Return m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            m_AutoSize = Value
            ReSetSize()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("按钮文字")> _
    Public Property ndText() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
            InvalidateEx()
        End Set
    End Property

    <Category("PriviZo 属性"), Browsable(True), Description("按钮文字字体")> _
    Public Property ndTextFont() As Font
        Get
            ' Wraps the base Font property, so ndTextFont and Font always match.
            Return Me.Font
        End Get
        Set(ByVal Value As Font)
            Me.Font = Value
            InvalidateEx()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("按钮文字颜色")> _
    Public Property ndTextColor() As Color
        Get
            Return m_TextColor
        End Get
        Set(ByVal Value As Color)
            m_TextColor = Value
            InvalidateEx()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("按钮文字对齐方式")> _
    Public Property ndTextAlign() As System.Drawing.ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            m_TextAlign = Value
            InvalidateEx()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("按钮上小图标的图片")> _
    Public Property ndIconImage() As Image
        Get
            Return m_imgIcon
        End Get
        Set(ByVal Value As Image)
            m_imgIcon = Value
            InvalidateEx()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("按钮上小图标的对齐方式")> _
    Public Property ndIconImageAlign() As System.Drawing.ContentAlignment
        Get
            Return m_IconImageAlign
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            m_IconImageAlign = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' When True, OnPaint reserves the icon's space so the text area does not overlap the icon.
    ''' </summary>
    Public Property ndIconHoldPlace() As Boolean
        Get
            Return m_IconHoldPlace
        End Get
        Set(ByVal Value As Boolean)
            m_IconHoldPlace = Value
            InvalidateEx()
        End Set
    End Property

    Public Property ndIconMore() As Boolean
        Get
            Return m_ShowMoreIcon
        End Get
        Set(ByVal Value As Boolean)
            m_ShowMoreIcon = Value
            InvalidateEx()
        End Set
    End Property

    Public Property ndToolTip() As String
        Get
            Return m_ToolTip
        End Get
        Set(ByVal Value As String)
            ' The text is registered with the tooltip control right away, not only at paint time.
            m_ToolTip = Value
            m_ToolTipControl.SetToolTip(Me, Value)
        End Set
    End Property

    <Category("PriviZo 属性"), Description("显示在按钮上的提示文字颜色，仅在允许在按钮上显示提示文本的时候有效")> _
    Public Property ndToolTipColor() As Color
        Get
            Return m_ToolTipColor
        End Get
        Set(ByVal Value As Color)
            m_ToolTipColor = Value
            InvalidateEx()
        End Set
    End Property

    <Category("PriviZo 属性"), Browsable(True), Description("显示在按钮上的提示文字字体，仅在允许在按钮上显示提示文本的时候有效")> _
    Public Property ndToolTipFont() As Font
        Get
            Return m_ToolTipFont
        End Get
        Set(ByVal Value As Font)
            m_ToolTipFont = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' When True and the tooltip is not blank, OnPaint also writes the tooltip text on the button
    ''' face, using ndToolTipFont and ndToolTipColor.
    ''' </summary>
    Public Property ndShowToolTipOnButton() As Boolean
        Get
            Return m_ToolTipShowOnButton
        End Get
        Set(ByVal Value As Boolean)
            m_ToolTipShowOnButton = Value
            InvalidateEx()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim g As Graphics = e.Graphics
        '计算背景图片
        If m_imgBackImage IsNot Nothing Then
            ' IIf evaluates both branches, so GetDisabledImage runs on every paint. Enabled only
            ' decides which result is used.
            Dim imgBack As Image = IIf(Me.Enabled, m_imgBackImage, GraphicSupport.GetDisabledImage(m_imgBackImage))
            ' If either width is 0, the image is cut into three horizontal bands that stretch
            ' across the full width. Example: Height1=5, Height2=5, a 20-pixel-tall image and a
            ' 40-pixel-tall control. Source rows 0..5 go to 0..5, rows 5..15 stretch to 5..35, and
            ' rows 15..20 go to 35..40. If every split value is 0, the middle band is the whole
            ' image stretched over the whole client area.
            If m_Split.Width1 = 0 Or m_Split.Width2 = 0 Then '横向不切
                g.DrawImage(imgBack, New Rectangle(0, 0, Me.ClientRectangle.Width, m_Split.Height1), New Rectangle(0, 0, imgBack.Width, m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(0, m_Split.Height1, Me.ClientRectangle.Width, Me.ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, imgBack.Width, imgBack.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(0, Me.ClientRectangle.Height - m_Split.Height2, Me.ClientRectangle.Width, m_Split.Height2), New Rectangle(0, imgBack.Height - m_Split.Height2, imgBack.Width, m_Split.Height2), GraphicsUnit.Pixel)
            ElseIf m_Split.Height1 = 0 Or m_Split.Height2 = 0 Then '纵向不切
                g.DrawImage(imgBack, New Rectangle(0, 0, m_Split.Width1, Me.ClientRectangle.Height), New Rectangle(0, 0, m_Split.Width1, imgBack.Height), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(m_Split.Width1, 0, Me.ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), Me.ClientRectangle.Height), New Rectangle(m_Split.Width1, 0, imgBack.Width - (m_Split.Width1 + m_Split.Width2), imgBack.Height), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, Me.ClientRectangle.Height), New Rectangle(imgBack.Width - m_Split.Width2, 0, m_Split.Width2, imgBack.Height), GraphicsUnit.Pixel)
            Else
                '九格切法
                g.DrawImage(imgBack, New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), GraphicsUnit.Pixel)
                ' Nine-slice case. Corners are copied at native size, top and bottom edges stretch
                ' only horizontally, left and right edges stretch only vertically, and the centre
                ' stretches both ways.
                g.DrawImage(imgBack, New Rectangle(m_Split.Width1, 0, Me.ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), New Rectangle(m_Split.Width1, 0, imgBack.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), New Rectangle(imgBack.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(0, m_Split.Height1, m_Split.Width1, Me.ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, m_Split.Width1, imgBack.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(m_Split.Width1, m_Split.Height1, Me.ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), Me.ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(m_Split.Width1, m_Split.Height1, imgBack.Width - (m_Split.Width1 + m_Split.Width2), imgBack.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, Me.ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(imgBack.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, imgBack.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(0, Me.ClientRectangle.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), New Rectangle(0, imgBack.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(m_Split.Width1, Me.ClientRectangle.Height - m_Split.Height2, Me.ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), New Rectangle(m_Split.Width1, imgBack.Height - m_Split.Height2, imgBack.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(imgBack, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, Me.ClientRectangle.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), New Rectangle(imgBack.Width - m_Split.Width2, imgBack.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), GraphicsUnit.Pixel)
            End If
        End If
        '背景绘制
        Dim iXLeftHoldPlace As Integer = 0
        Dim iXRightHoldPlace As Integer = 0
        ' The top offset starts at 1, and the text heights below add 1 back. With no icon the text
        ' box therefore starts at y=1 and is Me.Height tall.
        Dim iYTopHoldPlace As Integer = 1
        Dim iYBomHoldPlace As Integer = 0

        If Not Me.ndIconImage Is Nothing Then
            ' The icon is positioned inside the client area according to ndIconImageAlign.
            Dim p As Point = GraphicSupport.GetPointAligned( _
                                    ndIconImage.Size, _
                                    New Point(0, 0), _
                                    New Size(Me.ClientRectangle.Width, Me.ClientRectangle.Height), _
                                    4, _
                                    4, _
                                    4, _
                                    4, _
                                    ndIconImageAlign _
                                    )

            Dim imgIcon As Image = IIf(Me.Enabled, ndIconImage, GraphicSupport.GetDisabledImage(ndIconImage))

            g.DrawImage(imgIcon, p.X, p.Y, imgIcon.Width, imgIcon.Height)

            ' Left and right alignments reserve the icon width plus 5 pixels horizontally.
            ' TopCenter and BottomCenter reserve the icon height. MiddleCenter reserves nothing.
            ' Example: a 16-pixel icon at MiddleLeft gives iXLeftHoldPlace=21, so the text width
            ' becomes Me.Width-21.
            If ndIconHoldPlace Then
                Select Case ndIconImageAlign
                    Case System.Drawing.ContentAlignment.BottomCenter
                        iYBomHoldPlace += imgIcon.Height
                    Case System.Drawing.ContentAlignment.MiddleLeft, System.Drawing.ContentAlignment.TopLeft, System.Drawing.ContentAlignment.BottomLeft
                        iXLeftHoldPlace += imgIcon.Width + 5
                    Case System.Drawing.ContentAlignment.MiddleRight, System.Drawing.ContentAlignment.TopRight, System.Drawing.ContentAlignment.BottomRight
                        iXRightHoldPlace += imgIcon.Width + 5
                    Case System.Drawing.ContentAlignment.TopCenter
                        iYTopHoldPlace += imgIcon.Height
                End Select
            End If
        End If
        Dim sizeText As New System.Drawing.SizeF
        '计算主文字大小

        sizeText = g.MeasureString(ndText, ndTextFont)
        ' Assigning the Single height to an Integer rounds it to the nearest whole pixel.
        Dim iMainTextHeight As Integer = sizeText.Height
        '计算提示文字大小

        Dim iToolTipHeight As Integer = 0
        ' AndAlso skips the measuring and drawing when the on-button tooltip is switched off.
        If ndShowToolTipOnButton AndAlso ndToolTip.Trim.Length > 0 Then
            sizeText = g.MeasureString(ndToolTip, ndToolTipFont)
            iToolTipHeight = sizeText.Height

            ' Each box's height is adjusted by the other text's measured height, so the two texts
            ' share one alignment without landing on the same spot. Example: Height 40, no icon,
            ' tooltip height 12, main text height 14. The tooltip box is 40+14=54 tall and the
            ' main box is 40-12=28 tall.
            GraphicSupport.WriteText(g, ndToolTip, ndToolTipFont, Me.Enabled, ndTextAlign, ndToolTipColor, iXLeftHoldPlace, iYTopHoldPlace, Me.Width - (iXLeftHoldPlace + iXRightHoldPlace), Me.Height - (iYTopHoldPlace + iYBomHoldPlace) + 1 + iMainTextHeight)
        End If
        ' Main text uses the same left and top offsets as the tooltip, and its height shrinks by
        ' iToolTipHeight. That height stays 0 when no tooltip is drawn.
        GraphicSupport.WriteText(g, ndText, ndTextFont, Me.Enabled, ndTextAlign, ndTextColor, iXLeftHoldPlace, iYTopHoldPlace, Me.Width - (iXLeftHoldPlace + iXRightHoldPlace), Me.Height - (iYTopHoldPlace + iYBomHoldPlace) + 1 - iToolTipHeight)
    End Sub

    ''' <summary>
    ''' With auto size on, any resize snaps back to the current background image's size. Setting
    ''' Size raises Resize again, but the second pass finds the size unchanged.
    ''' </summary>
    Private Sub ndButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Invalidate()
        If Me.ndAutoSize AndAlso Not m_imgBackImage Is Nothing Then Me.Size = m_imgBackImage.Size
    End Sub

    Private Sub ndButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Shows the down image, or the leave image when no down image is set. If that is Nothing
        ' too, no background is drawn.
        m_imgBackImage = IIf(Not Me.ndImageMouseDown Is Nothing, Me.ndImageMouseDown, Me.ndImageMouseLeave)
        Me.Invalidate()
    End Sub

    Private Sub ndButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' Leaving always returns to the resting image.
        m_imgBackImage = Me.ndImageMouseLeave
        Me.Invalidate()
    End Sub

    Private Sub ndButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Hover is applied only while the left button is not held, so the down image stays during
        ' a press. The reference check avoids repainting on every move once hover is already
        ' shown.
        If e.Button <> Windows.Forms.MouseButtons.Left AndAlso m_imgBackImage IsNot Me.ndImageMouseHover Then
            m_imgBackImage = IIf(Not Me.ndImageMouseHover Is Nothing, Me.ndImageMouseHover, Me.ndImageMouseLeave)
            Me.Invalidate()
        End If
        ' Re-enabled on each move because MouseUp deactivates it.
        m_ToolTipControl.Active = True
    End Sub

    Private Sub ndButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Deactivating the tooltip and setting its text again hides it after a click. The
        ' background is not restored here; it stays on the down image until the next move or
        ' leave.
        m_ToolTipControl.Active = False
        m_ToolTipControl.SetToolTip(Me, Me.ndToolTip)
    End Sub

    ''' <summary>
    ''' Sizes the control from the first image that is set, checking leave, then hover, then down.
    ''' It repaints even when auto size is off, because the image setters rely on it for their
    ''' repaint.
    ''' </summary>
    Private Sub ReSetSize()
        If Me.ndAutoSize Then
            If ndImageMouseLeave IsNot Nothing Then
                Me.Size = Me.ndImageMouseLeave.Size
            ElseIf ndImageMouseHover IsNot Nothing Then
                Me.Size = Me.ndImageMouseHover.Size
            ElseIf ndImageMouseDown IsNot Nothing Then
                Me.Size = Me.ndImageMouseDown.Size
            End If
        End If
        Me.Invalidate()
    End Sub

    Private Const WS_EX_TRANSPARENT As Integer = 32

    ''' <summary>
    ''' Adds the Win32 WS_EX_TRANSPARENT extended style at window creation. Windows beneath paint
    ''' first, so parts of the button that its images leave uncovered show what lies behind it.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or WS_EX_TRANSPARENT
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Repaints the button and also the parent's area under it, including the parent's children.
    ''' Because of the transparent style, this lets the backdrop redraw before the button. Mouse
    ''' handlers and ReSetSize call only Invalidate.
    ''' </summary>
    Public Sub InvalidateEx()
        Me.Invalidate()
        If Not Me.Parent Is Nothing Then
            Me.Parent.Invalidate(New Rectangle(Me.Location, Me.Size), True)
        End If
    End Sub

End Class

' Draws the window background from one skin image cut by a four-number split into fixed-size edge
' pieces and stretched middle pieces. It then draws a title mark at a set client position and a
' watermark placed back from the bottom-right corner. Every appearance property stores its value
' and calls Invalidate, so OnPaint redraws with the new setting. Resizing also invalidates, so the
' stretched pieces follow the client size. The mouse handlers share a grab point and a pressed
' flag, which let the user drag the window by its client area while FormBorderStyle is None.
Imports System.ComponentModel

Public Class ndGuiForm

#Region "私有变量"

    ''' <summary>
    ''' Grab point in client coordinates. The form moves with the cursor, so the cursor's client
    ''' offset returns to this point after each move, and e.Location minus this point is the
    ''' movement since the previous MouseMove.
    ''' </summary>
    Private m_MousePoint As Point       '原位置
    ''' <summary>
    ''' Set by a press of any button, but cleared in Form_MouseUp only while the form is borderless.
    ''' </summary>
    Private m_MouseDown As Boolean      '鼠标是否按下
    Private m_GuiBackground As Image    '窗口背景图片
    Private m_GuiTitlemark As Image     '窗口左上角图标
    Private m_GuiWatermark As Image     '窗口右下角标志
    ''' <summary>
    ''' Starts as all zeros. OnPaint then takes the horizontal branch with zero-height top and
    ''' bottom bands, so the whole image is stretched over the whole client area.
    ''' </summary>
    Private m_Split As ndGuiSplitStructure '背景图片切割位置
    Private m_GuiTitlemarkLocation As Point '窗口图标位置
    ''' <summary>
    ''' Offset measured back from the bottom-right corner: (100, 40) puts the watermark's top-left
    ''' corner 100 px left of the right edge and 40 px above the bottom.
    ''' </summary>
    Private m_GuiWatermarkLocation As Point '窗口标志位置

#End Region

#Region "公有属性"

    ''' <summary>
    ''' 窗口背景
    ''' </summary>
    Public Property ndGuiBackground() As Image
        Get
            Return m_GuiBackground
        End Get
        Set(ByVal Value As Image)
            m_GuiBackground = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 窗口左上角图标
    ''' </summary>
    Public Property ndGuiTitlemark() As Image
        Get
            Return m_GuiTitlemark
        End Get
        Set(ByVal Value As Image)
            m_GuiTitlemark = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 窗口右下角标志
    ''' </summary>
    Public Property ndGuiWatermark() As Image
        Get
            Return m_GuiWatermark
        End Get
        Set(ByVal Value As Image)
            m_GuiWatermark = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 背景图片的切割位置
    ''' </summary>
    <Category("PriviZo 属性"), Description("背景图片的切割位置（Width1,Height1,Width2,Height2）")> _
    Public Property ndSplit() As String
        Get
            ' Gives "Width1,Height1,Width2,Height2", the same form the setter parses.
            Return m_Split.GetString
        End Get
        Set(ByVal Value As String)
            ' Text that cannot be parsed into four numbers resets all four values to zero, which
            ' makes OnPaint stretch the whole image.
            m_Split = New ndGuiSplitStructure(Value)
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 窗口左上角图标位置
    ''' </summary>
    Public Property ndGuiTitlemarkLocation() As Point
        Get
            Return m_GuiTitlemarkLocation
        End Get
        Set(ByVal Value As Point)
            m_GuiTitlemarkLocation = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 窗口右下角标志位置
    ''' </summary>
    Public Property ndGuiWatermarkLocation() As Point
        Get
            Return m_GuiWatermarkLocation
        End Get
        Set(ByVal Value As Point)
            m_GuiWatermarkLocation = Value
            Invalidate()
        End Set
    End Property

#End Region

#Region "事件函数"

    ''' <summary>
    ''' 绘制窗口
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim gfx As Graphics = e.Graphics
        If Not m_GuiBackground Is Nothing Then '存在背景
            ' A zero in either width cuts the image into three horizontal bands, each stretched
            ' across the full client width. The later branches run only when both widths are
            ' nonzero.
            If m_Split.Width1 = 0 OrElse m_Split.Width2 = 0 Then '横向分割
                gfx.DrawImage(m_GuiBackground, New Rectangle(0, 0, ClientRectangle.Width, m_Split.Height1), New Rectangle(0, 0, m_GuiBackground.Width, m_Split.Height1), GraphicsUnit.Pixel)
                ' Middle band example: with an image 200 high, Height1 = 30, Height2 = 20 and a
                ' client area 500 high, source rows 30 to 180 (150 rows) are stretched into 450
                ' rows starting at y = 30.
                gfx.DrawImage(m_GuiBackground, New Rectangle(0, m_Split.Height1, ClientRectangle.Width, ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, m_GuiBackground.Width, m_GuiBackground.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                ' Anchored to the client bottom, so the bottom band keeps its pixel height at any
                ' window size.
                gfx.DrawImage(m_GuiBackground, New Rectangle(0, ClientRectangle.Height - m_Split.Height2, ClientRectangle.Width, m_Split.Height2), New Rectangle(0, m_GuiBackground.Height - m_Split.Height2, m_GuiBackground.Width, m_Split.Height2), GraphicsUnit.Pixel)
            ElseIf m_Split.Height1 = 0 OrElse m_Split.Height2 = 0 Then '纵向分割
                gfx.DrawImage(m_GuiBackground, New Rectangle(0, 0, m_Split.Width1, ClientRectangle.Height), New Rectangle(0, 0, m_Split.Width1, m_GuiBackground.Height), GraphicsUnit.Pixel)
                ' Middle column takes whatever width the two fixed side columns leave, in both the
                ' image and the client area.
                gfx.DrawImage(m_GuiBackground, New Rectangle(m_Split.Width1, 0, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), ClientRectangle.Height), New Rectangle(m_Split.Width1, 0, m_GuiBackground.Width - (m_Split.Width1 + m_Split.Width2), m_GuiBackground.Height), GraphicsUnit.Pixel)
                gfx.DrawImage(m_GuiBackground, New Rectangle(ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, ClientRectangle.Height), New Rectangle(m_GuiBackground.Width - m_Split.Width2, 0, m_Split.Width2, m_GuiBackground.Height), GraphicsUnit.Pixel)
            Else
                '左上
                gfx.DrawImage(m_GuiBackground, New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), GraphicsUnit.Pixel)
                ' Nine-slice case: corners are copied unscaled, top and bottom edges stretch only
                ' horizontally, side edges stretch only vertically, and the center stretches both
                ' ways.
                gfx.DrawImage(m_GuiBackground, New Rectangle(m_Split.Width1, 0, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), New Rectangle(m_Split.Width1, 0, m_GuiBackground.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), GraphicsUnit.Pixel)
                gfx.DrawImage(m_GuiBackground, New Rectangle(ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), New Rectangle(m_GuiBackground.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), GraphicsUnit.Pixel)
                '左中
                gfx.DrawImage(m_GuiBackground, New Rectangle(0, m_Split.Height1, m_Split.Width1, ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, m_Split.Width1, m_GuiBackground.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                '中中
                gfx.DrawImage(m_GuiBackground, New Rectangle(m_Split.Width1, m_Split.Height1, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(m_Split.Width1, m_Split.Height1, m_GuiBackground.Width - (m_Split.Width1 + m_Split.Width2), m_GuiBackground.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                '右中
                gfx.DrawImage(m_GuiBackground, New Rectangle(ClientRectangle.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(m_GuiBackground.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, m_GuiBackground.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                '左下
                gfx.DrawImage(m_GuiBackground, New Rectangle(0, ClientRectangle.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), New Rectangle(0, m_GuiBackground.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), GraphicsUnit.Pixel)
                '中下
                gfx.DrawImage(m_GuiBackground, New Rectangle(m_Split.Width1, ClientRectangle.Height - m_Split.Height2, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), New Rectangle(m_Split.Width1, m_GuiBackground.Height - m_Split.Height2, m_GuiBackground.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), GraphicsUnit.Pixel)
                '右下
                gfx.DrawImage(m_GuiBackground, New Rectangle(ClientRectangle.Width - m_Split.Width2, ClientRectangle.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), New Rectangle(m_GuiBackground.Width - m_Split.Width2, m_GuiBackground.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), GraphicsUnit.Pixel)
            End If
        End If
        ' Drawn after the background so it sits on top, at the image's own size and at a fixed
        ' client position.
        If Not m_GuiTitlemark Is Nothing Then gfx.DrawImage(m_GuiTitlemark, m_GuiTitlemarkLocation.X, m_GuiTitlemarkLocation.Y, m_GuiTitlemark.Width, m_GuiTitlemark.Height) '窗口图标
        ' Example: a client area 400×300 with location (100, 40) draws the watermark at (300,
        ' 260).
        If Not m_GuiWatermark Is Nothing Then gfx.DrawImage(m_GuiWatermark, ClientRectangle.Width - m_GuiWatermarkLocation.X, ClientRectangle.Height - m_GuiWatermarkLocation.Y, m_GuiWatermark.Width, m_GuiWatermark.Height) '窗口标志
    End Sub

    ''' <summary>
    ''' 窗口大小变化时
    ''' </summary>
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Repaints the whole client area so every stretched piece is recalculated for the new
        ' size.
        Invalidate() '重新绘制窗口
    End Sub

    ''' <summary>
    ''' 鼠标按下
    ''' </summary>
    Private Sub Form_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Records the grab point that Form_MouseMove measures against and starts the drag.
        m_MousePoint = e.Location
        m_MouseDown = True
    End Sub

    ''' <summary>
    ''' 鼠标移动
    ''' </summary>
    Private Sub Form_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Dragging needs a borderless form, a recorded press and the left button held. The
        ' movement is measured in client coordinates against the grab point.
        If FormBorderStyle = FormBorderStyle.None AndAlso m_MouseDown AndAlso e.Button = MouseButtons.Left Then '矫正鼠标位置
            ' Example: grabbed at (50, 10) and now at (60, 15), the form moves 10 px right and 5
            ' px down, which puts the cursor back at (50, 10) in client terms.
            Location = New Point(Left + (e.X - m_MousePoint.X), Top + (e.Y - m_MousePoint.Y))
        End If
    End Sub

    ''' <summary>
    ''' 鼠标抬起
    ''' </summary>
    Private Sub Form_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Clearing the flag stops later mouse moves from dragging until the next press.
        If FormBorderStyle = FormBorderStyle.None Then m_MouseDown = False
    End Sub

#End Region

End Class

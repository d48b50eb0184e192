Imports System
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' 完成了事件的添加，ESC键关闭等等
''' </summary>
Public Class ndForm
    Inherits Form

#Region "$$属性变量$$"
    Private m_colFormControls As Collection            '窗体所有的控件
    Private m_PressEscCanClose As Boolean = True       '按ESC键是否可以关闭窗体
    Private m_CanClose As Boolean = True               '是否能关闭窗体

#End Region
    Private Sub ndForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without KeyPreview the form's KeyDown never sees ESC while a child control has focus.
        Me.KeyPreview = True                           '设置KeyPress事件捕获窗体按键事件 
        InitControls()                                 '初始化控件
        SetSkinInterface()
        SetInterface()                                 '设置界面
        BeforeFormShow()                               '显示窗体前修正事件        
        Me.Update()
        If Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None Then
            Dim workingArea = Screen.FromControl(Me).WorkingArea
            ' Mod by the width of the screen at the origin, e.g. a working area at X=1920 beside a
            ' 1920-wide screen becomes X=0, and one at X=0 stays 0.
            workingArea.X = workingArea.X Mod Screen.GetBounds(New Point()).Width
            ' For a borderless form, maximizing uses these bounds, so it fills the working area
            ' rather than the whole screen.
            Me.MaximizedBounds = workingArea
        End If
        ' Pending messages are handled here so the form has painted before it is activated.
        Application.DoEvents()
        Me.Activate()
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' The base call raises FormClosing first, so any Cancel set by its handlers is kept below.
        MyBase.OnFormClosing(e)

        Dim blnCancelClose As Boolean = False
        BeforeFormClose(blnCancelClose)                '关闭窗体前修正事件
        ' Closing is cancelled when a handler cancelled it, CanClose is False or BeforeFormClose
        ' set the flag.
        e.Cancel = e.Cancel OrElse Not CanClose OrElse blnCancelClose '是否取消这个事件
    End Sub


    ''' <summary>
    ''' 按ESC键关闭窗体
    ''' </summary>
    Private Sub ndForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If m_PressEscCanClose AndAlso e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

#Region "$$常用函数$$"

    ''' <summary>
    ''' 未继承窗体 找到窗体所有控件并保存到集合中
    ''' </summary>
    Protected Sub FillControlsToCollection()
        ' A new collection is made each time, so calling this again rebuilds the list instead of
        ' adding to it.
        m_colFormControls = New Collection
        FillControls(Me)
    End Sub
    ''' <summary>
    ''' 将窗体所有控件填入集合中
    ''' </summary>
    Protected Sub FillControls(ByVal pObjControl As Object)
        Dim objControlTemp   As Control
        Dim objControl        As Object
        For Each objControl In pObjControl.Controls()
            objControlTemp = CType(objControl, Control)
            ' Only the first control found with a given name is kept, and children are searched
            ' depth-first after their parent.
            If Not m_colFormControls.Contains(objControlTemp.Name) Then
                m_colFormControls.Add(objControlTemp, objControlTemp.Name)
            End If
            FillControls(objControlTemp)
        Next
    End Sub

#End Region

#Region "$$需要任意窗体重写的事件$$"
    ''' <summary>
    ''' 在InitControls函数下面调用这个函数 设置外观！！
    ''' </summary>
    Protected Overridable Sub SetInterface()
    End Sub

    Protected Overridable Sub SetSkinInterface()
    End Sub

    ''' <summary>
    ''' 初始化窗体控件 打开字典 设置LOGO等等
    ''' </summary>
    Protected Overridable Sub InitControls()
    End Sub

    ''' <summary>
    ''' 在InitControls后 Form处于Show以前
    ''' </summary>
    Protected Overridable Sub BeforeFormShow()
    End Sub

    ''' <summary>
    ''' 在窗体关闭以前，处于覆盖窗体关闭事件 窗体还没有关闭
    ''' 在这块可以更改，退出程序，缓存最后一条命令
    ''' </summary>
    Protected Overridable Sub BeforeFormClose(ByRef pblnCancelClose As Boolean)

    End Sub
#End Region

#Region "$$公共函数$$"

    ''' <summary>
    ''' 检查这个窗体是否可用
    ''' </summary>
    Public Overridable Function IsUseable() As Boolean
    End Function
#End Region

#Region "$$属性$$"
    Public ReadOnly Property FormControls() As Collection
        Get
            Return m_colFormControls
        End Get
    End Property

    ''' <summary>
    ''' 按ESC键可以关闭这个窗体
    ''' </summary>
    Public Property PressEscCanClose() As Boolean
        Get
            Return m_PressEscCanClose
        End Get
        Set(ByVal value As Boolean)
            m_PressEscCanClose = value
        End Set
    End Property

    ''' <summary>
    ''' 在切换窗口过程当中，是否能够关闭
    ''' </summary>
    Public Property CanClose() As Boolean
        Get
            Return m_CanClose
        End Get
        Set(ByVal value As Boolean)
            m_CanClose = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' 窗体切割大小结构
''' </summary>
Public Structure ndGuiSplitStructure
    ''' <summary>
    ''' 初始化窗体切割大小
    ''' </summary>
    Public Sub New(ByVal Width1 As Integer, ByVal Height1 As Integer, ByVal Width2 As Integer, ByVal Height2 As Integer)
        m_intWidth1 = Width1
        m_intHeight1 = Height1
        m_intWidth2 = Width2
        m_intHeight2 = Height2
    End Sub

    ''' <summary>
    ''' 从字符串初始化窗体切割大小
    ''' </summary>
    Public Sub New(ByVal PointString As String)
        Try
            ' Split on commas. The array is held as Object, so the assignments below convert each
            ' part to Integer at run time. Parts after the fourth are ignored.
            Dim WHWH As Object = Split(PointString, ",")
            m_intWidth1 = WHWH(0)
            m_intHeight1 = WHWH(1)
            m_intWidth2 = WHWH(2)
            m_intHeight2 = WHWH(3)
        Catch ex As Exception
            ' Fewer than four parts or a non-numeric part throws. The reset then discards any
            ' values already assigned, so all four end up zero.
            m_intWidth1 = 0
            m_intHeight1 = 0
            m_intWidth2 = 0
            m_intHeight2 = 0
        End Try
    End Sub

    ''' <summary>
    ''' 获取字符串格式数据
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GetString() As String
        Get
            ' Matches the format the string constructor parses, so the value round-trips through
            ' ndGuiForm.ndSplit.
            Return m_intWidth1 & "," & m_intHeight1 & "," & m_intWidth2 & "," & m_intHeight2
        End Get
    End Property
    Private m_intWidth1 As Integer
    Public Property Width1() As Integer
        Get
            Return m_intWidth1
        End Get
        Set(ByVal Value As Integer)
            m_intWidth1 = Value
        End Set
    End Property
    Private m_intHeight1 As Integer
    Public Property Height1() As Integer
        Get
            Return m_intHeight1
        End Get
        Set(ByVal Value As Integer)
            m_intHeight1 = Value
        End Set
    End Property
    Private m_intWidth2 As Integer
    Public Property Width2() As Integer
        Get
            Return m_intWidth2
        End Get
        Set(ByVal Value As Integer)
            m_intWidth2 = Value
        End Set
    End Property
    Private m_intHeight2 As Integer
    Public Property Height2() As Integer
        Get
            Return m_intHeight2
        End Get
        Set(ByVal Value As Integer)
            m_intHeight2 = Value
        End Set
    End Property

    ''' <summary>
    ''' 重写ToString方法
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Writes labelled fields with no separators between them. This is not the comma form that
        ' the string constructor reads.
        Return "Width1=" & Width1 & "Height1=" & Height1 & "Width2=" & Width2 & "Height2=" & Height2
    End Function
End Structure

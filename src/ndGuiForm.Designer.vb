<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ndGuiForm
    Inherits ndForm

#Region "私有变量"

    Private components As System.ComponentModel.IContainer

#End Region

#Region "释放窗体"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (Not components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Windows 窗体设计器生成的代码 "

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

End Class

' Lets the user pick one of three phone-manager programs (keys "iphone", "wm" and "s60"), finds
' its executable and starts it. On load, a string dictionary of saved paths is read from a binary
' config file, and then the iPhone choice runs at once. Each button handler first sends a command
' string through WriteCmd, then gets a path from GetPath. GetPath uses the dictionary or asks the
' user for a file, checks the file with CheckVersion, and saves accepted paths through SaveConfig.
' Reading the config goes through ConfigBinder, which limits the types that can be created.
Imports System.IO

Public Class LauncherForm
    ''' <summary>
    ''' TrimEnd drops a trailing backslash so the join never doubles it; "C:\Common Files\" and
    ''' "C:\Common Files" both give "C:\Common Files\PriviZo\pritaTor.cfg".
    ''' </summary>
    Private configPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles).TrimEnd("\"c) + "\PriviZo\pritaTor.cfg"
    Private AppPathDic As Dictionary(Of String, String) = New Dictionary(Of String, String)

    Private Sub LauncherForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadConfig()
        ' Runs the iPhone choice during Load, so a successful launch (or an already running
        ' assistant) closes the form before the user can pick another button.
        Me.btnChooseiPhone_Click(Me, New System.EventArgs)
    End Sub

    Private Sub btnChooseiPhone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChooseiPhone.Click
        My.Application.WriteCmd(".i")

        ' When IsRunning is True, the lookup and launch are skipped and the form just closes.
        If Not My.Application.IsRunning Then
            '首先检查手机助手是否已经启动... 如果已经启动了手机助手|就私下不写娘胎类了
            Dim IPSPath As String = Me.GetPath("iphone")
            '获取程序的路径... 获取失败就退出啦~
            If Not IPSPath = "" Then
                '确定其余两个程序已经关闭之后，执行操作
                If Not My.Application.IPS_Process Is Nothing Then '检查是否我的IPS_PROCESS道具初始化过了~初始化过才能kill啊~
                    ' Cancel leaves the form open and launches nothing; a failing Kill is ignored
                    ' and the launch still goes ahead.
                    If MessageBox.Show("发现旧版本的手机助手正在运行，是否立刻结束该程序？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                        Try
                            My.Application.IPS_Process.Kill()
                        Catch
                        End Try
                    Else
                        Exit Sub
                    End If
                End If
                Me.Run91(IPSPath)
            Else
                Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    Private Sub btnChooseWM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChooseWM.Click
        My.Application.WriteCmd(".w")
        ' The "wm" choice is checked against wSupportVersion instead of the default
        ' iSupportVersion.
        Dim WMPath As String = Me.GetPath("wm", My.MyApplication.wSupportVersion)

        If Not WMPath = "" Then
            If Not My.Application.WPS_Process Is Nothing Then
                If MessageBox.Show("发现旧版本的手机助手正在运行，是否立刻结束该程序？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                    Try
                        My.Application.WPS_Process.Kill()
                    Catch
                    End Try
                Else
                    Exit Sub
                End If
            End If
            Me.Run91(WMPath)
        Else
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub btnChooseS60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChooseS60.Click
        My.Application.WriteCmd(".s")
        Dim S60Path As String = Me.GetPath("s60", My.MyApplication.sSupportVersion)

        If Not S60Path = "" Then
            If Not My.Application.SPS_Process Is Nothing Then
                If MessageBox.Show("发现旧版本的手机助手正在运行，是否立刻结束该程序？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                    Try
                        My.Application.SPS_Process.Kill()
                    Catch
                    End Try
                Else
                    Exit Sub
                End If
            End If
            Me.Run91(S60Path)
        Else
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub Run91(ByVal path As String)
        Try
            If My.Computer.FileSystem.FileExists(path) Then
                ' A missing file or a failing start is silently ignored, and the callers still
                ' close the form afterwards.
                System.Diagnostics.Process.Start(path)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadConfig()
        ' If the config file does not exist, the dictionary stays empty.
        AppPathDic.Clear()
        If My.Computer.FileSystem.FileExists(configPath) Then
            AppPathDic = Deserialize(Of Dictionary(Of String, String))(configPath)
            ' Deserialize returns Nothing on any failure, including a type rejected by
            ' ConfigBinder, so an unreadable file falls back to an empty dictionary.
            If AppPathDic Is Nothing Then
                AppPathDic = New Dictionary(Of String, String)()
            End If
        End If
    End Sub

    Private Sub SaveConfig()
        ' An empty dictionary is never written, so an existing file is not overwritten with
        ' nothing.
        If AppPathDic.Count > 0 Then
            Serialize(Of Dictionary(Of String, String))(configPath, AppPathDic)
        End If
    End Sub

    Private Function GetPath(ByVal key As String, Optional ByVal supportVersion As String = My.MyApplication.iSupportVersion) As String
        Dim path As String = ""
        ' Normalises the key; " S60" becomes "s60", and a Nothing key becomes "".
        key = (key + " ").Trim().ToLower()

        ' A saved path is used only while its file still exists; otherwise the user is asked
        ' again.
        If AppPathDic.ContainsKey(key) AndAlso My.Computer.FileSystem.FileExists(AppPathDic(key)) Then
            path = AppPathDic(key)
        Else
            MessageBox.Show("#系统找不到指定程序，请指定要运行的程序", "#提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Dim dlg As OpenFileDialog = New OpenFileDialog()
            dlg.Multiselect = False
            dlg.Filter = "#程序|*.exe"
            dlg.RestoreDirectory = True

            ' Cancelling the dialog returns "", which every caller treats as a reason to stop
            ' without closing.
            If dlg.ShowDialog() = DialogResult.OK Then
                path = dlg.FileName

                If My.Application.CheckVersion(path, supportVersion) Then
                    If AppPathDic.ContainsKey(key) Then
                        AppPathDic.Item(key) = path
                    Else
                        AppPathDic.Add(key, path)
                    End If

                    SaveConfig()
                Else
                    MessageBox.Show("选择的应用程序版本太低，不支持社区资源下载。请重新选择！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Asks again by recursion until the user picks a supported file or cancels;
                    ' the rejected file is never stored.
                    Return GetPath(key, supportVersion)
                End If
            End If
        End If

        Return path
    End Function

    Public Shared Function Deserialize(Of T)(ByVal file As String) As T
        Dim tObj As T = Nothing

        Try
            Dim formatter As Runtime.Serialization.IFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            ' With the binder set, only the types ConfigBinder accepts can be created from the
            ' file.
            formatter.Binder = New ConfigBinder()

            Using stream As System.IO.Stream = New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read)
                ' A file holding a different type makes CType throw; the Catch turns that into
                ' Nothing.
                tObj = CType(formatter.Deserialize(stream), T)
            End Using
        Catch
        End Try

        Return tObj
    End Function

    Public Shared Function Serialize(Of T)(ByVal file As String, ByVal tObj As T) As Boolean
        Try
            Dim formatter As Runtime.Serialization.IFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            ' FileMode.Create replaces the whole file. A failure returns False, which SaveConfig
            ' ignores.
            Using stream As System.IO.Stream = New FileStream(file, FileMode.Create, FileAccess.Write, FileShare.None)
                formatter.Serialize(stream, tObj)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    '只允许配置文件中的字符串字典类型
    Private NotInheritable Class ConfigBinder
        Inherits Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Passing False makes an unknown type name give Nothing, which the check below rejects
            ' with an exception.
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, False)
            Dim inner As Type = t
            ' An array is judged by its element type, so String() and KeyValuePair(Of String,
            ' String)() pass.
            If inner IsNot Nothing AndAlso inner.IsArray Then inner = inner.GetElementType()
            ' Allows only String and the generic Dictionary, KeyValuePair and
            ' GenericEqualityComparer types whose type arguments are all String; Dictionary(Of
            ' String, Integer), for example, is rejected.
            If inner Is Nothing OrElse Not (inner Is GetType(String) OrElse _
                (inner.IsGenericType AndAlso inner.Namespace = "System.Collections.Generic" AndAlso _
                 (inner.Name = "Dictionary`2" OrElse inner.Name = "KeyValuePair`2" OrElse inner.Name = "GenericEqualityComparer`1") AndAlso _
                 Array.TrueForAll(inner.GetGenericArguments(), Function(a) a Is GetType(String)))) Then
                Throw New Runtime.Serialization.SerializationException("Unexpected type in config: " & typeName)
            End If
            Return t
        End Function
    End Class
End Class

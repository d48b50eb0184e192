' Decides at startup whether this instance should run or hand its command-line argument to a phone
' suite that is already running. OnStartup scans the running processes by executable path,
' recording each matching suite's Process and checking its file version with CheckVersion and
' CompareVersion. If exactly one suite meets its version, WriteCmd drops the first argument into a
' share file tagged with that suite's extension, and startup is cancelled. If two or more qualify,
' IsRunning is set and normal startup continues.
Imports System.IO
Namespace My
    Partial Class MyApplication

        Public Const iSupportVersion As String = "2.2.1.83"
        Public Const wSupportVersion As String = "1.1.0.72"
        Public Const sSupportVersion As String = ""
        ''' <summary>
        ''' Folder for the command files that WriteCmd creates; CheckFolder builds it on demand.
        ''' </summary>
        ReadOnly ShareFilePath As String = My.Computer.FileSystem.SpecialDirectories.Temp + "\91Share\"

        ''' <summary>
        ''' Set by OnStartup when a matching path is seen; if several processes match, the last one
        ''' found is kept.
        ''' </summary>
        Public IPS_Process As Process = Nothing
        Public WPS_Process As Process = Nothing
        Public SPS_Process As Process = Nothing

        ''' <summary>
        ''' True only when at least two suites at supported versions are running; startup still
        ''' continues in that case.
        ''' </summary>
        Public IsRunning As Boolean = False

        ''' <summary>
        ''' Returning False cancels application startup. The process scan runs only when an argument
        ''' was passed, so a plain launch always starts normally.
        ''' </summary>
        Protected Overrides Function OnStartup(ByVal eventArgs As ApplicationServices.StartupEventArgs) As Boolean
            ''检测是否有无后缀的程序在运行
            If My.Application.CommandLineArgs.Count > 0 Then
                Dim IssupportProcessRunning As Boolean = False
                Dim WPsupportProcessRunning As Boolean = False
                Dim SPsupportProcessRunning As Boolean = False

                ' Reading Modules of another process can throw, for example when access is denied;
                ' the empty Catch skips that process.
                Dim processes As Process() = Process.GetProcesses()
                For Each p As Process In processes
                    Try
                        Dim path As String = GetProcessPath(p)
                        If Not String.IsNullOrEmpty(path) Then
                            ' Matched by a lowercased substring of the full path, so any folder
                            ' holding that executable name counts.
                            If (path.ToLower.Contains("iphone pc suite.exe")) Then
                                IPS_Process = p
                                IssupportProcessRunning = CheckVersion(path)
                            ElseIf (path.ToLower.Contains("panda pc suite.exe")) Then
                                WPS_Process = p
                                WPsupportProcessRunning = CheckVersion(path, wSupportVersion)
                            ElseIf (path.ToLower.Contains("sybian pc suite.exe")) Then
                                SPS_Process = p
                                SPsupportProcessRunning = CheckVersion(path, sSupportVersion)
                            End If

                        End If

                    Catch

                    End Try
                Next
                ' With one qualifying suite, the argument is forwarded and this instance exits;
                ' with none, startup proceeds normally.
                If (IssupportProcessRunning AndAlso WPsupportProcessRunning) OrElse (IssupportProcessRunning AndAlso SPsupportProcessRunning) OrElse (SPsupportProcessRunning AndAlso WPsupportProcessRunning) Then
                    IsRunning = True
                ElseIf (IssupportProcessRunning) Then
                    ' The extension tells readers of the share folder which suite the command is
                    ' meant for.
                    WriteCmd(".i")
                    Return False
                ElseIf (WPsupportProcessRunning) Then
                    WriteCmd(".w")
                    Return False
                ElseIf (SPsupportProcessRunning) Then
                    WriteCmd(".s")
                    Return False

                End If

            End If
            Return MyBase.OnStartup(eventArgs)
        End Function


        Public Function CheckVersion(ByVal path As String, Optional ByVal supportVersion As String = iSupportVersion) As Boolean
            Try
                Dim fileVersion As String = FileVersionInfo.GetVersionInfo(path).FileVersion
                ' Each suite is checked against its own lowest version, iSupportVersion unless given.
                Return CompareVersion(fileVersion, supportVersion) >= 0
            Catch
                Return False
            End Try
        End Function

        Public Function CompareVersion(ByVal ver1 As String, ByVal ver2 As String) As Integer
            If ver1.Length > 0 AndAlso ver2.Length > 0 Then
                ' The numbers between the dots are compared in turn; a missing one counts as 0.
                Dim nums1 As String() = ver1.Split("."c), nums2 As String() = ver2.Split("."c)
                Dim l As Integer = IIf(nums1.Length > nums2.Length, nums1.Length, nums2.Length)
                ReDim Preserve nums1(l - 1), nums2(l - 1)
                For i As Int16 = 0 To l - 1
                    ' Val reads only leading digits, so a part such as "83b" compares as 83.
                    If Val(nums1(i)) < Val(nums2(i)) Then
                        Return -1
                    End If
                    If Val(nums1(i)) > Val(nums2(i)) Then
                        Return 1
                    End If
                Next
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Saves the first command-line argument to a new file named by a GUID in "N" form, 32 hex
        ''' digits with no hyphens, so concurrent writers get distinct names.
        ''' </summary>
        Public Sub WriteCmd(ByVal extension As String)
            Dim cmd As String = ""
            If My.Application.CommandLineArgs.Count > 0 Then
                cmd = My.Application.CommandLineArgs.Item(0)
                CheckFolder(ShareFilePath)
                Dim path As String = ShareFilePath + System.Guid.NewGuid.ToString("N") + extension
                Using sw As New StreamWriter(path, False)
                    sw.Write(cmd)
                    sw.Flush()
                End Using

            End If

        End Sub


        ''' <summary>
        ''' Creates every missing level of the path and reports whether it exists afterwards; any
        ''' exception yields False.
        ''' </summary>
        Public Function CheckFolder(ByVal path As String) As Boolean
            Try
                Dim subPath As String = path.Replace("/", "\")
                Dim lvls As String() = subPath.Split("\"c)
                ' Each prefix is created in turn. "C:\T\91Share\" splits into "C:", "T", "91Share"
                ' and "", so the last join is the full path. A rooted "\tmp\91Share\" starts with
                ' the empty prefix, which is skipped.
                For n As Integer = 1 To lvls.Length
                    Dim item As String = String.Join("\", lvls, 0, n)
                    If item.Length > 0 AndAlso Not My.Computer.FileSystem.DirectoryExists(item) Then
                        My.Computer.FileSystem.CreateDirectory(item)
                    End If
                Next
                ' Checked again on the original path, so a failed creation is reported as False.
                Return My.Computer.FileSystem.DirectoryExists(path)
            Catch
                Return False
            End Try
        End Function


        ''' <summary>
        ''' The first module is the process's main executable. Modules may throw for protected
        ''' processes; the caller catches that.
        ''' </summary>
        Public Function GetProcessPath(ByVal p As Process) As String
            If p.Modules.Count > 0 Then
                Return p.Modules(0).FileName
            End If
            Return String.Empty
        End Function

        Public Sub WriteLog(ByVal text As String)
            Dim commonPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)
            ' Opened in append mode. TrimEnd avoids a doubled backslash; the log's folder is not
            ' created here.
            Using sw As StreamWriter = New StreamWriter(commonPath.TrimEnd("\"c) & "\PriviZo\pritaTor.log", True)
                sw.WriteLine(text)
                sw.Flush()
            End Using
        End Sub

    End Class
End Namespace

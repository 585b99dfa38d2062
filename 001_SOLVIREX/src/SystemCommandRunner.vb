' Starts DISM, cmd.exe and PowerShell as child processes and returns their text output, with a
' Boolean result passed back by reference. Each runner builds one ProcessStartInfo in one of two
' modes. In window mode the shell launches a visible console and no output is read. In hidden mode
' the standard output and error streams are redirected, and both are read before the exit code is
' checked. Each second overload without runOk forwards to the full version and drops the result
' flag. LaunchCMD calls RunCmd with fixed choices. Any exception is turned into its message, with
' runOk set to False, so callers should check runOk before treating the returned text as output.
Imports System.IO
Imports System.Text

Namespace SOLVIREX
''' <summary>
''' Stateless: every member is Shared and keeps no fields, so calls do not affect one another.
''' </summary>
Public Class SystemCommandRunner
    ''' <summary>
    ''' 执行DISM命令
    ''' </summary>
    Public Shared Function RunDism(args As String, ByRef runOk As Boolean, Optional showWindow As Boolean = False, Optional autoCloseWindow As Boolean = False, Optional forceEnglishOutput As Boolean = False) As String
        ' 保证DISM的输出是英文版，以保证能匹配本工具需要的字符串信息
        If forceEnglishOutput Then
            ' Trailing spaces are trimmed before the switch is added. For example, "/Online
            ' /Get-Features  " becomes "/Online /Get-Features /English", and an empty args becomes
            ' " /English".
            args = If(args.TrimEnd.Length > 0, args.TrimEnd + " /English", " /English")
        End If

        Try
            Dim psi As New ProcessStartInfo()
            If showWindow Then
                ' 使用 CMD 方式执行，显示 dism 窗口
                psi.FileName = Path.Combine(Environment.SystemDirectory, "cmd.exe")
                ' With autoCloseWindow False and args "/Online", the arguments are "/k dism
                ' /Online", which leaves the console open after DISM ends.
                Dim actions As String = If(autoCloseWindow, "/c", "/k") ' /c 执行终止 /k 执行保留
                psi.Arguments = $"{actions} dism {args}"
                ' UseShellExecute True is what makes a visible console possible here, but it rules
                ' out redirecting the streams, so this branch cannot capture text.
                psi.UseShellExecute = True
                psi.CreateNoWindow = False
            Else
                ' 直接执行 dism
                psi.FileName = Path.Combine(Environment.SystemDirectory, "dism.exe")
                psi.Arguments = args
                ' Redirection needs UseShellExecute False, so the hidden branch runs dism.exe
                ' directly rather than through cmd.exe.
                psi.UseShellExecute = False
                psi.RedirectStandardOutput = True
                psi.RedirectStandardError = True
                psi.CreateNoWindow = True
            End If

            ' Disposing the Process object at the end of Using releases its handle; it does not
            ' end the child process.
            Using proc = Process.Start(psi)
                ' 非显示模式时读取输出
                If showWindow Then
                    ' In window mode this is set without waiting, so True only means the process
                    ' was launched.
                    runOk = True
                    Return "" ' 这种情况下输出不捕获
                Else
                    ' stderr is read alongside stdout, so a full error pipe cannot stall DISM.
                    Dim errTask = proc.StandardError.ReadToEndAsync()
                    Dim output = proc.StandardOutput.ReadToEnd()
                    ' Result blocks until stderr reaches its end, which happens after stdout has
                    ' already been read to its end.
                    Dim err = errTask.Result
                    proc.WaitForExit() ' 等待完成再检查退出码
                    runOk = (proc.ExitCode = 0) ' 退出码为0表示成功
                    If runOk Then
                        Return output
                    Else
                        ' On a non-zero exit code the error stream's text wins; if it is empty,
                        ' the captured stdout is returned instead.
                        Return If(Not String.IsNullOrEmpty(err), err, output)
                    End If
                End If
            End Using
        Catch ex As Exception
            runOk = False
            ' A failure such as Process.Start throwing comes back as the exception text. Only
            ' runOk tells it apart from real output.
            Return ex.Message
        End Try
    End Function

    Public Shared Function RunDism(args As String, Optional showWindow As Boolean = False, Optional autoCloseWindow As Boolean = False, Optional forceEnglishOutput As Boolean = False) As String
        ' Nothing given to a ByRef Boolean makes VB pass a temporary, so the success flag is
        ' thrown away.
        Return RunDism(args, Nothing, showWindow, autoCloseWindow, forceEnglishOutput)
    End Function

    ''' <summary>
    ''' 执行CMD命令
    ''' </summary>
    ''' <param name="cmdLine">命令行字符串，可含 start 命令或其他 cmd 内建命令</param>
    ''' <param name="runOk">执行是否成功</param>
    ''' <param name="showWindow">是否显示命令行窗口并直接执行（UseShellExecute=True）</param>
    ''' <param name="autoCloseWindow">是否自动关闭窗口（仅在showWindow=True时生效）</param>
    ''' <param name="waitForExit">是否等待命令执行完毕再返回</param>
    ''' <param name="captureOutput">是否捕获输出（仅showWindow=False时生效）</param>
    ''' <param name="outputEncoding">输出编码（仅captureOutput=True时生效）</param>
    ''' <returns>执行输出或错误信息</returns>
    Public Shared Function RunCmd(cmdLine As String, ByRef runOk As Boolean, Optional showWindow As Boolean = False, Optional autoCloseWindow As Boolean = True, Optional waitForExit As Boolean = True, Optional captureOutput As Boolean = True, Optional outputEncoding As Encoding = Nothing) As String
        Try
            Dim psi As New ProcessStartInfo()
            Dim cmdPath As String = Path.Combine(Environment.SystemDirectory, "cmd.exe")

            If showWindow Then
                ' 显示cmd窗口，直接执行
                psi.FileName = cmdPath
                Dim actions As String = If(autoCloseWindow, "/c", "/k")
                psi.Arguments = $"{actions} {cmdLine}"
                psi.UseShellExecute = True
                psi.CreateNoWindow = False
            Else
                ' 不显示窗口
                psi.FileName = cmdPath
                ' Hidden runs always use /c and ignore autoCloseWindow, because a window nobody
                ' can see must end by itself.
                psi.Arguments = "/c " & cmdLine
                psi.UseShellExecute = False
                psi.CreateNoWindow = True

                ' 是否捕获输出: only a call that waits for the exit can take the output.
                If captureOutput AndAlso waitForExit Then
                    psi.RedirectStandardOutput = True
                    psi.RedirectStandardError = True
                    ' With no encoding given, the streams keep the default encoding of
                    ' ProcessStartInfo.
                    If outputEncoding IsNot Nothing Then
                        psi.StandardOutputEncoding = outputEncoding
                        psi.StandardErrorEncoding = outputEncoding
                    End If
                End If
            End If

            Using proc = Process.Start(psi)
                If showWindow Then
                    If waitForExit Then
                        ' With autoCloseWindow False (/k), this wait lasts until the user closes
                        ' the console window.
                        proc.WaitForExit()
                        ' With /c, cmd's exit code is the one left by the command line it ran.
                        runOk = proc.ExitCode = 0
                    Else
                        runOk = True
                    End If
                    Return ""
                Else
                    Dim stdout As String = ""
                    Dim stderr As String = ""

                    ' This is the same test used to set up redirection, so streams are only read
                    ' when they were redirected.
                    If captureOutput AndAlso waitForExit Then
                        ' stderr is read alongside stdout, so a full error pipe cannot stall the
                        ' command.
                        Dim stderrTask = proc.StandardError.ReadToEndAsync()
                        stdout = proc.StandardOutput.ReadToEnd()
                        stderr = stderrTask.Result
                    End If

                    If waitForExit Then
                        proc.WaitForExit()
                        runOk = proc.ExitCode = 0
                        If runOk Then
                            Return stdout
                        Else
                            ' Like RunDism, a failure prefers stderr and falls back to stdout.
                            Return If(Not String.IsNullOrEmpty(stderr), stderr, stdout)
                        End If
                    Else
                        ' 不等待退出
                        runOk = True
                        ' No output is read in this branch. runOk only reports that the process
                        ' started.
                        Return "" ' 无法获取退出码和输出
                    End If
                End If
            End Using
        Catch ex As Exception
            runOk = False
            Return ex.Message
        End Try
    End Function

    Public Shared Sub LaunchCMD(commandLine As String, Optional isShowWindow As Boolean = True)
        Dim runOk As Boolean
        ' Arguments are positional: window mode as given, autoCloseWindow False, waitForExit True,
        ' captureOutput False. With a window, /k keeps the console open and this call blocks until
        ' it is closed. Hidden, the command runs with /c and its result is discarded.
        RunCmd(commandLine, runOk, isShowWindow, False, True, False, Nothing)
    End Sub

    ''' <summary>
    ''' 执行PowerShell命令
    ''' </summary>
    ''' <param name="commands">命令内容，可以为命令字符串或脚本路径或命令数组</param>
    ''' <param name="runOk">执行结果</param>
    ''' <param name="showWindow">是否显示窗口</param>
    ''' <param name="autoCloseWindow">显示窗口时窗口执行完毕后自动关闭</param>
    ''' <param name="waitForExit">等待执行完毕</param>
    ''' <param name="captureOutput">捕获输出</param>
    ''' <param name="forceEnglishOutput">强制PowerShell输出英文版内容</param>
    ''' <param name="timeoutMs">设置超时时间(0表示不设置)</param>
    ''' <returns>执行输出或错误信息</returns>
    Public Shared Function RunPowerShell(commands As Object, ByRef runOk As Boolean,
                                   Optional showWindow As Boolean = False, Optional autoCloseWindow As Boolean = True,
                                   Optional waitForExit As Boolean = True, Optional captureOutput As Boolean = True,
                                   Optional forceEnglishOutput As Boolean = False, Optional timeoutMs As Integer = 0) As String
        Try
            ' Builds the path to Windows PowerShell inside the system directory, for example
            ' System32\WindowsPowerShell\v1.0\powershell.exe.
            Dim psexe = Path.Combine(Environment.SystemDirectory, "WindowsPowerShell", "v1.0", "powershell.exe")
            ' 如果不存在powershell.exe，就改为pwsh.exe
            If Not File.Exists(psexe) Then
                ' A bare file name is left for process start-up to find through the usual search
                ' path.
                psexe = "pwsh.exe"
            End If

            Dim psi As New ProcessStartInfo()
            Dim runArg As String = ""
            Dim isFileExecution As Boolean = False

            ' 判断commands类型和是否为文件路径
            If TypeOf commands Is String Then
                Dim cmdStr As String = CType(commands, String)
                ' A string counts as a script only when it ends in .ps1 and the file exists;
                ' anything else, including a missing .ps1 path, is run as command text.
                If cmdStr.Trim().EndsWith(".ps1", StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(cmdStr) Then
                    isFileExecution = True
                    runArg = $"-File ""{cmdStr}"""  ' 用-File执行脚本
                Else
                    runArg = cmdStr ' 直接作为命令字符串执行
                End If
            ElseIf TypeOf commands Is String() Then
                ' 数组情况下，将所有命令连接为一个字符串来执行（用;分隔）
                Dim arr() As String = CType(commands, String())
                If arr.Length = 0 Then
                    runOk = False
                    Return ""
                End If
                ' For example, {"Get-Date", "Get-Host"} becomes "Get-Date; Get-Host", so the
                ' commands run one after another in a single session.
                runArg = String.Join("; ", arr)
            Else
                ' Any other type, including Nothing, returns an empty string with runOk False and
                ' starts no process.
                runOk = False
                Return ""
            End If

            ' powershell 的 -Command用法
            Dim encoding = ""
            If captureOutput AndAlso Not showWindow Then
                encoding = "[Console]::OutputEncoding=[System.Text.Encoding]::UTF8;" ' 看上去没用但“加上”不会出现乱码，不加出现乱码
            End If
            If forceEnglishOutput Then
                If isFileExecution Then
                    ' 文件执行时改用 -Command 调用脚本，以便强制英文
                    Dim filePath As String = runArg.Replace("-File ", "").Trim(""""c)
                    runArg = $"-Command ""{encoding}$OutputEncoding=[System.Text.Encoding]::UTF8;[System.Globalization.CultureInfo]::CurrentCulture=0x0409;[System.Threading.Thread]::CurrentThread.CurrentUICulture=0x0409;& '{filePath}'"""
                    ' Cleared because the script now runs through -Command and no longer through
                    ' -File.
                    isFileExecution = False
                Else
                    runArg = $"-Command ""{encoding}$OutputEncoding=[System.Text.Encoding]::UTF8;[System.Globalization.CultureInfo]::CurrentCulture=0x0409;[System.Threading.Thread]::CurrentThread.CurrentUICulture=0x0409;{runArg}"""
                End If
            Else
                If isFileExecution Then
                    ' 需要设置输出编码时，改用 -Command 调用脚本
                    If encoding <> "" Then
                        Dim scriptPath As String = runArg.Replace("-File ", "").Trim(""""c)
                        runArg = $"-Command ""{encoding}& '{scriptPath}'"""
                        isFileExecution = False
                    End If
                Else
                    ' The call operator goes before the command alone, never before the encoding
                    ' assignment; after that prefix the command runs as its own statement.
                    runArg = $"-Command ""{If(encoding = "", "& ", encoding)}{runArg}"""
                End If
            End If

            If showWindow Then
                psi.FileName = psexe
                ' -NoExit keeps the window open after the command when it is not to close by itself.
                psi.Arguments = If(autoCloseWindow, runArg, "-NoExit " & runArg)
                psi.UseShellExecute = True
                psi.CreateNoWindow = False
            Else
                psi.FileName = psexe
                psi.Arguments = runArg
                psi.UseShellExecute = False
                psi.CreateNoWindow = True
                If captureOutput Then
                    psi.RedirectStandardOutput = True
                    psi.RedirectStandardError = True
                    psi.StandardOutputEncoding = System.Text.Encoding.UTF8 ' 不设utf8会乱码
                    psi.StandardErrorEncoding = System.Text.Encoding.UTF8
                End If
            End If

            Using proc = Process.Start(psi)
                If showWindow Then
                    ' 显示窗口模式不捕获输出，如果需要等待则WaitForExit
                    If waitForExit Then
                        If timeoutMs > 0 Then
                            ' When the wait times out, the method returns before reading ExitCode,
                            ' which would throw for a process still running. The process is not
                            ' stopped here.
                            If Not proc.WaitForExit(timeoutMs) Then
                                runOk = False
                                Return ""
                            End If
                        Else
                            proc.WaitForExit()
                        End If

                        runOk = proc.ExitCode = 0
                    Else
                        runOk = True
                    End If
                    Return ""
                Else
                    ' 非窗口模式下，根据 captureOutput 和 waitForExit 控制行为
                    Dim stdout As String = ""
                    Dim stderr As String = ""
                    If captureOutput Then
                        ' Both streams are read at the same time, so neither pipe can fill and stall
                        ' the command, and the timeout below counts from the start.
                        Dim stdoutTask = proc.StandardOutput.ReadToEndAsync()
                        Dim stderrTask = proc.StandardError.ReadToEndAsync()

                        If waitForExit Then
                            If timeoutMs > 0 Then
                                If Not proc.WaitForExit(timeoutMs) Then
                                    runOk = False
                                    Return ""
                                End If
                            Else
                                proc.WaitForExit()
                            End If

                            ' After the exit, each Result returns once its stream has ended.
                            stdout = stdoutTask.Result
                            stderr = stderrTask.Result
                            runOk = proc.ExitCode = 0
                            If runOk Then
                                Return stdout
                            Else
                                If Not String.IsNullOrEmpty(stderr) Then
                                    Return stderr
                                Else
                                    ' Unlike RunCmd, a failure with empty stderr returns an empty
                                    ' string and not the captured stdout.
                                    Return ""
                                End If
                            End If
                        Else
                            ' 不等待进程退出
                            runOk = True
                            ' Result blocks until stdout is closed, so this branch still waits for
                            ' the output to end even though waitForExit is False. Stderr is not
                            ' returned and the exit code is not checked.
                            Return stdoutTask.Result
                        End If

                    Else
                        ' 不捕获输出
                        If waitForExit Then
                            If timeoutMs > 0 Then
                                If Not proc.WaitForExit(timeoutMs) Then
                                    runOk = False
                                    Return ""
                                End If
                            Else
                                proc.WaitForExit()
                            End If

                            runOk = proc.ExitCode = 0
                            If runOk Then
                                ' Nothing was redirected in this branch, so stdout and stderr stay
                                ' empty and the text returned is always empty; only runOk carries
                                ' the result.
                                Return stdout
                            Else
                                If Not String.IsNullOrEmpty(stderr) Then
                                    Return stderr
                                Else
                                    Return ""
                                End If
                            End If
                        Else
                            ' 不等待进程退出也不捕获输出
                            runOk = True
                            ' True here only means the process was started.
                            Return ""
                        End If
                    End If
                End If
            End Using
        Catch ex As Exception
            ' As in RunDism and RunCmd, the exception message comes back in place of output.
            runOk = False
            ' Argument-building errors and start failures both end here, since the whole body is
            ' inside one Try.
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' 执行PowerShell命令
    ''' </summary>
    ''' <param name="commands">命令内容，可以为命令字符串或脚本路径或命令数组</param>
    ''' <param name="showWindow">是否显示窗口</param>
    ''' <param name="autoCloseWindow">显示窗口时窗口执行完毕后自动关闭</param>
    ''' <param name="waitForExit">等待执行完毕</param>
    ''' <param name="captureOutput">捕获输出</param>
    ''' <param name="forceEnglishOutput">强制PowerShell输出英文版内容</param>
    ''' <param name="timeoutMs">设置超时时间(0表示不设置)</param>
    ''' <returns>执行输出或错误信息</returns>
    Public Shared Function RunPowerShell(commands As Object, Optional showWindow As Boolean = False,
                               Optional autoCloseWindow As Boolean = True, Optional waitForExit As Boolean = True,
                               Optional captureOutput As Boolean = True, Optional forceEnglishOutput As Boolean = False,
                               Optional timeoutMs As Integer = 0) As String
        ' Nothing fills the ByRef runOk parameter with a temporary, so callers of this overload
        ' get only the text.
        Return RunPowerShell(commands, Nothing, showWindow, autoCloseWindow, waitForExit, captureOutput, forceEnglishOutput, timeoutMs)
    End Function

End Class
End Namespace

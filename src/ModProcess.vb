' Wrappers around Process.Start and Shell for launching external programs. They differ in whether
' they pass or quote arguments, wait, swallow exceptions or capture output.
' DoExecProc5MULTIRedirect is the one ModLicense uses: it runs a program hidden and returns what
' it wrote to standard output. DoStopProcess and DoKillProcess end running instances found by
' name.
Option Explicit On

Imports System
Imports System.Math
Imports System.String
Imports Microsoft.VisualBasic
Imports System.Diagnostics

Module ModProcess

    Public Sub DoExecProc1(ByVal sProcName As String)
        '*********************************************

        Dim p As Process = Process.Start(sProcName)
        ' Blocks the caller, with no timeout, until the started program exits.
        p.WaitForExit()           ' 処理が終了する
    End Sub


    Public Sub DoExecProc2(ByVal sProcName As String, ByVal intMSecWait As Integer)
        '*********************************************

        Dim p As Process = Process.Start(sProcName)
        ' Waits at most intMSecWait milliseconds; a program still running afterwards is left
        ' running.
        p.WaitForExit(intMSecWait)

        If p.HasExited Then
        Else
        End If
    End Sub

    Public Sub DoExecProc2WithArg(ByVal sProcName As String, ByVal sArg As String, ByVal intMSecWait As Integer)
        '*********************************************
        Try

            ' Any start failure, such as a missing file, is swallowed, and the caller gets no
            ' indication.
            Dim info As New ProcessStartInfo
            info.FileName = sProcName
            info.Arguments = sArg
            Dim p As Process = Process.Start(info)
            p.WaitForExit(intMSecWait)

            If p.HasExited Then
            Else

            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Sub DoExecProc3(ByVal sProcName As String, ByVal intMSecWait As Integer)
        '*********************************************
        Dim strFName As String = """" & sProcName & """"
        ' Quoting the path keeps a path with spaces as one command. Shell runs it minimized with
        ' focus and waits up to intMSecWait ms.
        Shell(strFName, AppWinStyle.MinimizedFocus, True, intMSecWait)

    End Sub

    Public Sub DoExecProc4(ByVal sProcName As String)
        '*********************************************
        Dim info As New ProcessStartInfo
        info.FileName = sProcName
        ' Returns immediately without waiting for the program.
        Dim p As Process = Process.Start(info)

    End Sub

    Public Sub DoExecProc5(ByVal sProcName As String, ByVal sArg As String)
        '*********************************************
        Dim info As New ProcessStartInfo
        info.FileName = sProcName
        ' Wrapping the whole sArg in quotes makes the program receive it as a single argument even
        ' when it contains spaces.
        info.Arguments = """" & sArg & """" '下記を参照して修正  ProcessStartInfo クラス (System.Diagnostics)
        '   引数列には、.Net Framework 2.0 以降では、""(二重引用符 2 つ)で囲んだスペースを含む文字列も含まれます。

        Process.Start(info)

    End Sub

    Public Sub DoExecProc5MULTI(ByVal sProcName As String, ByVal sArg As String)
        '********************************************************************************
        Try
            Dim info As New ProcessStartInfo
            info.FileName = sProcName
            ' Passed unquoted, so spaces split it into several arguments; start failures are
            ' swallowed.
            info.Arguments = sArg '下記を参照して修正  ProcessStartInfo クラス (System.Diagnostics)
            '   引数列には、.Net Framework 2.0 以降では、""(二重引用符 2 つ)で囲んだスペースを含む文字列も含まれます。

            Process.Start(info)
        Catch ex As Exception
        End Try

    End Sub

    Public Function DoExecProc5MULTIRedirect(ByVal sProcName As String, ByVal sArg As String) As String
        '********************************************************************************

        Dim sRet As String = ""
        Try
            Dim info As New ProcessStartInfo
            info.FileName = sProcName
            ' UseShellExecute must be False for RedirectStandardOutput to work, and CreateNoWindow
            ' hides the console.
            info.UseShellExecute = False
            info.CreateNoWindow = True
            info.RedirectStandardOutput = True
            info.Arguments = sArg '下記を参照して修正  ProcessStartInfo クラス (System.Diagnostics)
            '   引数列には、.Net Framework 2.0 以降では、""(二重引用符 2 つ)で囲んだスペースを含む文字列も含まれます。

            Dim oProcess As Process
            oProcess = Process.Start(info)
            ' ReadToEnd blocks until the program closes its output, normally when it exits, so
            ' there is no timeout.
            sRet = oProcess.StandardOutput.ReadToEnd

            ' Only CR followed by CRLF collapses to LF, e.g. "A\r\r\nB" becomes "A\nB"; a plain
            ' CRLF is kept.
            sRet = sRet.Replace(vbCr & vbCrLf, ControlChars.Lf)

        Catch ex As System.Exception
            ' Any failure to start or read yields "", which callers cannot tell apart from empty
            ' output.
            sRet = ""
        End Try

        Return sRet

    End Function
    Public Sub DoExecProc6(ByVal sProcName As String, ByVal sArg As String)
        '*********************************************
        Dim proc As New Process
        proc.StartInfo.FileName = sProcName
        ' Uses the same single-argument quoting as DoExecProc5.
        proc.StartInfo.Arguments = """" & sArg & """"
        proc.Start()

    End Sub

    Public Sub DoStopProcess(ByVal sProcName As String)
        ' GetProcessesByName matches the process name without its .exe extension.
        Dim procs() As Process = Process.GetProcessesByName(sProcName)
        For Each p As Process In procs
            '方法1：Closeメソッドを呼ぶ
            p.CloseMainWindow()
            'CloseMainWindowはプロセスが正常終了するのを待つため、何らかの理由で終了できない場合があります。

            '終了イベントまで指定時間待機
            p.WaitForExit(10000) '10秒
            'プロセスが終了したら
            If p.HasExited Then
            End If
        Next
    End Sub

    Public Sub DoKillProcess(ByVal sProcName As String)
        Dim procs() As Process = Process.GetProcessesByName(sProcName)
        For Each p As Process In procs
            ' Ends each instance at once, without letting it close normally.
            p.Kill()
        Next
    End Sub


End Module

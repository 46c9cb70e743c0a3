' Appends timestamped lines to per-ID log files in the application directory and rotates each log
' by size across a fixed number of numbered generation files. Settings are read from an INI file
' through the Win32 profile functions, and the current generation is written back to it.
' KSPLoggingInit must run first: it clears the AdmLogs table and then fills slots 1 to LogFiles
' from the INI, and until then every FileName is empty, so KSPWrite_Logging writes nothing. After
' each append, KSPLogManagement checks the file size, advances NowGeneration, saves it and empties
' the next generation's file. A second module can write a default INI describing five logs.
Imports System.Runtime.InteropServices

Module Logging

    ''' <summary>
    ''' One entry per configured log. Filesize is the rotation threshold in bytes, FileGeneration is
    ''' how many numbered files rotate, and NowGeneration is the 1-based file currently appended to.
    ''' </summary>
    Private Structure T_AdmLogs
        Dim IDName As String
        Dim FileName As String
        Dim Filesize As Integer
        Dim FileGeneration As Integer
        Dim NowGeneration As Integer
    End Structure

    ''' <summary>
    ''' KSPWrite_Logging drops any message whose level is above G_MyLOGLEVELLimit; with 5, a level-6
    ''' message is discarded. The other two levels are not read in this module.
    ''' </summary>
    Public G_MyLOGLEVELLimit As Integer = 5
    Public G_MyLOGLevelNow As Integer = 5
    Public G_MyLOGLevelAlways As Integer = 0

    '固定パラメータ
    Public Const GC_LogFiles_MAX As Integer = 40
    Private Const LoggingIniName_def As String = "Logging.ini"

    'Logging.INIのログID一覧記録用
    Private Loc_LoggingININame As String = ""
    Private Const C_MasterLogID As Integer = 1
    Private Const C_FatalLogID As Integer = 2
    '記録を管理しないファイルカウンタ
    Private Loc_LogCounter As Integer = 1
    ''' <summary>
    ''' The bound is inclusive, so there are 41 slots (0 to 40). The slot index equals N in the INI
    ''' key LogN, which is why GT_wLog values and C_MasterLogID/C_FatalLogID address slots directly;
    ''' slot 0 is never filled from the INI.
    ''' </summary>
    Private AdmLogs(GC_LogFiles_MAX) As T_AdmLogs
    Public Enum GT_wLog As Integer
        Mainlog = 1
        ErrLog = 2
        ComLog = 3
        EventLog = 4
        DebugLog = 5
    End Enum

    Private Structure T_SystemTime
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure
    Private SystemTime As T_SystemTime
    ''' <summary>
    ''' Only the wMilliseconds field of this UTC time is used, by KSPGet_SystemTimeForLOG.
    ''' </summary>
    Private Declare Sub GetSystemTime Lib "kernel32" (ByRef lpSystemTime As T_SystemTime)
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As UInteger, ByVal lpFileName As String) As Integer
    Private Declare Auto Function GetPrivateProfileInt Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public Sub KSPLoggingInit()
        KSPLoggingInfoInicial()
        ' Resetting before reading ensures slots the INI does not list stay empty and are skipped
        ' by KSPWrite_Logging.
        KSPReadLoggingIni()
    End Sub
    Public Sub KSPLoggingInit_WithMainName(ByVal strMainName As String)
        Call KSPLoggingInit()
        ' Replaces slot 1's INI file name after reading, while slot 1 keeps its INI size and
        ' generation settings.
        AdmLogs(C_MasterLogID).FileName = strMainName
    End Sub
    Public Sub KSPWrite_Master_Log(ByVal intLogLevel As Integer, ByVal MsgString As String)
        Call KSPWrite_Logging(intLogLevel, C_MasterLogID, MsgString)
    End Sub


    Public Sub KSPWrite_Logging(ByVal intLogLevel As Integer, ByVal Index As Integer, ByVal MsgString As String)

        If intLogLevel > G_MyLOGLEVELLimit Then Exit Sub
        If AdmLogs(Index).FileName = "" Then Exit Sub

        Dim LogFullName As String
        ' For example, FileName MainLog and NowGeneration 3 give "<app dir>\MainLog-3.log".
        LogFullName = My.Application.Info.DirectoryPath & "\" & AdmLogs(Index).FileName & "-" & AdmLogs(Index).NowGeneration & ".log"
        ' A failure in opening or writing jumps to EndSub, so the rotation check is skipped for
        ' that message.
        On Error GoTo EndSub
        Dim FileNumber As Integer
        FileNumber = FreeFile()
        FileOpen(FileNumber, LogFullName, OpenMode.Append)
        Dim MsgStr As String
        ' Today and TimeOfDay follow the current culture; the millisecond part such as "(347)" is
        ' attached to the time with no space.
        MsgStr = Today & " " & TimeOfDay & KSPGet_SystemTimeForLOG() & " " & MsgString
        PrintLine(FileNumber, MsgStr)
        FileClose(FileNumber)

        ' The rotation check runs after the file is closed, so FileLen includes the line just
        ' written.
        KSPLogManagement(Index)
        Exit Sub
EndSub:
        ' 書込みエラーでも開いたファイルは閉じる
        If FileNumber > 0 Then FileClose(FileNumber)
    End Sub

    Public Sub KSPWrite_Err_Log(ByRef strFnctionName As String, ByRef errNumber As Integer, ByRef SockState As Integer, Optional ByRef Index As String = "")

        Dim LogFullName As String
        LogFullName = My.Application.Info.DirectoryPath & "\" & AdmLogs(C_FatalLogID).FileName & "-" & AdmLogs(C_FatalLogID).NowGeneration & ".log"

        On Error GoTo EndSub
        If KSPBAS1.KSPFileIsExist(LogFullName) Then
            Call KSPBAS1.KSPFileCreate(LogFullName)
        End If
        Dim FileNumber As Integer
        FileNumber = FreeFile()
        FileOpen(FileNumber, LogFullName, OpenMode.Append)
        Dim MsgStr As String
        ' Fields are separated by semicolons and Index comes last. When Index is empty the
        ' trailing semicolon is cut off, e.g. "...;ErrNumber=10054;;SockState=3".
        MsgStr = Today & " " & TimeOfDay & " " & KSPGet_SystemTimeForLOG() & ";" & strFnctionName & ";ErrNumber=" & errNumber & ";;SockState=" & SockState & ";" & Index

        If Index <> "" Then
            PrintLine(FileNumber, MsgStr)
        Else
            PrintLine(FileNumber, Left(MsgStr, Len(MsgStr) - 1))
        End If
        FileClose(FileNumber)

        KSPLogManagement(C_FatalLogID)
        Exit Sub
EndSub:
        ' 書込みエラーでも開いたファイルは閉じる
        If FileNumber > 0 Then FileClose(FileNumber)
    End Sub
    Public Sub KSPLoggingInfoInicial()
        Dim Ind As Integer
        For Ind = 0 To GC_LogFiles_MAX
            AdmLogs(Ind).IDName = ""
            AdmLogs(Ind).FileName = ""
            AdmLogs(Ind).Filesize = 0
            AdmLogs(Ind).FileGeneration = 0
            AdmLogs(Ind).NowGeneration = 0
        Next
        ' A name already set is kept; otherwise the default INI name is used.
        If Trim(Loc_LoggingININame) = "" Then Loc_LoggingININame = LoggingIniName_def

    End Sub
    Public Sub KSPReadLoggingIni()
        Dim Ind As Integer
        Dim FileSizeUnitToNum As Integer
        Dim Work As System.Text.StringBuilder = New System.Text.StringBuilder(256)
        Dim MainIniName = My.Application.Info.DirectoryPath + "\" + Loc_LoggingININame
        Dim LogFiles As Integer
        ' LogFiles is the number of LogN entries to read; with a missing key or file it is 0 and
        ' no slot is filled.
        LogFiles = GetPrivateProfileInt("LogFilesInfo", "LogFiles", 0, MainIniName)

        For Ind = 1 To LogFiles
            ' The same 256-character buffer is reused for every read, and each call overwrites its
            ' content.
            GetPrivateProfileString("LogIDName", "Log" & Ind, "", Work, Convert.ToUInt32(Work.Capacity), MainIniName)
            AdmLogs(Ind).IDName = Work.ToString()
            If AdmLogs(Ind).IDName <> "" Then
                GetPrivateProfileString(AdmLogs(Ind).IDName, "FileName", "", Work, Convert.ToUInt32(Work.Capacity), MainIniName)
                AdmLogs(Ind).FileName = Work.ToString()
                GetPrivateProfileString(AdmLogs(Ind).IDName, "LogUnit", "K", Work, Convert.ToUInt32(Work.Capacity), MainIniName)
                FileSizeUnitToNum = KSPUnitToNum(Work.ToString())
                ' For example, LogUnit=M and LogSize=10 give 1048576 × 10 = 10485760 bytes. With
                ' both keys missing the defaults give 1024 × 1 = 1024 bytes.
                AdmLogs(Ind).Filesize = FileSizeUnitToNum * GetPrivateProfileInt(AdmLogs(Ind).IDName, "LogSize", 1, MainIniName)
                AdmLogs(Ind).FileGeneration = GetPrivateProfileInt(AdmLogs(Ind).IDName, "LogGeneration", 1, MainIniName)
                AdmLogs(Ind).NowGeneration = GetPrivateProfileInt(AdmLogs(Ind).IDName, "NowGeneration", 1, MainIniName)
                ' A saved generation outside 1 to FileGeneration restarts at 1; e.g.
                ' LogGeneration=5 with NowGeneration=7 becomes 1.
                If AdmLogs(Ind).FileGeneration < AdmLogs(Ind).NowGeneration Or AdmLogs(Ind).NowGeneration < 1 Then
                    AdmLogs(Ind).NowGeneration = 1
                End If
            End If
        Next
    End Sub
    Private Sub KSPLogManagement(ByRef LogID As Integer)


        Dim LogFullName As String
        LogFullName = My.Application.Info.DirectoryPath & "\" & AdmLogs(LogID).FileName & "-" & AdmLogs(LogID).NowGeneration & ".log"
        On Error GoTo EndSub
        ' With FileGeneration 5 and NowGeneration 5, an oversized file moves writing to generation
        ' 6, which wraps to 1.
        If FileLen(LogFullName) > AdmLogs(LogID).Filesize Then
            '世代交代
            AdmLogs(LogID).NowGeneration = AdmLogs(LogID).NowGeneration + 1
            If AdmLogs(LogID).NowGeneration > AdmLogs(LogID).FileGeneration Then
                AdmLogs(LogID).NowGeneration = 1
            End If
            '更新
            KSPWrite_ini_LogGene(Loc_LoggingININame, LogID)
            Dim FileNumber As Integer
            FileNumber = FreeFile()
            'ファイルクリア
            LogFullName = My.Application.Info.DirectoryPath & "\" & AdmLogs(LogID).FileName & "-" & AdmLogs(LogID).NowGeneration & ".log"
            ' Output mode truncates, so the next generation file, which holds the oldest content
            ' after a wrap, starts empty.
            FileOpen(FileNumber, LogFullName, OpenMode.Output)
            FileClose(FileNumber)
        End If
' Any error here, such as FileLen on a missing file, ends the check silently and leaves the
' generation unchanged.
EndSub:
    End Sub
    Private Function KSPWrite_ini_LogGene(ByRef FileName As String, ByRef log_no As Integer) As Integer
        KSPWrite_ini_LogGene = 0
        Dim Location As String
        Location = My.Application.Info.DirectoryPath + "\" + FileName
        On Error GoTo EndFunc
        ' NowGeneration is converted to text implicitly. The result is the Win32 return value, or
        ' 0 when an error jumps to EndFunc.
        KSPWrite_ini_LogGene = WritePrivateProfileString(AdmLogs(log_no).IDName, "NowGeneration", AdmLogs(log_no).NowGeneration, Location)

EndFunc:
        Return KSPWrite_ini_LogGene
    End Function

    ''' <summary>
    ''' Only the exact uppercase letters B, K, M and G are matched; any other string that is not one
    ''' character long counts as K. Any other single character leaves the default 0, which makes
    ''' Filesize 0.
    ''' </summary>
    Private Function KSPUnitToNum(ByRef Unit As String) As Integer
        If Len(Unit) <> 1 Then
            KSPUnitToNum = 1024
        ElseIf Unit = "B" Then
            KSPUnitToNum = 1
        ElseIf Unit = "K" Then
            KSPUnitToNum = 1024
        ElseIf Unit = "M" Then
            KSPUnitToNum = 1024 * 1024
        ElseIf Unit = "G" Then
            KSPUnitToNum = 1024 * 1024 * 1024
        End If
    End Function

#Region "err programing"
    ''' <summary>
    ''' Returns only the millisecond part of the system time in parentheses, e.g. "(347)". It fills
    ''' the shared SystemTime field on every call.
    ''' </summary>
    Public Function KSPGet_SystemTimeForLOG() As String

        GetSystemTime(SystemTime)
        KSPGet_SystemTimeForLOG = "(" & SystemTime.wMilliseconds & ")"


    End Function

#Region "Err Program"
    ''' <summary>
    ''' Returns the current generation path of slot 4, or an empty string when that slot has no file
    ''' name.
    ''' </summary>
    Public Function DoGetEventLogFName() As String

        Dim intLogIDx As Integer

        DoGetEventLogFName = ""
        intLogIDx = Logging.GT_wLog.EventLog
        If AdmLogs(intLogIDx).FileName = "" Then Exit Function

        DoGetEventLogFName = My.Application.Info.DirectoryPath & "\" & AdmLogs(intLogIDx).FileName & "-" & AdmLogs(intLogIDx).NowGeneration & ".log"

    End Function
#End Region

#End Region
End Module

Module KSPMAKELOGGINGINI
    ''' <summary>
    ''' The default INI sets five logs, matching GT_wLog, each rotating at 10 MB across 5 generation
    ''' files.
    ''' </summary>
    Dim Loc_LOGGINGINI As String() = New String() {
        "[LogFilesInfo]",
        "LogFiles=5",
        "",
        "[LogIDName]",
        "Log1=MainLog",
        "Log2=ErrLog",
        "Log3=ComLog",
        "Log4=EventLog",
        "Log5=DebugLog",
        "",
        "[MainLog]",
        "FileName=MainLog",
        "LogUnit=M",
        "LogSize=10",
        "LogGeneration=5",
        "NowGeneration=1",
        "",
        "[ErrLog]",
        "FileName=ErrLog",
        "LogUnit=M",
        "LogSize=10",
        "LogGeneration=5",
        "NowGeneration=1",
        "",
        "[ComLog]",
        "FileName=ComLog",
        "LogUnit=M",
        "LogSize=10",
        "LogGeneration=5",
        "NowGeneration=1",
        "",
        "[EventLog]",
        "FileName=EventLog",
        "LogUnit=M",
        "LogSize=10",
        "LogGeneration=5",
        "NowGeneration=1",
        "",
        "[DebugLog]",
        "FileName=DebugLog",
        "LogUnit=M",
        "LogSize=10",
        "LogGeneration=5",
        "NowGeneration=1"}
    Public Sub KSPDoMakeLoggingIni()

        Dim IniFileName As String
        IniFileName = KSPMyAppDir() & "\LOGGING.INI"
        Dim intRetc As Integer
        ' The file is written only when KSPFileIsExist returns a nonzero value.
        intRetc = KSPFileIsExist(IniFileName)
        If intRetc = 0 Then
            Exit Sub
        End If

        Dim sw1 As System.IO.StreamWriter = Nothing
        Try
            ' False means any existing file is overwritten. Errors are swallowed and report
            ' nothing; a failed write still closes the file.
            sw1 = New System.IO.StreamWriter(IniFileName, False, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim ii As Integer
            ' The loop is 1-based and indexes with ii - 1, so it writes each element in order.
            For ii = 1 To Loc_LOGGINGINI.Length
                sw1.WriteLine(Loc_LOGGINGINI(ii - 1))
            Next

            sw1.Close()
        Catch ex As Exception
            Try
                If sw1 IsNot Nothing Then sw1.Dispose()
            Catch
            End Try
        End Try
    End Sub

End Module

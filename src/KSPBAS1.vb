''' <summary>
''' Shared helpers for file existence and creation, the executable's folder and the working
''' directory, today's yyyyMMdd string, modal and centred forms, start-up arguments, and INI access
''' through the kernel32 profile functions. KSD_Cmd and KSD_CmdCnt keep their empty initial values
''' until KSPGetCommandLine fills them.
''' </summary>
Module KSPBAS1

    Public KSD_CmdCnt As Integer = 0
    ''' <summary>
    ''' 1から KSD_CmdCnt までの起動引数（プログラム自身のパスは含まない）
    ''' </summary>
    Public KSD_Cmd() As String = New String() {""}

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As UInteger, ByVal lpFileName As String) As Integer
    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    '0:ファイルあり -1:なし
    Public Function KSPFileIsExist(ByVal sPath As String) As Integer
        If System.IO.File.Exists(sPath) Then Return 0
        Return -1
    End Function

    '空のファイルを作成
    Public Sub KSPFileCreate(ByVal sPath As String)
        ' The stream from File.Create is closed at once so the file is not left open; an existing
        ' file is emptied.
        System.IO.File.Create(sPath).Close()
    End Sub

    'MILATIX.exe のあるフォルダ
    Public Function KSPMyAppDir() As String
        Return System.IO.Path.GetDirectoryName(GetType(KSPBAS1).Assembly.Location)
    End Function

    Public Function KSPGetCurrentDir() As String
        Return System.IO.Directory.GetCurrentDirectory()
    End Function

    Public Sub KSpSetCurrentDir(ByVal sPath As String)
        System.IO.Directory.SetCurrentDirectory(sPath)
    End Sub

    '本日 yyyyMMdd
    Public Function KSPToday2() As String
        Return Date.Today.ToString("yyyyMMdd")
    End Function

    Public Sub KSPFormModal(ByVal frm As Form)
        frm.ShowDialog()
    End Sub

    '画面の中央に表示
    Public Sub KSPCenterForm(ByVal frm As Form)
        Dim rcScreen As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' Integer division centres the form in the working area: a 1920-wide area and an 800-wide
        ' form give Left 560.
        frm.Left = rcScreen.Left + (rcScreen.Width - frm.Width) \ 2
        frm.Top = rcScreen.Top + (rcScreen.Height - frm.Height) \ 2
    End Sub

    '起動引数を KSD_Cmd(1..KSD_CmdCnt) に取り込む
    Public Sub KSPGetCommandLine()
        Dim sArgs() As String = Environment.GetCommandLineArgs()
        ' Element 0 of GetCommandLineArgs is the program path, so two arguments give KSD_CmdCnt 2,
        ' and after ReDim KSD_Cmd(0) stays Nothing.
        KSD_CmdCnt = sArgs.Length - 1
        ReDim KSD_Cmd(KSD_CmdCnt)
        For intCnt As Integer = 1 To KSD_CmdCnt
            KSD_Cmd(intCnt) = sArgs(intCnt)
        Next
    End Sub

    Public Function KSPDoGetIniString2(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String, ByVal sFile As String) As String
        Dim sbWork As New System.Text.StringBuilder(1024)
        ' The return count is ignored; a missing key yields sDefault, and values longer than the
        ' 1024-character buffer come back truncated.
        GetPrivateProfileString(sSection, sKey, sDefault, sbWork, Convert.ToUInt32(sbWork.Capacity), sFile)
        Return sbWork.ToString()
    End Function

    Public Sub KSPDoSetIniString(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String, ByVal sFile As String)
        WritePrivateProfileString(sSection, sKey, sValue, sFile)
    End Sub

End Module

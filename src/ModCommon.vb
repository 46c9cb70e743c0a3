''' <summary>
''' Program-wide settings and flags read by other modules: the listen port, the PLC address, the
''' window state, the user level, the debug flag and the logging switches.
''' </summary>
Module ModCommon

    Public G_MyPath As String = ""
    Public G_MyIcon As Icon

    'LISTENポート（送信先ポート、UDP受信ポートも兼ねる）
    Public G_CLient1PortNo As Integer = 5000
    'PLCのIPアドレス（SIMULATION.INI）
    Public G_PLC_IPADR As String = ""

    '0:最小化 1:通常 他:最大化
    Public G_WinMaximizeFlag As Integer = 1

    Public Const GC_SUPER_USER As Integer = 1
    Public G_SuperUser As Integer = 0
    Public G_Debug As Integer = 0

    '通信内容をファイル／画面に出す
    Public G_FileCom As Integer = 1
    Public G_DispCom As Integer = 1
    Public G_MaxLine_Listbox As Integer = 1000

End Module

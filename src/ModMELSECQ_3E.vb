Option Strict Off
Option Explicit On

''' <summary>
''' MCプロトコル 3Eフレーム（バイナリ）
''' サブヘッダ(2) ネットワーク(1) PC(1) 要求先ユニットI/O(2) 局番(1) 要求データ長(2) 監視タイマ(2)
''' コマンド(2) サブコマンド(2) 先頭デバイス(3) デバイスコード(1) 点数(2) [書込データ]
''' </summary>
Module ModMELSECQ_3E

    Private Const C_3E_MINLEN As Integer = 9

    '0:要求 1:応答 -1:未完 -99:3Eでない
    Public Function DoCheckIf3E(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As Integer
        Dim intRet As Integer

        ' Nine bytes reach the end of the request data length field at offsets 7 and 8, and that
        ' field counts the bytes that follow.
        If intLen < C_3E_MINLEN Then Return -1

        If bytReceiveBuffer(0) = &H50 And bytReceiveBuffer(1) = 0 Then
            intRet = 0
        ElseIf bytReceiveBuffer(0) = &HD0 And bytReceiveBuffer(1) = 0 Then
            intRet = 1
        Else
            Return -99
        End If

        ' A length field of 12 means the frame is complete at 21 bytes.
        If intLen < C_3E_MINLEN + DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 7) Then Return -1
        Return intRet
    End Function

    '応答（ヘックス文字列）、返さない場合 ""
    Public Function DoAnalyze3E(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As String
        Dim intCmd As Integer
        Dim intSubCmd As Integer
        Dim sRoute As String

        ' Command and subcommand follow the 2-byte monitor timer, at offsets 11 and 13.
        intCmd = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 11)
        intSubCmd = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 13)
        'ネットワーク番号～局番は要求のまま返す
        sRoute = DoRetHex_ByByte(New Byte() {bytReceiveBuffer(2), bytReceiveBuffer(3), bytReceiveBuffer(4), bytReceiveBuffer(5), bytReceiveBuffer(6)}, 5)

        ' Command 0x401 with subcommand 0 answers with the requested words after the echoed route.
        If intCmd = &H401 And intSubCmd = 0 Then
            Return "D000" & sRoute & DoGetPLC3EMemory(bytReceiveBuffer, intLen)
        End If
        If intCmd = &H1401 And intSubCmd = 0 Then
            DoSetPLC3EMemory(bytReceiveBuffer, intLen)
            ' The write is stored before the FrmMain call, and the reply carries no data.
            FrmMain.DoSetFromGlobalVarToForm_WRITREG()
            Return "D000" & sRoute & "0200" & "0000"
        End If
        ' Other commands return an empty string, meaning no reply is sent.
        Return ""
    End Function

End Module

Option Strict Off
Option Explicit On

''' <summary>
''' MCプロトコル 1Eフレーム（バイナリ）
''' サブヘッダ(1) PC番号(1) 監視タイマ(2) 先頭デバイス(4) デバイスコード(2) 点数(1) 00(1) [書込データ]
''' </summary>
Module ModMELSECQ_1E

    Private Const C_1E_HEADLEN As Integer = 12

    '0:ワード読出し 1:ワード書込み -1:未完 -99:1Eでない
    Public Function DoCheckIf1E(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As Integer
        Dim intNum As Integer

        ' A read frame is complete once the 12-byte header is present; a write frame also needs
        ' two data bytes per point.
        Select Case bytReceiveBuffer(0)
            Case &H1
                If intLen < C_1E_HEADLEN Then Return -1
                Return 0
            Case &H3
                If intLen < C_1E_HEADLEN Then Return -1
                intNum = bytReceiveBuffer(10)
                ' The point count sits at offset 10, and 0 means 256; a count of 3 needs 12 + 6 =
                ' 18 bytes.
                If intNum = 0 Then intNum = 256
                If intLen < C_1E_HEADLEN + 2 * intNum Then Return -1
                Return 1
        End Select
        Return -99
    End Function

    Public Function DoAnalyze1E(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As String
        ' Expects a frame that DoCheckIf1E reported as complete; unknown subheaders give an empty
        ' string.
        Select Case bytReceiveBuffer(0)
            Case &H1
                Return "8100" & DoGetPLC1EMemory(bytReceiveBuffer, intLen)
            Case &H3
                DoSetPLC1EMemory(bytReceiveBuffer, intLen)
                Return "8300"
        End Select
        Return ""
    End Function

    'ワード読出しコマンド（ヘックス文字列）
    Public Function DoMELSECQ_1E_RetReadDCmd(ByVal sDeviceWord As String, ByVal intAdr As Integer, ByVal intNum As Integer) As String
        ' Builds hex text in the header's field order: fixed leading fields, start address, device
        ' code, point count, and a closing 00.
        Return "01FF0A00" & DoRetBINMODEPLCAdr_ByInt(intAdr) & "00" & _
               DoRetHex4LittleEndian(DoConvertDeviceWord2DeviceCodeMELSEC(sDeviceWord)) & _
               DoRetHex2(intNum) & "00"
    End Function

End Module

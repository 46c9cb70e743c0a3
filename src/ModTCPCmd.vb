' Reads PLC replies and builds test request strings. Binary replies are checked by
' DoAnalyzeCheckAllReceived through DoAnalyzeHeader. Word values are then taken from the shared
' G_bytPLCdata buffer by DoPLCGetDataSub. Hex-text replies are split one response at a time by
' DoAnalyzePLCResponseAll, which asks DoCheckPLCResponse where the length word sits and leaves any
' surplus in the caller's string. Every request builder but one prepends DoRetHEAD() to a hex
' string, and DoRetPLCComand_ByNo picks a builder by number.
Option Strict On
Option Explicit On

Module ModTCPCmd


    Public Const C_PLCdataMax As Integer = 2048   'PLCデータ数の最大

    Public G_TEST_PLCBADR_START As Integer = 100  '-1までは押しボタン
    Public G_TEST_PLCBLEN As Integer = 8

    ''' <summary>
    ''' Upper bound C_PLCdataMax + 1 gives 2050 bytes, indices 0 to 2049.
    ''' </summary>
    Public G_bytPLCdata(C_PLCdataMax + 1) As Byte   '固定長をセットしたデータ用の配列
    Public G_bytPLCdataLen As Integer = 0     '上の実際値

    Private intBuf(6) As Integer

    'データは16BitよりなるC_PLCdataMax個別に サブルーチンでデータ保持(2バイトバイナリーモードから3Eでは4バイトUnicodemode 4Eでは4バイトバイナリーモード)
    '０ビットから　(１ビット引く)
    Function DoPLCGetDataSub(ByVal intPLCAdr As Integer) As Integer
        ' Returns the word at the offset derived from intPLCAdr, or 0 when that offset is out of
        ' range, so a stored zero and a bad address look alike. The value is whatever G_bytPLCdata
        ' holds at call time.
        Dim intTemp As Integer
        Dim intRet As Integer
        Dim intPLCADRMIN As Integer = 0


        ' Turns an address into a byte offset in G_bytPLCdata: address \ 8 plus the 11 leading
        ' reply bytes. Address 100 gives 12 + 11 = 23, so the value is read from offset 23.
        intTemp = intPLCAdr - intPLCADRMIN 'この前にPLCADRの上4ケタ（100のような場所は）保持している。

        ' Eight consecutive addresses share one offset: 0 to 7 give 0, and 8 to 15 give 1. Because
        ' \ truncates toward zero, -1 to -7 also give 0, so only -8 or below is refused next.
        intTemp = intTemp \ 8 '０ビットから　(１ビット引く)


        If intTemp < 0 Then
            Return 0
        End If
        intTemp = intTemp + GC_3E_HeaderLength    'ヘッダーセット番

        ' Offsets above 2047 return 0, so the read starts inside the 2050-byte array.
        If intTemp > C_PLCdataMax - 1 Then
            Return 0
        End If

        intRet = DoRet2ByteBinData_LittleEndian(G_bytPLCdata, intTemp)

        Return intRet

    End Function

    '1つのまとまったデータを受信しているかを解析し、データの量を、返す      
    '解析の前に短すぎるデータはきられている、ここではデータ全体長％2で判断してはいけない。１６ビット値がある・
    Function DoAnalyzeCheckAllReceived(ByRef bytReceiveBuffer() As Byte, intLen As Integer) As Integer
        ' Returns the announced data length minus 2, or a negative code. It gives -3 when fewer
        ' than GC_3E_HeaderLength bytes arrived, -101 when the first two bytes are not D0 00, and
        ' -2 while the frame is incomplete. A header value of 0 or 1 also yields -2 or -1.
        Dim intDataALLLen As Integer    'PLCが返したデータ全体の長さ

        intDataALLLen = DoAnalyzeHeader(bytReceiveBuffer, intLen) - 2 '終了記号２ｂ追加

        If intDataALLLen < 0 Then
            Return intDataALLLen
        End If

        '全体長は先頭の２バイト＋ヘッダー9byte+データ
        If intLen < GC_3E_HeaderLength + intDataALLLen Then
            ' Example: a header value of 14 gives length 12, so -2 is returned until
            ' GC_3E_HeaderLength + 12 bytes are present.
            Return -2
        End If

        ' Extra bytes beyond the frame do not change the result.
        Return intDataALLLen

    End Function

    'PLCがASPの時は3Eと仮定して３E,4Eの両方を解析　イーサーフレームもどきは勘弁。
    'データの4バイト目に、返事を返した機器の番号が入ってくる。それを読み取る
    Function DoAnalyzeHeader(ByRef bytReceiveBuffer() As Byte, intLen As Integer) As Integer

        ' Returns -1 when fewer than GC_3E_HeaderLength bytes are given and -99 unless byte 0 is
        ' &HD0 and byte 1 is 0. Otherwise it returns the 16-bit value at offset 7.
        Dim intRet As Integer = -1   '-1応答コードまでしか受信していない

        If intLen < GC_3E_HeaderLength Then  '応答コードまでしか届いていない
            Return -1
        End If

        ' Only intLen is checked, so the array itself must hold at least intLen elements before
        ' indexes 0, 1 and from 7 on are read.
        If bytReceiveBuffer(0) <> &HD0 Or bytReceiveBuffer(1) <> 0 Then
            Return -99
        End If

        intRet = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 7)

        Return intRet

    End Function

    '実際に送信する前に余分なデータをカット。全体長と現在の長さがあっていない場合を探して正確にカット
    Function DoAnalyzePLCResponseAll(ByRef sPLCData As String) As String
        ' Cuts the first complete response off the front of the hex text, returns it and leaves
        ' the rest in sPLCData. It returns an empty string whenever no complete response is there.
        Dim sTemp As String = ""
        Dim intTop As Integer = 0 '第一の応答の開始位置
        Dim intTopLen As Integer = 0  '第一の応答の全体長
        Dim intTopDataLen As Integer = 0  '第一の応答の全体長
        Dim intAllLen As Integer = 0        '第一の応答の全体長

        intTopDataLen = DoCheckPLCResponse(sPLCData)
        If intTopDataLen < 1 Then
            ' Text under 24 characters or with an unknown prefix empties the whole buffer, so it
            ' is dropped rather than kept for a later call.
            sPLCData = ""
            Return ""
        End If

        'リクエストデータ読み込み位置
        intTop = DoRetBINMODEPLCVAL_1WORDSUB(sPLCData, intTopDataLen + 4) '終了データ２バイト＋サブ応答コード２バイト
        intTopLen = DoRetBINMODEPLCVAL_1WORDSUB(sPLCData, intTopDataLen) '終了データ２バイト＋サブ応答コード２バイト

        ' The 4 counts the length word itself, and its value is doubled because each byte takes
        ' two hex characters. Example: prefix D000 and a length word of 12 give 14 + 4 + 24 = 42
        ' characters.
        intAllLen = intTopDataLen + 4 + (intTopLen * 2)
        ' An incomplete reply stays in sPLCData, so the rest can be added for the next call.
        If intAllLen > sPLCData.Length Then
            Return ""
        End If

        sTemp = sPLCData.Substring(0, intAllLen)
        If intAllLen < sPLCData.Length Then   'intALLLenがsPLCData.Length以上になることは無いが･･･
            sPLCData = sPLCData.Substring(intAllLen, sPLCData.Length - intAllLen)
        Else
            sPLCData = ""
        End If

        Return sTemp

    End Function

    'レスポンスデータかどうか各ポイントを確認する
    'この先頭１６ビットはデータ長
    Private Function DoCheckPLCResponse(ByVal sPLCData As String) As Integer
        ' Returns the character position of the length word: 14 for a D000 prefix, 22 for D400,
        ' else -1. Nothing after the first four characters is checked.
        Dim intRet As Integer = -1

        ' Rejecting short text first means Substring(0, 4) below always has four characters to
        ' take.
        If sPLCData.Length < 24 Then 'ＶＡＳＰのレスポンスは１１バイトであるときがある
            Return intRet
        End If
        If sPLCData.Substring(0, 4) = "D000" Then 'D0001600 4122 D000 0C00 2C70 0700 FD9000103827 0000 D0663DFF10300010FF802C07F000      '0300=27*2-2+8
            intRet = 14
        ElseIf sPLCData.Substring(0, 4) = "D400" Then 'D4001600 2B98 D400 0000 1C00 0D00 3BE40011180000000F52070009808958481F000000000000
            intRet = 22 '3Eでは22バイトあった　(データ長はサブヘッダから)
        Else
            Return intRet
        End If

        Return intRet
    End Function

    '---------------------ここから下主にテストコマンド

    Public Function DoRetPLCComand_ByNo(intNo As Integer) As String

        ' Unlisted numbers, such as 2 to 10, return an empty string. Case 1 joins two requests
        ' with vbCrLf, and cases 21 to 25 each read four devices.
        Dim sTemp As String = ""

        Select Case intNo
            Case 1
                sTemp = DoRetPLCComand_TEST_ReadD0() & vbCrLf & DoRetPLCComand_TEST_ReadD500()
            Case 11
                sTemp = DoRetPLCComand_TEST_ReadCN0()
            Case 12
                sTemp = DoRetPLCComand_TEST_ReadD0()
            Case 13
                sTemp = DoRetPLCComand_TEST_ReadD500()
            Case 14
                sTemp = DoRetPLCComand_TEST_ReadD994()
            Case 15
                sTemp = DoRetPLCComand_TEST_ReadW0()
            Case 21
                sTemp = DoRetPLCComand_TEST_ReadDevice("D", 1000, 4)
            Case 22
                sTemp = DoRetPLCComand_TEST_ReadDevice("X", 0, 4)
            Case 23
                sTemp = DoRetPLCComand_TEST_ReadDevice("Y", 0, 4)
            Case 24
                sTemp = DoRetPLCComand_TEST_ReadDevice("B", 0, 4)
            Case 25
                sTemp = DoRetPLCComand_TEST_ReadDevice("M", 0, 4)

        End Select


        Return sTemp
    End Function


    Public Function DoRetPLCComand_SAMPLETEST() As String

        Dim sTemp As String = ""

        ' Not reachable through DoRetPLCComand_ByNo; returns one fixed request after DoRetHEAD().
        sTemp = DoRetHEAD() & "00FFFF03000C001000010400002C0100A80300"    '仕組上、ヘッダーをいれる 

        Return sTemp
    End Function

    '汎用（未使用)
    Function DoRetPLCComand_TEST_WriteM10X_CommonSub(intBitOnOff As Integer) As String
        Dim sTemp As String = ""
        ' Gives the same text as WriteM100 to M103 and WriteM100Zero, but the two characters
        ' before the final 00 come from DoRetHex2(intBitOnOff) instead of a fixed value.
        sTemp = DoRetHEAD() & "00FFFF03000E00" & "10" & "0001" & "14000064000090" & "0100" & DoRetHex2(intBitOnOff) & "00"
        Return sTemp
    End Function
    'リレー操作がうまくいかない
    Public Function DoRetPLCComand_TEST_WriteM100() As String
        Dim sTemp As String = ""
        ' WriteM100 to M103 differ only in the two characters before the final 00: 01, 02, 04 and
        ' 08, each double the last. WriteM100Zero has 00 there.
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006400009001000100"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_WriteM101() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006400009001000200"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_WriteM102() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006400009001000400"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_WriteM103() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006400009001000800"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_WriteM100Zero() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006400009001000000"
        Return sTemp
    End Function

    ''汎用（未使用)
    Function DoRetPLCComand_TEST_WriteM11X_CommonSub(intBitOnOff As Integer) As String
        Dim sTemp As String = ""
        ' Same pattern with 6E in place of 64. The fixed WriteM110 to M114 put 01, 02, 04, 08 and
        ' 10 where DoRetHex2(intBitOnOff) goes, and WriteM110Zero puts 00.
        sTemp = DoRetHEAD() & "00FFFF03000E00" & "10" & "0001" & "1400006E0000" & "90" & "0100" & DoRetHex2(intBitOnOff) & "00"
        Return sTemp
    End Function
    'リレー操作がうまくいかない
    Public Function DoRetPLCComand_TEST_WriteM110() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006E00009001000100"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_WriteM111() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006E00009001000200"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_WriteM112() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006E00009001000400"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_WriteM113() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006E00009001000800"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_WriteM114() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006E00009001001000"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_WriteM110Zero() As String
        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E001000011400006E00009001000000"
        Return sTemp
    End Function

    ''CN0読み取り長すぎるので値が返ってくる・・・テスト用
    Public Function DoRetPLCComand_TEST_ReadCN0() As String
        Dim sTemp As String = ""
        ' Identical to ReadD0 except for C5 in place of A8.
        sTemp = DoRetHEAD() & "00FFFF03000C00100001040000000000C50500"
        Return sTemp
    End Function
    '通信テスト用目立つ答えのD0読み取り
    Public Function DoRetPLCComand_TEST_ReadD0() As String

        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000C00100001040000000000A80500"
        Return sTemp
    End Function
    '中間点のD500読み取り
    Public Function DoRetPLCComand_TEST_ReadD500() As String

        Dim sTemp As String = ""
        ' Differs from ReadD0 only in F401 where ReadD0 has 0000.
        sTemp = DoRetHEAD() & "00FFFF03000C00100001040000F40100A80500"
        Return sTemp

    End Function
    'もうすぐ塞がる場所のＤ994読み取り
    Public Function DoRetPLCComand_TEST_ReadD994() As String
        Dim sTemp As String = ""
        ' The four characters after 00FFFF03000C00 are 0400 here but 1000 in the other fixed read
        ' requests.
        sTemp = DoRetHEAD() & "00FFFF03000C00040001040000E20300A80500"
        Return sTemp
    End Function
    '書き込みテスト用のD512に値をセット
    Public Function DoRetPLCComand_TEST_WriteD512() As String

        Dim sTemp As String = ""
        ' After the fixed part come five four-character groups, 000B to 000F, then a closing 00.
        sTemp = DoRetHEAD() & "00FFFF03001600100001140000000200A805" & "000B" & "000C" & "000D" & "000E" & "000F" & "00"
        Return sTemp
    End Function
    Public Function DoRetPLCComand_TEST_ReadW0() As String
        Dim sTemp As String = ""

        ' Same text as ReadD0 apart from B4 in place of A8.
        sTemp = DoRetHEAD() & "00FFFF03000C001000010400000000" & "00B40500"
        Return sTemp
    End Function

    'M80つまりＭ200からのＨビット読み取り
    Public Function DoRetPLCComand_TEST_ReadM200H() As String

        Dim sTemp As String = ""
        ' Same text as ReadD0 apart from 90 in place of A8; DoRetPLCComand_ByNo does not offer it.
        sTemp = DoRetHEAD() & "00FFFF03000C0010000104000000000090" & "0500"
        Return sTemp
    End Function

    'M240からの上位８ビットからの書き込み（ON)テスト用
    Public Function DoRetPLCComand_TEST_WriteM200H() As String

        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000E0010000114000000020090" & "01000100"
        Return sTemp

    End Function
    Public Function DoRetPLCComand_TEST_WriteM201H() As String

        Dim sTemp As String = ""
        ' Differs from WriteM200H only in 01 instead of 00 just before 020090.
        sTemp = DoRetHEAD() & "00FFFF03000E0010000114000001020090" & "01000100"
        Return sTemp

    End Function
    'sKIGOUデバイス(X,Y,D等)の　intAdr番地から　intReadLen個の　デバイスを読む
    Function DoRetPLCComand_TEST_ReadDevice(sKIGOU As String, intAdr As Integer, intReadLen As Integer) As String

        Dim sTemp As String = ""
        ' The address passes through DoRetHex4 and then DoRetBINMODEPLCDATA_1WORD, while the count
        ' is formatted once by DoRetHex4LittleEndian.
        Dim sPLCADR As String = DoRetHex4(intAdr)
        Dim sLEN As String = DoRetHex4LittleEndian(intReadLen)
        Dim sDVC As String = DoRetPLCDeviceCode_BinHex(sKIGOU)

        ' After 00FFFF03000C00 this uses 0100, where the fixed read builders use 1000 or 0400.
        sTemp = DoRetHEAD() & "00FFFF03000C00010001040000" & DoRetBINMODEPLCDATA_1WORD(sPLCADR) & "00" & sDVC & sLEN

        Return sTemp
    End Function
    '1Eリクエストに相当する4Eを取得（ないのだが・・）
    Function DoRetPLCComand_TEST_ReadD0_4E() As String

        Dim sTemp As String = ""
        sTemp = DoRetHEAD() & "00FFFF03000C00100001040000000000A80500"
        sTemp = "54003412000000FFFF03000C00100001040000000000A80500" 'え、先頭が違う　プログラマーズマニュアル42p
        sTemp = DoRetHEAD() & "00FFFF03000C00100001040000000000A80500"
        ' Only this last assignment is returned, so the result is fixed text without the
        ' DoRetHEAD() prefix that every other builder adds.
        sTemp = "54000100000000FFFF03000C00010001040000000000A80500" '違う・・

        Return sTemp
    End Function

End Module

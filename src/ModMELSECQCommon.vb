' Holds the MELSEC MC protocol lookup tables and the byte and hex helpers used to build request
' frames and to answer incoming requests from PLC memory images. DoInitMelsecProtocol must run
' first: it clears the shared data buffer, fills the device-mark table through InitMelsecCmd and
' parses the three comma lists into the device-type table. Until then the lookups return only
' defaults, zero or empty strings. G_PROTOCOLSelect picks the 1E, 3E or 4E path in the dispatchers
' and also the G_DispDeviceDef entry whose read and write windows back the served words. Incoming
' binary requests are decoded with the little-endian readers, and replies are built as hex text,
' two characters per byte, low byte first.
Option Strict Off
Option Explicit On

Module ModMELSECQCommon
    ''' <summary>
    ''' The three LOCDEF lists are parallel: the nth comma field of each describes the same device
    ''' type, so an entry added to one must be added to the others at the same position.
    ''' </summary>
    Dim LOCDEF_MELSECDevSHU As String = "X,Y,M,F,B,TN,TS,TC,CN,CS,CC,D,W,R"
    Dim LOCDEF_MELSECDevName As String = "入力(BIT),出力(BIT),内部リレー(BIT),アナンシエタ(BIT),リンクリレー(BIT),タイマー現在値(WORD),タイマー接点(BIT),タイマーコイル(BIT),カウンタ現在値(WORD),カウンタ接点(BIT),カウンタコイル(BIT),データレジスタ(WORD),リンクレジスタ(WORD),ファイルレジスタ(WORD)"
    ''' <summary>
    ''' Codes are written as &amp;H literals so that Val in DoInitMelsecProtocol reads them as
    ''' hexadecimal; each matches the code shown for the same letter in the table above
    ''' DoInitMelsecProtocol.
    ''' </summary>
    Dim LOCDEF_MELSECDevCode As String = "&H5820,&H5920,&H4D20,&H4620,&H4220,&H544E,&H5453,&H5443,&H434E,&H4353,&H4343,&H4420,&H5720,&H5220"
    '----------------------------------------------
    Public G_4ESeqCnt As Integer
    Public Const GC_3E_HeaderLength As Integer = 11

    ''' <summary>
    ''' The G_Device arrays span indexes 0 to 30; InitMelsecCmd fills them from index 1, so index 0
    ''' is never used.
    ''' </summary>
    Public Const GC_DeviceMaxCnt As Integer = 30
    Public G_DeviceMark(GC_DeviceMaxCnt) As String
    Public G_DeviceCodeASCII(GC_DeviceMaxCnt) As String
    Public G_DeviceCodeBinHex(GC_DeviceMaxCnt) As String
    ''' <summary>
    ''' Last filled index of the G_Device arrays; the lookups scan 1 to this value, so they find
    ''' nothing until InitMelsecCmd sets it to 20.
    ''' </summary>
    Public G_DeviceCnt As Integer = 0

    '----------------------------------------------
    '★デバイス種別の定義
    '----------------------------------------------
    Public GC_MelsecDevSHUBETUMax As Integer = 30
    ''' <summary>
    ''' Device-type table parsed from the LOCDEF lists, indexed from 1; DoCheckDeviceWordMELSEC and
    ''' DoConvertDeviceCode2DeviceWordMELSEC search it in opposite directions.
    ''' </summary>
    Public G_MelsecDevSHUBETU(GC_MelsecDevSHUBETUMax) As String '种类
    Public G_MelsecDevName(GC_MelsecDevSHUBETUMax) As String
    Public G_MelsecDevCode(GC_MelsecDevSHUBETUMax) As Integer
    Public G_MelsecDevSHUBETUCnt As Integer = 0
    ''' <summary>
    ''' Fallbacks for failed lookups in both directions; they name the same device, D, so a code
    ''' that falls back converts back to the same letter.
    ''' </summary>
    Public G_MelsecDevSHUBETUDefault As String = "D"
    Public G_MelsecDevCodeDefault As Integer = &H4420
    '----------------------------------------------

    Dim Loc_sZERO As String = "000000"

    '‥‥‥《デバイス種別》‥‥
    '    X   :Input(BIT)                    &H5820
    '    Y   :Output(BIT)                   &H5920
    '    M   :Internal Relay                &H4D20 
    '    F   :Annunciator(BIT)              &H4620
    '    B   :LINK Relay                    &H4220
    '    TN   :Timer Current(WORD)          &H544E
    '    TS   :Timer Contact(BIT)           &H5453
    '    TC   :Timer Coil(BIT)              &H5443
    '    CN   :Counter Current(WORD)        &H434E
    '    CS   :Counter Contact(BIT)         &H4353
    '    CC  :Counter Coil(BIT)             &H4343
    '    D   :Data Resister(WORD)           &H4420
    '    W   :LINK Register(WORD)           &H5720
    '    R   :File Register(WORD)           &H5220
    Public Sub DoInitMelsecProtocol()

        ' The buffer is cleared and the mark table rebuilt before the type table is parsed, so
        ' calling this again resets all three.
        Call DoMelsecDataClear()

        Call InitMelsecCmd()

        G_MelsecDevSHUBETUCnt = 0
        Dim i As Integer
        ' Each list keeps its own cursor, since the three strings have fields of different
        ' lengths.
        Dim cLocPnt1 As Integer = 1
        Dim cLocPnt2 As Integer = 1
        Dim cLocPnt3 As Integer = 1
        For i = 1 To GC_MelsecDevSHUBETUMax
            G_MelsecDevSHUBETU(i) = KspGetField(cLocPnt1, LOCDEF_MELSECDevSHU)
            G_MelsecDevName(i) = KspGetField(cLocPnt2, LOCDEF_MELSECDevName)
            G_MelsecDevCode(i) = Val(KspGetField(cLocPnt3, LOCDEF_MELSECDevCode))
            ' The loop stops at the first empty letter, so the count covers only the entries read
            ' before it; the empty slot itself is still written.
            If (G_MelsecDevSHUBETU(i) = "") Then
                Exit For
            Else
                G_MelsecDevSHUBETUCnt = G_MelsecDevSHUBETUCnt + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any value other than the 1E, 3E or 4E constant is replaced by 1E.
    ''' </summary>
    Public Sub DoSelectMCProtocol(ByVal intMCProtocolSelect As Integer)
        G_PROTOCOLSelect = intMCProtocolSelect
        ' The stored value later also selects G_DispDeviceDef(G_PROTOCOLSelect + 1) in
        ' DoRetPLC1Word and DoSetPLC1Word.
        Select Case G_PROTOCOLSelect
            Case GC_MCPROTOCOL_1E, GC_MCPROTOCOL_3E, GC_MCPROTOCOL_4E

            Case Else
                G_PROTOCOLSelect = GC_MCPROTOCOL_1E
        End Select
    End Sub

    Public Sub InitMelsecCmd()

        ' Resetting the counter makes the next 4E header carry sequence 1.
        G_4ESeqCnt = 0
        Dim i As Integer
        ' All 30 slots are cleared first, so a rebuilt table leaves no stale entries past its new
        ' end.
        For i = 1 To GC_DeviceMaxCnt
            G_DeviceMark(i) = ""
            G_DeviceCodeASCII(i) = ""
            G_DeviceCodeBinHex(i) = ""
        Next

        Dim num As Integer = 1

        ' Each slot pairs a mark with its ASCII code and its one-byte binary code; the binary code
        ' is kept as uppercase two-digit hex text because DoCnvRcvDevCode2DeviceCode compares it
        ' with Hex of the received byte.
        G_DeviceMark(num) = "SM" ''
        G_DeviceCodeASCII(num) = "SM" ''  SM
        G_DeviceCodeBinHex(num) = "91"
        num = num + 1
        G_DeviceMark(num) = "SD" '' 
        G_DeviceCodeASCII(num) = "SD" '' SD
        G_DeviceCodeBinHex(num) = "A9"
        num = num + 1
        G_DeviceMark(num) = "X" '' 入力
        G_DeviceCodeASCII(num) = "X*"
        G_DeviceCodeBinHex(num) = "9C"     ''Input(BIT),  "X"
        num = num + 1
        G_DeviceMark(num) = "Y" ''出力
        G_DeviceCodeASCII(num) = "Y*"
        G_DeviceCodeBinHex(num) = "9D"  ''Output(BIT),  "Y"
        num = num + 1
        G_DeviceMark(num) = "M" '' 内部リレー
        G_DeviceCodeASCII(num) = "M*"
        G_DeviceCodeBinHex(num) = "90"    ''Internal Relay,   "M"
        num = num + 1
        G_DeviceMark(num) = "L" '': "L*",&H4C,&H2A
        G_DeviceCodeASCII(num) = "L*"
        G_DeviceCodeBinHex(num) = "92"     ''latch Relay,   "L"
        num = num + 1
        G_DeviceMark(num) = "F" ''アナンシエタ
        G_DeviceCodeASCII(num) = "F*"
        G_DeviceCodeBinHex(num) = "93"    ''Annunciator(BIT) ,  "F"
        num = num + 1
        G_DeviceMark(num) = "V" ''エッジRelay
        G_DeviceCodeASCII(num) = "V*"
        G_DeviceCodeBinHex(num) = "94"    ''edge Relay,  "V"
        num = num + 1
        G_DeviceMark(num) = "B" ''リンクリレー
        G_DeviceCodeASCII(num) = "B*"
        G_DeviceCodeBinHex(num) = "A0"    ''LINK Relay,  "B"
        num = num + 1
        G_DeviceMark(num) = "D" ''データレジスタ
        G_DeviceCodeASCII(num) = "D*"
        G_DeviceCodeBinHex(num) = "A8"    ''Data Resister(WORD),  "D"
        num = num + 1
        G_DeviceMark(num) = "W" ''リンクレジスタ
        G_DeviceCodeASCII(num) = "W*"
        G_DeviceCodeBinHex(num) = "B4"    ''LINK Register(WORD),  "W"
        num = num + 1
        G_DeviceMark(num) = "TS" ''タイマー接点
        G_DeviceCodeASCII(num) = "TS"
        G_DeviceCodeBinHex(num) = "C1"    ''Timer CONTACT(BIT),  "TS"
        num = num + 1
        G_DeviceMark(num) = "TC" ''タイマーコイル
        G_DeviceCodeASCII(num) = "TC"
        G_DeviceCodeBinHex(num) = "C0"    ''Timer COIL(BIT),  "TC"
        num = num + 1
        G_DeviceMark(num) = "TN" ''タイマー現在値
        G_DeviceCodeASCII(num) = "TN"
        G_DeviceCodeBinHex(num) = "C2"    ''Timer Current(WORD),   "TN"
        num = num + 1
        ' For the STS, STC and STN slots the mark differs from the ASCII code; every lookup here
        ' matches on the mark, so callers must pass STS rather than SS.
        G_DeviceMark(num) = "STS" ''積算タイマー接点
        G_DeviceCodeASCII(num) = "SS"
        G_DeviceCodeBinHex(num) = "C7"    ''Timer CONTACT(BIT),   "SS"
        num = num + 1
        G_DeviceMark(num) = "STC" ''積算タイマーコイル
        G_DeviceCodeASCII(num) = "SC"
        G_DeviceCodeBinHex(num) = "C6"     ''Timer COIL(BIT),  "SC"
        num = num + 1
        G_DeviceMark(num) = "STN" ''積算タイマー現在値
        G_DeviceCodeASCII(num) = "SN"
        G_DeviceCodeBinHex(num) = "C8"   ''Timer Current(WORD),  "SN"
        num = num + 1
        G_DeviceMark(num) = "CS" ''カウンタ接点
        G_DeviceCodeASCII(num) = "CS"
        G_DeviceCodeBinHex(num) = "C4"  ''Counter CONTACT(BIT),  "CS"
        num = num + 1
        G_DeviceMark(num) = "CC" ''カウンタコイル
        G_DeviceCodeASCII(num) = "CC"
        G_DeviceCodeBinHex(num) = "C3"    ''Counter COIL(BIT),   "CC"
        num = num + 1
        G_DeviceMark(num) = "CN" ''カウンタ現在値
        G_DeviceCodeASCII(num) = "CN"
        G_DeviceCodeBinHex(num) = "C5"    ''Counter Current(WORD),  "CN"
        ' 20 slots are filled, so G_DeviceCnt is 20 and the blank slot 21 ends the table.
        G_DeviceCnt = num
        num = num + 1
        G_DeviceMark(num) = ""
        G_DeviceCodeASCII(num) = ""
        G_DeviceCodeBinHex(num) = ""
    End Sub

    Public Sub DoMelsecDataClear()
        G_bytPLCdataLen = 0
        Dim ii As Integer
        ' Clears every index of G_bytPLCdata, 0 to 2049.
        For ii = 0 To C_PLCdataMax + 1
            G_bytPLCdata(ii) = 0
        Next
    End Sub

    ''' <summary>
    ''' Answers a 3E binary batch word read held in bytReceiveBuffer: the 3-byte start address sits
    ''' at offset 15, the one-byte device code at 18 and the point count at 19, as in the frame laid
    ''' out in DoSetPLC3EMemory. The device byte is mapped to a MELSEC code, and each word comes
    ''' from DoRetPLC1Word.
    ''' </summary>
    Public Function DoGetPLC3EMemory(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As String
        Dim intAdr As Integer
        Dim i As Integer
        Dim intNum As Integer
        Dim rtnVal As String
        Dim iDevCode As Integer
        rtnVal = ""

        intAdr = DoRet3ByteBinData_LittleEndian(bytReceiveBuffer, 15)
        iDevCode = DoCnvRcvDevCode2DeviceCode(bytReceiveBuffer(18))
        intNum = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 19)
        ' A request for more than 1024 points is answered with 1024 words.
        If (intNum > 1024) Then intNum = 1024
        ' The reply starts with the length field, the end code plus two bytes a word, low byte
        ' first (3 words give 8, "0800"), then the end code "0000". Each word follows as four hex
        ' characters.
        rtnVal = rtnVal & DoRetHex4LittleEndian(2 + 2 * intNum)
        rtnVal = rtnVal & "0000"
        For i = 1 To intNum
            ' Words outside the served read window, or for another device, come back as 0000
            ' rather than failing the reply.
            rtnVal = rtnVal & DoRetPLC1Word(iDevCode, intAdr + i - 1)
        Next
        Return rtnVal
    End Function

    ''' <summary>
    ''' Applies a 3E binary batch word write. For the first frame listed in this method, bytes D0 00
    ''' 00 at offset 15 give address 208, A8 at 18 maps to the D code &amp;H4420, 01 00 at 19 gives
    ''' one point, and 01 00 at 21 writes value 1 to D208 if that address lies in the write window.
    ''' </summary>
    Public Sub DoSetPLC3EMemory(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer)
        Dim intAdr As Integer
        Dim intData As Integer
        Dim iDevCode As Integer
        Dim i As Integer
        Dim intNum As Integer
        '''50 00 00 FF FF 03 00 0C 00 10 00 01 14 00 00 D0 00 00 A8 01 00 01 00 
        '''50 00 00 FF FF 03 00 09 00 10 00 01 14 00 00 0A 00 00 A8 03 00 FF 
        '''50 00 00 FF FF 03 00 05 00 10 00 01 14 00 00 A8 01 00 AA 
        '''50 00 00 FF FF 03 00 06 00 10 00 01 14 00 00 A8 01 00 
        ''' (12ヶデバイスのBYTE)=8bytes
        '''   500000FFFF030016001000111400003C0000A80400000209000B00 0A0C0205 
        '''       (3ワード)=6bytes()
        ''' データ書き込み/応答
        '''    デバイス   /  書き込みデータ  /データ格納指定開始アドレス
        '''     先頭     チェック  要求データ(3word)    デバイス　++(1つずつ増やす)
        ''' ヘッダ　　　　 長さ　　　   ︱デバイス︳Ｄ０００︳︳ｘ/ｙ
        ''' 50 00 00 FF FF 03 00 0C 00 10 00 01 14 00 00 D0 00 00 A8 01 00 01 00
        '''     5000 0000 FFFF 0300 0C00 1000 0114 
        '''     (1)スタートデバイスアドレス
        '''     0000 D000 00
        '''     (2)デバイスコード
        '''     A800
        '''     (3)デバイス点数（dd,dd）
        '''     01 00
        intAdr = DoRet3ByteBinData_LittleEndian(bytReceiveBuffer, 15)
        iDevCode = DoCnvRcvDevCode2DeviceCode(bytReceiveBuffer(18))
        intNum = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 19)
        ' The data words follow the point count, from offset 21.
        For i = 1 To intNum
            ' Each point takes two bytes; a word beyond the end of the buffer reads as 0, since
            ' the byte reader catches the index error.
            intData = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 21 + (i - 1) * 2)
            DoSetPLC1Word(iDevCode, intAdr + i - 1, intData)
        Next
    End Sub

    ''' <summary>
    ''' Answers a 1E binary word read: the 3-byte start address is at offset 4, the device code is a
    ''' little-endian word at 8 and the point count at 10. Unlike the 3E reply, the result holds
    ''' only the word data, with no length or end code.
    ''' </summary>
    Public Function DoGetPLC1EMemory(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As String
        Dim intAdr As Integer
        Dim i As Integer
        Dim intNum As Integer
        Dim rtnVal As String
        Dim iDevCode As Integer
        rtnVal = ""

        intAdr = DoRet3ByteBinData_LittleEndian(bytReceiveBuffer, 4)
        ' The 1E device code is used as read, so it must arrive low byte first to equal codes such
        ' as &H4420 for D.
        iDevCode = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 8)
        intNum = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 10)
        ' More than 800 points are answered as 800 words.
        If (intNum > 800) Then intNum = 800

        For i = 1 To intNum
            rtnVal = rtnVal & DoRetPLC1Word(iDevCode, intAdr + i - 1)
        Next
        Return rtnVal
    End Function

    ''' <summary>
    ''' Decodes the same header as DoGetPLC1EMemory, then stores each word through DoSetPLC1Word, so
    ''' words outside the write window are dropped.
    ''' </summary>
    Public Sub DoSetPLC1EMemory(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer)
        Dim intAdr As Integer
        Dim intData As Integer
        Dim i As Integer
        Dim intNum As Integer
        Dim iDevCode As Integer

        intAdr = DoRet3ByteBinData_LittleEndian(bytReceiveBuffer, 4)
        iDevCode = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 8)
        intNum = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 10)
        ' The data words follow the 12-byte header.
        For i = 1 To intNum
            intData = DoRet2ByteBinData_LittleEndian(bytReceiveBuffer, 12 + (i - 1) * 2)
            DoSetPLC1Word(iDevCode, intAdr + i - 1, intData)
        Next
    End Sub

    ''' <summary>
    ''' Serves one word from the read image of the selected protocol's display definition. A device
    ''' other than sDevRD, or an address outside intStartDevNoRD to intStartDevNoRD + GC_PLCMEMR_NUM
    ''' - 1, gives 0000.
    ''' </summary>
    Public Function DoRetPLC1Word(ByVal iDevCode As Integer, ByVal iAddr As Integer) As String
        Dim rtnVal As String
        Dim iMelsecD As Integer
        rtnVal = ""

        With G_DispDeviceDef(G_PROTOCOLSelect + 1)

            ' sDevRD goes through the same letter-to-code mapping as the request, so an unknown
            ' letter on either side becomes the D code and can still match.
            iMelsecD = DoConvertDeviceWord2DeviceCodeMELSEC(.sDevRD)
            If iDevCode = iMelsecD Then
                If iAddr < .intStartDevNoRD Or iAddr >= .intStartDevNoRD + GC_PLCMEMR_NUM Then
                    rtnVal = "0000"
                Else
                    ' intPLCMEMRD_Data is indexed from 1: with start 100, address 103 reads
                    ' element 4, and a value of &H1234 comes back as 3412.
                    rtnVal = DoRetHex4LittleEndian(.intPLCMEMRD_Data(iAddr - .intStartDevNoRD + 1))
                End If
            Else
                rtnVal = "0000"
            End If

        End With
        Return rtnVal
    End Function

    ''' <summary>
    ''' Writes one word into the write image of the selected definition. A device other than sDevWR,
    ''' or an address outside the GC_PLCMEMW_NUM-word window starting at intStartDevNoWR, is ignored
    ''' without error.
    ''' </summary>
    Public Sub DoSetPLC1Word(ByVal iDevCode As Integer, ByVal iAddr As Integer, ByVal iData As Integer)
        Dim iMelsecD As Integer

        With G_DispDeviceDef(G_PROTOCOLSelect + 1)

            iMelsecD = DoConvertDeviceWord2DeviceCodeMELSEC(.sDevWR)
            If iDevCode = iMelsecD Then
                If iAddr < .intStartDevNoWR Or iAddr >= .intStartDevNoWR + GC_PLCMEMW_NUM Then
                    Exit Sub
                End If
                ' The index is 1-based, as in DoRetPLC1Word.
                .intPLCMEMWR_Data(iAddr - .intStartDevNoWR + 1) = iData
            End If

        End With
    End Sub

    ''' <summary>
    ''' 3E and 4E share one request builder, whose header comes from DoRetHEAD and so differs by
    ''' protocol; 1E and any other selection go to the 1E builder.
    ''' </summary>
    Public Function DoMELSECQ_RetReadDCmd(ByVal iDeviceWord As String, ByVal iStartAdr As Integer, ByVal iNumWord As Integer) As String
        Dim rtnVal As String
        rtnVal = ""
        Select Case G_PROTOCOLSelect

            Case GC_MCPROTOCOL_3E
                rtnVal = DoRetPLCComand_ReadDevice(iDeviceWord, iStartAdr, iNumWord)
            Case GC_MCPROTOCOL_4E
                rtnVal = DoRetPLCComand_ReadDevice(iDeviceWord, iStartAdr, iNumWord)
            Case GC_MCPROTOCOL_1E
                rtnVal = DoMELSECQ_1E_RetReadDCmd(iDeviceWord, iStartAdr, iNumWord)
            Case Else
                rtnVal = DoMELSECQ_1E_RetReadDCmd(iDeviceWord, iStartAdr, iNumWord)

        End Select

        Return rtnVal
    End Function
    '''-----------------------------------------------------------------------------------------
    '''フレームのヘッダ部分をヘックス文字列で作成
    '''-----------------------------------------------------------------------------------------
    Public Function DoRetHEAD() As String
        Dim rtnVal As String

        rtnVal = ""
        ' Only 3E and 4E get a header; the KEYENCE case and any other selection return an empty
        ' string.
        Select Case G_PROTOCOLSelect
            Case GC_MCPROTOCOL_3E
                rtnVal = DoRet3EFRAMEHEAD()
            Case GC_MCPROTOCOL_4E
                rtnVal = DoRet4EFRAMEHEAD()
            Case GC_KYPROTOCOL_KEYENCE

        End Select
        Return rtnVal
    End Function

    Public Function DoRet3EFRAMEHEAD() As String
        Return "5000"
    End Function
    ''' <summary>
    ''' 4E 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoRet4EFRAMEHEAD() As String
        Dim rtnVal As String
        ' The counter runs 1 to 9999 and wraps to 0 on the call after 9999, so 0 is sent once per
        ' cycle; a value below 1 also resets to 0.
        G_4ESeqCnt = G_4ESeqCnt + 1
        If (G_4ESeqCnt < 1) Or (G_4ESeqCnt > 9999) Then
            G_4ESeqCnt = 0
        End If
        Dim sSEQ_Data As String

        sSEQ_Data = DoRetHex4(G_4ESeqCnt)

        ' The sequence word is sent low byte first between 5400 and a 0000 word; a sequence of 10
        ' written as 000A becomes 0A00.
        rtnVal = "5400" & DoRetBINMODEPLCDATA_1WORD(sSEQ_Data) & "0000"
        Return rtnVal
    End Function

    Public Function DoConvertDeviceWord2DeviceCode(ByVal sReg As String) As Integer

        ' The three MC protocols share the MELSEC table; any other selection uses the KEYENCE
        ' conversion.
        Select Case G_PROTOCOLSelect

            Case GC_MCPROTOCOL_1E
                Return DoConvertDeviceWord2DeviceCodeMELSEC(sReg)
            Case GC_MCPROTOCOL_3E
                Return DoConvertDeviceWord2DeviceCodeMELSEC(sReg)
            Case GC_MCPROTOCOL_4E
                Return DoConvertDeviceWord2DeviceCodeMELSEC(sReg)
            Case Else
                Return DoConvertDeviceWord2DeviceCodeKEYENCE(sReg)
        End Select
    End Function

    Public Function DoRetPLCDeviceCode_BinHex(ByVal sKIGOU As String) As String
        Dim rtnVal As String
        Dim iCnt As Integer
        rtnVal = ""
        ' Only the blank check trims; the comparison below uses the mark as given, so a padded
        ' mark finds nothing.
        If (sKIGOU.Trim() = "") Then
            Return rtnVal
        End If
        ' This is an exact, case-sensitive match against marks 1 to G_DeviceCnt; an unknown mark
        ' returns an empty string.
        For iCnt = 1 To G_DeviceCnt
            If sKIGOU = G_DeviceMark(iCnt) Then
                rtnVal = G_DeviceCodeBinHex(iCnt)
                Exit For
            End If
        Next
        Return rtnVal
    End Function

    Public Function DoRetPLCDeviceCode_ASCII(ByVal sKIGOU As String) As String
        Dim rtnVal As String
        Dim iCnt As Integer
        rtnVal = ""
        If (sKIGOU.Trim() = "") Then
            Return rtnVal
        End If
        ' This is the same search as DoRetPLCDeviceCode_BinHex, returning the ASCII code instead:
        ' TS gives TS and STS gives SS.
        For iCnt = 1 To G_DeviceCnt
            If sKIGOU = G_DeviceMark(iCnt) Then
                rtnVal = G_DeviceCodeASCII(iCnt)
                Exit For
            End If
        Next
        Return rtnVal
    End Function

    ''====GetMelsecDeviceWordtoDeviceCode========================================================================
    ''機能:　デバイスワード(D等)よりデバイスコードを求める。
    ''----------------------------------------------------------------------------------------------------------
    ''IN:iDevice= デバイスワード :D等
    ''----------------------------------------------------------------------------------------------------------
    ''RET:デバイスワードの場合：デバイスコード(&H4420等)を返す,他の場合　デフォルトのデバイスコード
    ''----------------------------------------------------------------------------------------------------------
    Public Function DoConvertDeviceWord2DeviceCodeMELSEC(ByVal iDeviceWord As String) As Integer
        Dim rtnValue As Integer
        Dim sLocDev As String
        sLocDev = iDeviceWord.Trim()
        ' DoCheckDeviceWordMELSEC returns 0 when the letter is not in the table, and that 0 is
        ' turned into the D code, so unknown letters read as D rather than failing.
        rtnValue = DoCheckDeviceWordMELSEC(sLocDev)
        If (rtnValue = 0) Then
            rtnValue = G_MelsecDevCodeDefault
        End If
        DoConvertDeviceWord2DeviceCodeMELSEC = rtnValue
    End Function

    Public Function DoConvertDeviceCode2DeviceWordMELSEC(ByVal iDeviceCode As Integer) As String
        Dim rtnValue As String
        Dim iCnt As Integer
        ' Unknown codes return the default letter D; the first matching entry wins.
        rtnValue = G_MelsecDevSHUBETUDefault
        For iCnt = 1 To G_MelsecDevSHUBETUCnt
            If iDeviceCode = G_MelsecDevCode(iCnt) Then
                rtnValue = G_MelsecDevSHUBETU(iCnt)
                Return rtnValue
            End If
        Next
        Return rtnValue
    End Function

    '====CnvRcvDevCode2DeviceCode============================
    Public Function DoCnvRcvDevCode2DeviceCode(ByVal bRcvDevCode As Byte) As Integer
        '----------------------------------------------------------------------------------------------------------
        'EX:引数にM(内部リレー)がはいったとき　&H4D20 リターン
        '----------------------------------------------------------------------------------------------------------
        Dim rtnVal As Integer
        ' A received byte is turned into text with Hex, matched to a mark, then mapped through the
        ' MELSEC table: A8 gives D and then &H4420. Marks absent from the MELSEC lists, such as SM
        ' or L, and unmatched bytes all come back as the D code.
        rtnVal = G_MelsecDevCodeDefault
        Dim iHexCode As String
        iHexCode = Hex(bRcvDevCode)
        Dim iI As Integer
        Dim sDevW As String
        ' The loop does not stop on a match, but the binary codes are all distinct, so at most one
        ' slot matches.
        For iI = 1 To G_DeviceCnt
            If (iHexCode = G_DeviceCodeBinHex(iI)) Then
                sDevW = G_DeviceMark(iI)
                rtnVal = DoConvertDeviceWord2DeviceCodeMELSEC(sDevW)
            End If
        Next
        Return rtnVal
    End Function

    Public Function DoCheckDeviceWordMELSEC(ByVal sDev As String) As Integer
        Dim rtnValue As Integer
        Dim iCntI As Integer
        rtnValue = 0
        ' A result of 0 means not found; DoConvertDeviceWord2DeviceCodeMELSEC replaces it with the
        ' default code.
        For iCntI = 1 To G_MelsecDevSHUBETUCnt
            If (sDev = G_MelsecDevSHUBETU(iCntI)) Then
                rtnValue = G_MelsecDevCode(iCntI)
                Return rtnValue
            End If
        Next
        Return rtnValue
    End Function
    ''''2BYTE=ビックエンデイアンのデータを数値に変換
    Public Function DoRet2ByteBinData_BigEndian(ByRef bytBuffer() As Byte, ByVal intPnt As Integer) As Integer
        Dim rtnValue As Integer
        ' Bytes 12 34 give &H1234. An index past either end of the buffer is caught and yields 0,
        ' so a short frame reads as zero instead of raising.
        Try
            rtnValue = bytBuffer(intPnt)
            rtnValue = rtnValue << 8 Or bytBuffer(intPnt + 1)
        Catch ex As Exception
            rtnValue = 0
        End Try
        Return rtnValue
    End Function
    ''''2BYTE=リトルエンデイアンのデータを数値に変換
    Public Function DoRet2ByteBinData_LittleEndian(ByRef bytBuffer() As Byte, ByVal intPnt As Integer) As Integer
        Dim rtnValue As Integer
        Try
            ' Bytes 01 00 give 1, and 00 01 give 256.
            rtnValue = bytBuffer(intPnt + 1)
            rtnValue = rtnValue << 8 Or bytBuffer(intPnt)
        Catch ex As Exception
            rtnValue = 0
        End Try
        Return rtnValue
    End Function
    ''''3BYTE=リトルエンデイアンのデータを数値に変換
    Public Function DoRet3ByteBinData_LittleEndian(ByRef bytBuffer() As Byte, ByVal intPnt As Integer) As Integer
        Dim rtnValue As Integer
        Try
            ' Bytes D0 00 00 give &HD0, which is 208; the top byte ends up sixteen bits up.
            rtnValue = bytBuffer(intPnt + 2)
            rtnValue = rtnValue << 8 Or bytBuffer(intPnt + 1)
            rtnValue = rtnValue << 8 Or bytBuffer(intPnt)
        Catch ex As Exception
            rtnValue = 0
        End Try
        Return rtnValue
    End Function

    Public Function DoRetHex4LittleEndian(ByVal intVal As Integer) As String
        Dim rtnValue As String
        ' X4 pads to four digits; a larger or negative value keeps only its last four, so 70000
        ' (11170) sends 1170 and -1 sends FFFF.
        rtnValue = intVal.ToString("X4")
        If (rtnValue.Length > 4) Then
            rtnValue = rtnValue.Substring(rtnValue.Length - 4, 4)
        End If
        ' The two byte pairs swap, so &H1234 becomes 3412.
        Return rtnValue.Substring(2, 2) & rtnValue.Substring(0, 2)
    End Function
    Public Function DoRetHex4BigEndian(ByVal intVal As Integer) As String
        Dim rtnValue As String
        rtnValue = intVal.ToString("X4")
        If (rtnValue.Length > 4) Then
            rtnValue = rtnValue.Substring(rtnValue.Length - 4, 4)
        End If
        ' This uses the same truncation without the swap: &H1234 gives 1234.
        Return rtnValue
    End Function
    '入力：１６進数文字列（３バイト　013102)
    '出力：１６進数文字列（３バイト＝リトルエンデイアン文字列　02 31 01)
    Public Function DoRetBINMODEPLCAdr(ByVal sADRHex As String) As String
        ' Short input is left-padded with zeros to six digits: D0 becomes 0000D0.
        If sADRHex.Length < 6 Then
            sADRHex = Loc_sZERO.Substring(0, 6 - sADRHex.Length) & sADRHex
        End If
        ' Longer input keeps its first six characters, unlike the Hex4 helpers, which keep the
        ' last digits.
        If sADRHex.Length > 6 Then
            sADRHex = sADRHex.Substring(0, 6)
        End If
        ' The three byte pairs come out in reverse order: 0000D0 gives D00000.
        Return sADRHex.Substring(4, 2) & sADRHex.Substring(2, 2) & sADRHex.Substring(0, 2)
    End Function
    Public Function DoRetBINMODEPLCAdr_ByInt(ByVal intAdr As Integer) As String
        Dim sht As String
        ' The hex text is unpadded, so 208 becomes D0 and then D00000.
        sht = intAdr.ToString("X")
        Return DoRetBINMODEPLCAdr(sht)
    End Function
    ''''２バイト（PLCデータ４バイト=BIGENDIAN　下位上位を反対にする
    '入力）"4321"
    '出力）"2143"
    Public Function DoRetBINMODEPLCDATA_1WORD(ByVal sHex1WORD As String) As String
        ' Pads to four digits and keeps the first four of longer input: A becomes 000A.
        If sHex1WORD.Length < 4 Then
            sHex1WORD = Loc_sZERO.Substring(0, 4 - sHex1WORD.Length) & sHex1WORD
        End If
        If sHex1WORD.Length > 4 Then
            sHex1WORD = sHex1WORD.Substring(0, 4)
        End If
        ' Swaps the pairs, so 000A becomes 0A00.
        Return sHex1WORD.Substring(2, 2) & sHex1WORD.Substring(0, 2)
    End Function
    Public Function DoRetBINMODEPLCDATA_1WORD_ByInt(ByVal intVAL As Integer) As String
        Dim sht As String
        sht = intVAL.ToString("X")
        Return DoRetBINMODEPLCDATA_1WORD(sht)
    End Function
    Public Function DoRetBINMODEPLCVAL_1WORD(ByVal sPLCHex As String) As Integer
        sPLCHex = sPLCHex.Trim
        Dim rtnVal As Integer
        ' Only an exact four-character string is parsed; anything else gives 0.
        If sPLCHex.Length <> 4 Then Return 0
        ' The pairs are swapped back before parsing: 3412 gives &H1234, which is 4660.
        rtnVal = DoRetHexVal(sPLCHex.Substring(2, 2) & sPLCHex.Substring(0, 2))
        Return rtnVal
    End Function
    Public Function DoRetBINMODEPLCVAL_1WORDSUB(ByVal sPLCHexAll As String, ByVal intPnt As Integer) As Integer
        Dim intLen As Integer
        intLen = sPLCHexAll.Length
        If intLen < intPnt Then Return 0
        ' intPnt is a zero-based character position and needs four characters from it, else 0; in
        ' 08000000, position 0 gives 8.
        If (intLen - intPnt) < 4 Then Return 0
        Dim rtnVal As Integer
        rtnVal = DoRetHexVal(sPLCHexAll.Substring(intPnt + 2, 2) & sPLCHexAll.Substring(intPnt, 2))
        Return rtnVal
    End Function
    Public Function DoRetHexVal(ByVal sHex As String) As Integer
        Dim rtnVal As Integer
        ' Val reads the text as hexadecimal; a negative result is moved into 0 to 65535 by adding
        ' 65536, so -1 becomes 65535.
        rtnVal = Val("&H" & sHex)
        If rtnVal < 0 Then rtnVal = (65536 + rtnVal)
        Return rtnVal
    End Function
End Module

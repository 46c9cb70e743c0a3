Option Strict Off
Option Explicit On
Module ModKV_L20V

    ''' <summary>
    ''' Any register type other than 1 selects the write-side window; only these two values are
    ''' passed inside this module.
    ''' </summary>
    Private Const C_REGISTERTYPE_RD As Integer = 1
    Private Const C_REGISTERTYPE_WR As Integer = 2
    ''' <summary>
    ''' Scratch results of the last DoAnalyzeKeyenceREGEtc call. They are cleared at its start and
    ''' read by DoKeyenceAnalyzeCMD straight after, so a command must be parsed and executed before
    ''' the next device string is analysed.
    ''' </summary>
    Private Loc_Reg As String
    Private Loc_RegNo As Integer
    Private Loc_DevNo As Integer
    Private Loc_DataFormat As String
    Private Loc_DataFmtNo As Integer

    ''' <summary>
    ''' Arrays here are used from index 1 to the Max value, so index 0 stays unused; the Cnt fields
    ''' hold how many entries DoInitKeyence filled.
    ''' </summary>
    Public GC_KeyenceDevSHUBETUMax As Integer = 30
    ''' <summary>
    ''' DoKeyencePhase1 has handling only for phase 0; with any other value every received character
    ''' is ignored and an empty reply is returned.
    ''' </summary>
    Public G_KeyencePhase As Integer = 0

    Public G_KeyenceDevSHUBETU(GC_KeyenceDevSHUBETUMax) As String
    Public G_KeyenceDevName(GC_KeyenceDevSHUBETUMax) As String
    Public G_KeyenceDevDefFmt(GC_KeyenceDevSHUBETUMax) As String
    Public G_KeyenceDevSHUBETUCnt As Integer = 0

    Public GC_KeyenceFormatMax As Integer = 30
    Public G_KeyenceFormat(GC_KeyenceFormatMax) As String
    Public G_KeyenceFormatCnt As Integer = 0

    Public GC_KeyenceCmdMax As Integer = 30
    Public G_KeyenceCmd(GC_KeyenceCmdMax) As String
    Public G_KeyenceCmdCnt As Integer = 0
    ''' <summary>
    ''' DoKeyencePhase1 tests this limit before appending a character, so the buffer can reach one
    ''' character more than this before it is discarded.
    ''' </summary>
    Public GC_KeyenceBuffMax As Integer = 1024
    Public G_KeyenceBuff As String = ""

    ''' <summary>
    ''' The read window mirrors 32 words of the device type named in G_KeyenceRDRegisterSHU,
    ''' starting at G_KeyenceRDRegisterTopAdr. Addresses outside it read as 0.
    ''' </summary>
    Public GC_KEYENCE_RDREGCnt As Integer = 32
    Public G_KeyenceRDRegisterSHU As String = ""
    Public G_KeyenceRDRegisterTopAdr As Integer = 0
    Public G_KeyenceRDRegister(GC_KEYENCE_RDREGCnt) As Integer

    ''' <summary>
    ''' The write window is 16 words. Writes outside the device type and address range set here are
    ''' silently dropped.
    ''' </summary>
    Public GC_KEYENCE_WRREGCnt As Integer = 16
    Public G_KeyenceWRRegisterSHU As String = ""
    Public G_KeyenceWRRegisterTopAdr As Integer = 0
    Public G_KeyenceWRRegister(GC_KEYENCE_WRREGCnt) As Integer

    ''' <summary>
    ''' These three lists run in parallel by position, so the Nth code, default format and name
    ''' describe the same device. Changing one list without the others misaligns the defaults.
    ''' </summary>
    Private LOCDEF_DevSHU As String = "R,B,MR,LR,CR,VB,DM,EM,FM,ZF,W,TM,Z,T,TC,TS,C,CC,CS,CTH,CTC,AT,CM,VM"
    Private LOCDEF_DefFmt As String = "B,B,B,B,B,B,U,U,U,U,U,U,U,D,D,D,D,D,D,D,D,D,U,U"
    Private LOCDEF_DevNAME As String = "リレー,リンクリレー,内部(補助)リレー,ラッチリレー,コントロールリレー,ワークリレー,データメモリ,拡張データメモリ,ファイルレジスタ,ファイルレジスタ," & _
                "リンクレジスタ,ﾃﾝﾎﾟﾗﾘｰﾃﾞｰﾀﾒﾓﾘ,ｲﾝﾃﾞｯｸｽﾚｼﾞｽﾀ,タイマ,ﾀｲﾏ(現在値),ﾀｲﾏ(設定値),カウンタ,ｶｳﾝﾀ(現在値),ｶｳﾝﾀ(設定値),高速ｶｳﾝﾀ," & _
                "高速ｶｳﾝﾀｺﾝﾊﾟﾚｰﾀ,デジタルトリマ,コントロールメモリ,ワークメモリ"
    ''' <summary>
    ''' Position in this list is the format number used by every Select Case below: U=1, S=2, D=3,
    ''' L=4, H=5, B=6.
    ''' </summary>
    Private LOCDEF_Fmt As String = "U,S,D,L,H,B"
    ''' <summary>
    ''' Position in this list is the command number that DoKeyenceAnalyzeCMD dispatches on, for
    ''' example RD=13 and WRS=16. Inserting an entry shifts every later case.
    ''' </summary>
    Private LOCDEF_CMD As String = "CR,CQ,?K,?M,?E,ER,M,WRT,ST,RS,STS,RSS,RD,RDS,WR,WRS,WS,WSS,MBS,MWS,MBR,MWR,RDC,BE,URD,UWR"

    ''' <summary>
    ''' This must run before any frame is analysed, because every lookup loops only up to the counts
    ''' set here, and those start at 0.
    ''' </summary>
    Public Sub DoInitKeyence()
        Dim J As Integer
        Dim sNext As Integer
        Dim cNext As Integer
        Dim fNext As Integer
        G_KeyencePhase = 0
        G_KeyenceBuff = ""
        G_KeyenceDevSHUBETUCnt = 0
        sNext = 1
        fNext = 1
        cNext = 1
        ' Each list is read field by field until an empty field is returned. The 24 device codes
        ' give a count of 24, below the limit of 30.
        For J = 1 To GC_KeyenceDevSHUBETUMax
            G_KeyenceDevSHUBETU(J) = KspGetField(sNext, LOCDEF_DevSHU)
            G_KeyenceDevDefFmt(J) = KspGetField(fNext, LOCDEF_DefFmt)
            G_KeyenceDevName(J) = KspGetField(cNext, LOCDEF_DevNAME)
            If G_KeyenceDevSHUBETU(J) = "" Then Exit For
            G_KeyenceDevSHUBETUCnt = G_KeyenceDevSHUBETUCnt + 1
        Next J

        G_KeyenceFormatCnt = 0
        sNext = 1
        For J = 1 To GC_KeyenceFormatMax
            G_KeyenceFormat(J) = KspGetField(sNext, LOCDEF_Fmt)
            If G_KeyenceFormat(J) = "" Then Exit For
            G_KeyenceFormatCnt = G_KeyenceFormatCnt + 1
        Next J

        G_KeyenceCmdCnt = 0
        sNext = 1
        For J = 1 To GC_KeyenceCmdMax
            G_KeyenceCmd(J) = KspGetField(sNext, LOCDEF_CMD)
            If G_KeyenceCmd(J) = "" Then Exit For
            G_KeyenceCmdCnt = G_KeyenceCmdCnt + 1
        Next J

    End Sub

    '入力は１バイトだが...１キャラクター固定長形式とは限らないっ！！
    Function DoKeyencePhase1Byt(bRcv1 As Byte) As String
        Return DoKeyencePhase1(Chr(bRcv1))
    End Function

    ''' <summary>
    ''' Builds one command line from single characters and returns a reply only when the line is
    ''' complete; for every other character it returns an empty string.
    ''' </summary>
    Function DoKeyencePhase1(sRcv1 As String) As String
        Dim sAns As String = ""
        ' LF is dropped in every phase, so both CR and CR LF end a line.
        If sRcv1 = G_LF Then Return sAns
        Select Case G_KeyencePhase
            Case 0
                ' CR completes the frame: it is logged with its length, analysed, and the buffer
                ' is cleared for the next command.
                If sRcv1 = G_CR Then
                    DoSetQueue1_CheckMax("RCV[" & G_KeyenceBuff.Length.ToString & "][" & G_KeyenceBuff & "]")
                    sAns = DoKeyenceAnalyzeCMD(G_KeyenceBuff)
                    G_KeyenceBuff = ""
                    Return sAns
                Else
                    ' Other control characters are discarded without being stored.
                    If Asc(sRcv1) < 32 Then Return ""
                    ' On overflow the whole partial frame is thrown away, not just the excess.
                    If G_KeyenceBuff.Length > GC_KeyenceBuffMax Then
                        G_KeyenceBuff = ""
                        Return ""
                    End If
                    G_KeyenceBuff = G_KeyenceBuff & sRcv1
                End If
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Executes one complete command line against the register windows and returns the reply text.
    ''' An empty return means no reply.
    ''' </summary>
    Function DoKeyenceAnalyzeCMD(ByVal sCMDAll As String) As String
        Dim sAns As String = ""
        Dim sERR1 As String = "E1"
        Dim sCMD As String = ""
        Dim J As Integer
        Dim defai As Integer = 0
        Dim sHenkan As String = ""
        Dim bpntr As Integer = 1
        ' A line starting with "#" gets an empty reply, while any other line shorter than two
        ' characters gets E1.
        If sCMDAll.Length > 0 AndAlso sCMDAll.Substring(0, 1) = "#" Then Return ""
        If sCMDAll.Length < 2 Then Return sERR1
        ' The first space-separated token is the command, and bpntr advances so later calls return
        ' the following tokens.
        sCMD = KspGetField_Space(bpntr, sCMDAll)
        defai = 0
        Dim defmdnum As Integer = -1
        ' M0 and M1 are not in the command table, so they are mapped to command 7 here. The table
        ' loop below finds no match for them and leaves 7 in place.
        If sCMD.Length = 2 Then
            If sCMD.Substring(0, 1) = "M" Then
                If sCMD = "M0" Then
                    defai = 7
                    defmdnum = 0
                End If
                If sCMD = "M1" Then
                    defai = 7
                    defmdnum = 1
                End If
            End If
        End If
        ' A bare "M" also gives 7, but defmdnum stays -1, so case 7 answers E1.
        For J = 1 To G_KeyenceCmdCnt
            If sCMD = G_KeyenceCmd(J) Then
                defai = J
                Exit For
            End If
        Next J
        If defai < 1 Then Return sERR1
        ' The second token is parsed as the device. Its parse result only causes an error for RD,
        ' RDS, WR and WRS; other commands ignore it.
        sHenkan = KspGetField_Space(bpntr, sCMDAll)
        Dim IsHenkan As Integer
        IsHenkan = DoAnalyzeKeyenceREGEtc(sHenkan)
        'RD,RDS,WR,WRSはデバイス・形式の誤りでエラー
        If IsHenkan < 0 And defai >= 13 And defai <= 16 Then Return sERR1
        Select Case defai
            Case 1
                sAns = "CC"
            Case 2
                sAns = "CF"
            ' Commands 3 to 5 (?K, ?M, ?E) fall through with sAns empty, so they produce no reply.
            Case 3
            Case 4
            Case 5
            Case 6 '"ER"
                sAns = "OK"
            Case 7 '"M"
                If defmdnum = 0 Or defmdnum = 1 Then
                    sAns = "OK"
                Else
                    sAns = "E1"
                End If
            Case 8 '"WRT"
                sAns = "000"
            Case 9 '"ST"
                sAns = "OK"
            Case 10 '"RS"

                sAns = "OK"
            Case 11 '"STS"
                sAns = "OK"
            Case 12 '"RSS"
                sAns = "OK"
            Case 13 '"RD"
                sAns = DoKeyenceGetRegister(Loc_Reg, Loc_DevNo, Loc_DataFmtNo, 1)
            Case 14 '"RDS"
                ' The third token is the count. For example, "RDS DM100.D 3" returns DM100, DM102
                ' and DM104 separated by spaces, because the D format steps by two.
                Dim sRDSCnt As Integer = CInt(Val(KspGetField_Space(bpntr, sCMDAll)))
                sAns = DoKeyenceGetRegister(Loc_Reg, Loc_DevNo, Loc_DataFmtNo, 1)
                If sRDSCnt > 1 Then
                    For J = 2 To sRDSCnt
                        sAns = sAns & " " & DoKeyenceGetRegister(Loc_Reg, Loc_DevNo + (J - 1) * DoKeyenceDevNoStep(Loc_DataFmtNo), Loc_DataFmtNo, 1)
                    Next J
                End If
            Case 15 '"WR"

                Dim sCNT As String
                sCNT = KspGetField_Space(bpntr, sCMDAll)
                ' The value token is written only if the address falls inside the write window.
                ' The reply is OK either way.
                DoKeyenceSetRegister(Loc_Reg, Loc_DevNo, Loc_DataFmtNo, 2, sCNT)
                sAns = "OK"
            Case 16 '"WRS"
                Dim iCnt As Integer = CInt(Val(KspGetField_Space(bpntr, sCMDAll)))
                ' Each value is the next token after the count. A count of 0 or less writes
                ' nothing but still answers OK.
                If iCnt > 0 Then
                    For J = 1 To iCnt
                        Dim sval As String = KspGetField_Space(bpntr, sCMDAll)
                        Call DoKeyenceSetRegister(Loc_Reg, Loc_DevNo + (J - 1) * DoKeyenceDevNoStep(Loc_DataFmtNo), Loc_DataFmtNo, 2, sval)
                    Next J
                End If
                sAns = "OK"
            Case 17 '"WS"
                sAns = "OK"
            Case 18 '"WSS"
                sAns = "OK"
            Case 19 '"MBS"
                sAns = "OK"
            Case 20 '"MWS"
                sAns = "OK"
            ' MBR, MWR, RDC and URD leave the reply empty.
            Case 21 '"MBR"
            Case 22 '"MWR"
            Case 23 '"RDC"
            Case 24 '"BE"
                sAns = "OK"
            Case 25 '"URD" '非対応シテミヨッカナァ
            Case 26 '"UWR"
                sAns = "OK" '非対応シテミヨッカナァ
        End Select
        Return sAns
    End Function

    '連続読出し／書込みでの次のデバイス番号までの数（D,L形式は2ワード）
    Private Function DoKeyenceDevNoStep(ByVal intDevFmtNo As Integer) As Integer
        If intDevFmtNo = 3 Or intDevFmtNo = 4 Then Return 2
        Return 1
    End Function

    'Keyenceへはリード(RD)２Byte固定(60000～90000番台はリード(RD)連続３Byte)
    Public Sub DoKeyenceSetRegister(sDevSHU As String, intDevNo As Integer, intDevFmtNo As Integer, intRegTyp As Integer, sVal As String)
        ' DevIX is the 1-based position in the write window, or 0 when the device type or address
        ' lies outside it.
        Dim DevIX As Integer = IsKeyenceCurrentReg(sDevSHU, intDevNo, intDevFmtNo, intRegTyp)
        'レジスタ範囲外は書かない
        If DevIX < 1 Then Exit Sub
        Call DoKeyenceSetSelectedRegVal(DevIX, intDevFmtNo, intRegTyp, sVal)
    End Sub

    ''' <summary>
    ''' Reads the value through the read-side lookup selected by intRegTyp, then formats it with the
    ''' same format number. For example, U with 42 gives "00042".
    ''' </summary>
    Public Function DoKeyenceGetRegister(sDevSHU As String, intDevNo As Integer, intDevFmtNo As Integer, intRegTyp As Integer) As String
        Dim sAns As String = ""
        Dim intRegVal As Integer
        intRegVal = DoKeyenceGetRegisterVal(sDevSHU, intDevNo, intDevFmtNo, intRegTyp)
        sAns = DoKeyenceMakeDataStr_ByFmtNo(intRegVal, intDevFmtNo)
        Return sAns
    End Function

    ''' <summary>
    ''' Returns 0 both for a stored zero and for an address outside the window, so callers cannot
    ''' tell the two apart.
    ''' </summary>
    Public Function DoKeyenceGetRegisterVal(sDevSHU As String, intDevNo As Integer, intDevFmtNo As Integer, intRegTyp As Integer) As Integer
        Dim regVal As Integer = 0
        Dim DevIX As Integer = IsKeyenceCurrentReg(sDevSHU, intDevNo, intDevFmtNo, intRegTyp)
        'レジスタ範囲外は0
        If DevIX < 1 Then Return regVal
        regVal = DoKeyenceGetSelectedRegVal(DevIX, intDevFmtNo, intRegTyp)
        Return regVal
    End Function


    ''' <summary>
    ''' Turns a window position into a value in the given format, reading the word at the position
    ''' and the word after it.
    ''' </summary>
    Private Function DoKeyenceGetSelectedRegVal(intIx As Integer, intDevFmtNo As Integer, intRegTyp As Integer) As Integer
        Dim ans2 As Integer = 0
        Dim VL As Integer, VH As Integer : VL = 0 : VH = 0
        Dim ix As Integer = intIx
        Dim ixb As Integer = 0
        ' For bit devices, 16 bits share one word. Position 18 gives word 2, bit 1.
        If intDevFmtNo = 6 Then '接点⇒ユニット番号とユニットビット
            ix = ((intIx - 1) \ 16) + 1
            ixb = (intIx - 1) Mod 16
        End If
        ' The second word is read for every format but only used by D and L. At the last window
        ' word it stays 0.
        If intRegTyp = C_REGISTERTYPE_RD Then
            If ix <= GC_KEYENCE_RDREGCnt Then VL = G_KeyenceRDRegister(ix)
            ix = ix + 1
            If ix <= GC_KEYENCE_RDREGCnt Then VH = G_KeyenceRDRegister(ix)
        Else
            If ix <= GC_KEYENCE_WRREGCnt Then VL = G_KeyenceWRRegister(ix)
            ix = ix + 1
            If ix <= GC_KEYENCE_WRREGCnt Then VH = G_KeyenceWRRegister(ix)
        End If
        ' Only the low 16 bits of each stored word count.
        VL = VL And &HFFFF
        VH = VH And &HFFFF
        Select Case intDevFmtNo
            Case 1 '   Dev = KeyenceFmt_U '"U" 00000～65535の10進数(5桁)
                ans2 = VL
            Case 2 '   Dev = KeyenceFmt_S '"S" -32768～+32767の10進数(5桁)
                ans2 = VL
                ' S is the word reinterpreted as signed, for example 65535 gives -1.
                If ans2 > 32767 Then ans2 = ans2 - 65536
            Case 3 '   Dev = KeyenceFmt_D '"D" 00000000～4294967295の10進数(10桁)
                ' D and L put the first word in the high half and the next word in the low half.
                ' For example, VL=1 and VH=2 give 65538.
                ans2 = VL << 16
                ans2 = ans2 And &HFFFF0000
                ans2 = ans2 Or VH
            Case 4 '   Dev = KeyenceFmt_L '"L" 4000000000～+2147483647の10進数(10桁)
                ans2 = VL << 16
                ans2 = ans2 And &HFFFF0000
                ans2 = ans2 Or VH
            Case 5 '   Dev = KeyenceFmt_H '"H" 0000～FFFF の16進数(4桁)
                ans2 = VL
            Case Else '"B" 0/1(1桁) 接点用
                ' The bit at position ixb is isolated, and any nonzero result is reported as 1.
                Dim maskpata As Integer = 1
                If ixb > 0 Then
                    maskpata = maskpata << ixb
                End If
                ans2 = VL And maskpata
                If ans2 <> 0 Then ans2 = 1
        End Select
        Return ans2
    End Function

    ''' <summary>
    ''' Stores a text value at a window position in the given format. For D and L it also fills the
    ''' following word.
    ''' </summary>
    Private Sub DoKeyenceSetSelectedRegVal(intIx As Integer, intDevFmtNo As Integer, intRegTyp As Integer, sVal As String)
        Dim maskPata As Integer
        Dim VL As Integer : VL = 0
        Dim VH As Integer : VH = 0
        Dim ix As Integer = intIx
        Dim ixb As Integer = 0
        If intDevFmtNo = 6 Then '接点⇒ユニット番号とユニットビット
            ix = ((intIx - 1) \ 16) + 1
            ixb = (intIx - 1) Mod 16
        End If
        Select Case intDevFmtNo
            Case 1 '/*"U" 00000～65535の10進数(5桁)         */
                VL = Val(sVal)
            Case 2 '   Dev = KeyenceFmt_S '"S" -32768～+32767の10進数(5桁)        */
                VL = Val(sVal)
            Case 3 '   Dev = KeyenceFmt_D '"D" 00000000～4294967295の10進数(10桁) */
                ' D parses into a Long and splits it. For example, 70000 gives VL=1, stored first,
                ' and VH=4464, stored in the next word.
                Dim valTemp As Long : valTemp = Val(sVal)
                VL = (valTemp >> 16) And &HFFFF
                VH = valTemp And &HFFFF
            Case 4 '   Dev = KeyenceFmt_L '"L" 4000000000～+2147483647の10進数(10桁)*/
                Dim valTemp As Integer = Val(sVal)
                VL = (valTemp >> 16) And &HFFFF
                VH = valTemp And &HFFFF
            Case 5 '   Dev = KeyenceFmt_H '"H" 0000～FFFF の16進数(4桁)               */
                ' H text is parsed as hexadecimal. For example, "1A2B" gives 6699.
                VL = Val("&H" & sVal)
            Case Else '"B" 0/1(1桁) 接点用
                maskPata = 1
                If ixb > 0 Then
                    maskPata = maskPata << ixb
                End If
        End Select
        VL = VL And &HFFFF
        VH = VH And &HFFFF
        If intRegTyp = C_REGISTERTYPE_RD Then
            ' On the read side, a bit write only ever sets the bit, whatever sVal holds.
            If intDevFmtNo = 6 Then
                G_KeyenceRDRegister(ix) = G_KeyenceRDRegister(ix) Or maskPata
                Exit Sub
            End If
            If ix <= GC_KEYENCE_RDREGCnt Then
                G_KeyenceRDRegister(ix) = VL
            End If
            If intDevFmtNo = 3 Or intDevFmtNo = 4 Then
                ix = ix + 1
                If ix <= GC_KEYENCE_RDREGCnt Then
                    G_KeyenceRDRegister(ix) = VH
                End If
            End If
        Else

            ' On the write side, a value of 0 clears the bit and any other value sets it.
            If intDevFmtNo = 6 Then
                If Val(sVal) = 0 Then
                    G_KeyenceWRRegister(ix) = G_KeyenceWRRegister(ix) And Not maskPata
                Else
                    G_KeyenceWRRegister(ix) = G_KeyenceWRRegister(ix) Or maskPata
                End If
                Exit Sub
            End If
            If ix <= GC_KEYENCE_WRREGCnt Then
                G_KeyenceWRRegister(ix) = VL
            End If
            If intDevFmtNo = 3 Or intDevFmtNo = 4 Then
                ix = ix + 1
                If ix <= GC_KEYENCE_WRREGCnt Then
                    G_KeyenceWRRegister(ix) = VH
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits a device string into the letter prefix, decimal number and optional ".X" format, and
    ''' stores them in the Loc_ fields. It returns 0 when valid and -1 otherwise. For example,
    ''' "DM100.S" gives DM, 100 and format 2.
    ''' </summary>
    Public Function DoAnalyzeKeyenceREGEtc(ByVal sREGEtc As String) As Integer
        Dim ix As Integer
        Dim sLen As Integer

        Dim sNUM As String
        Dim sNext As Integer
        Dim intERR As Integer

        Loc_Reg = ""
        Loc_RegNo = 0
        Loc_DevNo = 0
        Loc_DataFormat = ""
        Loc_DataFmtNo = 0

        Try
            If sREGEtc Is Nothing Then Return -1
            sLen = sREGEtc.Length
            If sLen < 1 Then Return -1

            'レジスタまで
            sNext = 1
            sNUM = ""
            intERR = sLen + 1
            ' Characters before the first digit form the device code.
            For ix = sNext To sLen
                If IsNumeric(sREGEtc.Substring(ix - 1, 1)) Then
                    intERR = ix
                    Exit For
                Else
                    Loc_Reg = Loc_Reg & sREGEtc.Substring(ix - 1, 1)
                End If
            Next ix

            sNext = intERR
            intERR = sLen + 1

            'レジスタ番号まで
            For ix = sNext To sLen
                If IsNumeric(sREGEtc.Substring(ix - 1, 1)) = False Then
                    intERR = ix
                    Exit For
                Else
                    sNUM = sNUM & sREGEtc.Substring(ix - 1, 1)
                End If
            Next ix

            sNext = intERR
            intERR = sLen + 1

            'フォーマット
            For ix = sNext To sLen
                Loc_DataFormat = Loc_DataFormat & sREGEtc.Substring(ix - 1, 1)
            Next ix

            ' A string that starts with a digit, such as "100", defaults to device R.
            If Loc_Reg = "" Then Loc_Reg = "R"

            If sNUM = "" Then
                Loc_DevNo = 0
            Else
                Loc_DevNo = Val(sNUM)
            End If

            ' With no suffix, the device's default format is taken from the parallel table, for
            ' example U for DM.
            If Loc_DataFormat = "" Then
                For ix = 1 To G_KeyenceDevSHUBETUCnt
                    If G_KeyenceDevSHUBETU(ix) = Loc_Reg Then
                        Loc_DataFormat = G_KeyenceDevDefFmt(ix)
                        Exit For
                    End If
                Next ix
            Else
                ' A suffix must be exactly a dot plus one letter; ".US" or "S" alone is rejected.
                If Loc_DataFormat.Length <> 2 Then Return -1
                If Loc_DataFormat.Substring(0, 1) <> "." Then Return -1
                Loc_DataFormat = Loc_DataFormat.Substring(1, 1)
            End If

            Loc_RegNo = 0
            ' An unknown device code or format letter makes the result -1, but the Loc_ fields
            ' keep what was parsed so far.
            For ix = 1 To G_KeyenceDevSHUBETUCnt
                If G_KeyenceDevSHUBETU(ix) = Loc_Reg Then
                    Loc_RegNo = ix
                    Exit For
                End If
            Next ix

            If Loc_RegNo < 1 Then Return -1

            Loc_DataFmtNo = DoKeyenceConvDataFmt(Loc_DataFormat)

            If Loc_DataFmtNo < 1 Then Return -1

        Catch ex As Exception
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Returns the 1-based table position of a trimmed device code, or 0 when it is not listed.
    ''' </summary>
    Public Function DoConvertDeviceWord2DeviceCodeKEYENCE(iDeviceWord As String) As Integer
        Dim devAns As Integer = 0
        Dim DeviceWord As String = iDeviceWord.Trim
        Dim ix As Integer
        For ix = 1 To G_KeyenceDevSHUBETUCnt
            If DeviceWord = G_KeyenceDevSHUBETU(ix) Then
                devAns = ix
                Exit For
            End If
        Next ix
        Return devAns
    End Function

    ''' <summary>
    ''' This is the inverse of the lookup above. Codes outside 1 to the device count give an empty
    ''' string.
    ''' </summary>
    Public Function DoConvertDeviceCode2DeviceWordKEYENCE(iDeviceCode As Integer) As String
        Dim ansDeviceWord As String
        If iDeviceCode < 1 Or iDeviceCode > G_KeyenceDevSHUBETUCnt Then Return ""
        ansDeviceWord = G_KeyenceDevSHUBETU(iDeviceCode)
        Return ansDeviceWord
    End Function


    ''' <summary>
    ''' Returns the position of the letter in the format list, or 0 for an unknown letter.
    ''' </summary>
    Public Function DoKeyenceConvDataFmt(sDataFormat As String) As Integer
        Dim formatNo As Integer = 0
        Dim ix As Integer
        For ix = 1 To G_KeyenceFormatCnt
            If sDataFormat = G_KeyenceFormat(ix) Then
                formatNo = ix
                Exit For
            End If
        Next ix
        Return formatNo
    End Function

    ''' <summary>
    ''' Pads the address to at least four digits, so 12 becomes "0012".
    ''' </summary>
    Public Function DoKeyenceMakeMemoryAdrStr(intAdr As Integer) As String
        Dim sADR As String = intAdr.ToString("0000")
        Return sADR
    End Function

    Public Function DoKeyenceMakeDataStr(intDat As Integer, sFmtStr As String) As String
        Dim iFmt As Integer
        Dim sVAL As String
        iFmt = DoKeyenceConvDataFmt(sFmtStr)
        sVAL = DoKeyenceMakeDataStr_ByFmtNo(intDat, iFmt)
        Return sVAL
    End Function

    ''' <summary>
    ''' Renders a stored value as reply text for a format number; unknown numbers fall back to the U
    ''' layout.
    ''' </summary>
    Public Function DoKeyenceMakeDataStr_ByFmtNo(intRegVal As Integer, intFmtNo As Integer) As String
        Dim sAns As String = ""

        Select Case intFmtNo
            Case 1 '"U" '"U" 00000～65535の10進数(5桁)
                sAns = intRegVal.ToString("00000")
            Case 2 '"S" '"S" -32768～+32767の10進数(5桁)
                If intRegVal < 0 Then
                    ' A negative value already carries its minus sign, for example -5 gives
                    ' "-00005". Non-negative values get "+" added instead.
                    sAns = intRegVal.ToString("00000")
                Else
                    sAns = "+" & intRegVal.ToString("00000")
                End If
            Case 3 '"D" '"D" 00000000～4294967295の10進数(10桁)
                ' The value is widened and masked so D prints unsigned, for example -1 gives
                ' 4294967295.
                sAns = (CLng(intRegVal) And &HFFFFFFFFL).ToString("0000000000")
            Case 4 '"L" '"L" 4000000000～+2147483647の10進数(10桁)
                If intRegVal < 0 Then
                    sAns = intRegVal.ToString("0000000000")
                Else
                    sAns = "+" & intRegVal.ToString("0000000000")
                End If
            Case 5 '"H" '"H" 0000～FFFF の16進数(4桁)
                ' Only the low word is shown, as four uppercase hex digits.
                intRegVal = intRegVal And &HFFFF
                sAns = intRegVal.ToString("X4")
            Case 6 '"B" '"B" 0/1(1桁) 接点用
                If intRegVal <> 0 Then intRegVal = 1
                sAns = intRegVal.ToString()
            Case Else '(U,S,D,L,H,B以外)
                sAns = intRegVal.ToString("00000")
        End Select
        Return sAns

    End Function
    '
    '   Returns index value, if currently saved value,
    '   otherwise returns 0
    '
    Private Function IsKeyenceCurrentReg(ByVal sDevSHU As String, ByVal intDevNo As Integer, ByVal intDevFmtNo As Integer, ByVal intRegTyp As Integer) As Integer
        ' Maps a device type and address to a 1-based position in the read or write window, or
        ' returns 0 when it lies outside.
        Dim tmpIx As Integer = 0
        Dim Curr_RegDevSHU As String = ""
        Dim Curr_RegTopNo As Integer = 0
        Dim Curr_RegCount As Integer

        If intRegTyp = C_REGISTERTYPE_RD Then
            Curr_RegDevSHU = G_KeyenceRDRegisterSHU
            Curr_RegTopNo = G_KeyenceRDRegisterTopAdr
            Curr_RegCount = GC_KEYENCE_RDREGCnt
        Else
            Curr_RegDevSHU = G_KeyenceWRRegisterSHU
            Curr_RegTopNo = G_KeyenceWRRegisterTopAdr
            Curr_RegCount = GC_KEYENCE_WRREGCnt
        End If
        ' For bit format the window is counted in bits. Starting at R0, the read window covers R0
        ' to R511.
        If intDevFmtNo = 6 Then '接点⇒ユニット番号とユニットビット
            Curr_RegCount = Curr_RegCount * 16
        End If
        If sDevSHU <> Curr_RegDevSHU Then Return 0
        If intDevNo < Curr_RegTopNo Then Return 0
        If intDevNo > Curr_RegTopNo + Curr_RegCount - 1 Then Return 0
        ' For example, with the window at DM100, address DM131 gives position 32, the last read
        ' word.
        tmpIx = intDevNo - Curr_RegTopNo + 1
        Return tmpIx
    End Function
    ''' <summary>
    ''' Only the ASCII characters "0" to "9" count as digits here, which is what the device-string
    ''' splitter relies on.
    ''' </summary>
    Private Function IsNumeric(sCHR1 As String) As Boolean
        If sCHR1 >= "0" And sCHR1 <= "9" Then
            Return True
        Else
            Return False
        End If

    End Function


End Module

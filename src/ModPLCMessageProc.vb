' Feeds bytes received from a PLC link to the handler for the protocol code in
' ModPLCSimulation.G_PROTOCOLSelect, and returns the text that handler produces or an empty
' string. The Keyence path hands bytes one at a time to a phase parser and stops at its first
' result. The MELSEC 1E and 3E paths append bytes to one module-level buffer that persists across
' calls. They then ask a checker whether a complete frame is present, log a hex dump tagged OK,
' NO, ER or Resp, and reset the buffer once a frame is consumed or rejected. Both MELSEC paths
' share that buffer and its length.
Option Strict On
Option Explicit On

Module ModPLCMessageProc
    ''' <summary>
    ''' Capacity of the receive buffer. The array below is declared with upper bound C_RecvMax,
    ''' giving 2049 elements, but the append loops stop at index 2047. Once 2048 bytes are buffered,
    ''' further bytes are ignored until the length is reset.
    ''' </summary>
    Private C_RecvMax As Integer = 2048
    Private Loc_BytRecv1(C_RecvMax) As Byte
    ''' <summary>
    ''' Count of bytes held in Loc_BytRecv1. It survives between calls so that a frame split over
    ''' several receives is rebuilt. It is set back to 0 after a frame is analyzed or rejected, and
    ''' left unchanged while the checker reports an incomplete frame.
    ''' </summary>
    Private Loc_BytRecvAllLen1 As Integer = 0

    ''' <summary>
    ''' Selects the handler by protocol code. The 4E code and any unrecognized value reach the final
    ''' Return and give an empty string without reading the buffer.
    ''' </summary>
    Public Function DoProcPLCMsg1(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As String
        Dim strWork As String = ""

        Select Case ModPLCSimulation.G_PROTOCOLSelect
            Case ModPLCSimulation.GC_MCPROTOCOL_1E
                Return DoProcPLCMsg1Melsec1E(bytReceiveBuffer, intLen)
            Case ModPLCSimulation.GC_MCPROTOCOL_3E
                Return DoProcPLCMsg1Melsec3E(bytReceiveBuffer, intLen)
            Case ModPLCSimulation.GC_MCPROTOCOL_4E

            Case ModPLCSimulation.GC_KYPROTOCOL_KEYENCE
                Return DoProcPLCMsg1Keyence(bytReceiveBuffer, intLen)
        End Select

        Return strWork
    End Function

    ''' <summary>
    ''' Passes each byte in order to ModKV_L20V.DoKeyencePhase1Byt. The first byte that yields
    ''' non-empty text ends the call: the form's write-register view is refreshed and the text is
    ''' returned with CR/LF appended. Later bytes in the same buffer are not passed on; with intLen
    ''' = 5 and a result at the third byte, bytes 4 and 5 are skipped.
    ''' </summary>
    Public Function DoProcPLCMsg1Keyence(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As String
        Dim strWork As String = ""

        For intCnt As Integer = 1 To intLen
            strWork = ModKV_L20V.DoKeyencePhase1Byt(bytReceiveBuffer(intCnt - 1))

            If (strWork <> "") Then
                FrmMain.DoSetFromGlobalVarToForm_WRITREG()
                Return strWork & vbCrLf
            End If
        Next

        Return strWork
    End Function

    ''' <summary>
    ''' Accumulates MC 1E bytes and acts on the code from ModMELSECQ_1E.DoCheckIf1E. Codes 0 and 1
    ''' both analyze the buffered frame and clear it, and 1 also refreshes the form's write-register
    ''' view. Code -1 keeps the bytes for the next call, and any other code logs ER and drops them.
    ''' Returns DoAnalyze1E's text, or an empty string when no frame was analyzed.
    ''' </summary>
    Public Function DoProcPLCMsg1Melsec1E(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As String
        Dim strWork As String = ""
        Dim strHex As String
        Dim intRet As Integer

        ' A zero or negative length returns before touching the buffer or the log.
        If (intLen < 1) Then
            Return strWork
        End If

        ''-----maked for parsing
        For intCnt As Integer = 1 To intLen
            If (Loc_BytRecvAllLen1 < C_RecvMax) Then
                Loc_BytRecv1(Loc_BytRecvAllLen1) = bytReceiveBuffer(intCnt - 1)
                Loc_BytRecvAllLen1 = Loc_BytRecvAllLen1 + 1
            End If
        Next

        ' The hex dump covers everything buffered so far, not only this call's bytes, so an
        ' incomplete frame is logged in full each time more bytes arrive.
        strHex = ModCommonSub.DoRetHex_ByByte(Loc_BytRecv1, Loc_BytRecvAllLen1)

        intRet = ModMELSECQ_1E.DoCheckIf1E(Loc_BytRecv1, Loc_BytRecvAllLen1)

        Select Case intRet
            Case 0
                FrmMain.DoDispSub("Recv:OK[" & Loc_BytRecvAllLen1.ToString() & "][" & strHex & "]")

                strWork = ModMELSECQ_1E.DoAnalyze1E(Loc_BytRecv1, Loc_BytRecvAllLen1)

                ' Resetting here makes the next receive start a new frame at index 0.
                Loc_BytRecvAllLen1 = 0

                Return strWork

            Case 1
                FrmMain.DoDispSub("Recv:OK[" & Loc_BytRecvAllLen1.ToString() & "][" & strHex & "]")

                strWork = ModMELSECQ_1E.DoAnalyze1E(Loc_BytRecv1, Loc_BytRecvAllLen1)

                FrmMain.DoSetFromGlobalVarToForm_WRITREG()

                Loc_BytRecvAllLen1 = 0

                Return strWork

            ' Incomplete frame: the length is kept so the following call appends to the same
            ' frame.
            Case -1
                FrmMain.DoDispSub("Recv:NO[" & Loc_BytRecvAllLen1.ToString() & "][" & strHex & "]")

                Return strWork

            ' Unrecognized check results discard the buffered bytes, so the next receive starts a
            ' fresh frame instead of appending to a rejected one.
            Case Else
                FrmMain.DoDispSub("Recv:ER[" & Loc_BytRecvAllLen1.ToString() & "][" & strHex & "]")

                Loc_BytRecvAllLen1 = 0

                Return strWork

        End Select
    End Function

    ''' <summary>
    ''' Same accumulate, check and dispatch cycle as the 1E handler, using ModMELSECQ_3E. Result 1
    ''' differs: the frame is logged with a Resp tag, and its hex text is decoded for display by
    ''' DoAnalyzeReadCmdResponse. An empty string is then returned instead of analyzer output.
    ''' </summary>
    Public Function DoProcPLCMsg1Melsec3E(ByRef bytReceiveBuffer() As Byte, ByVal intLen As Integer) As String
        Dim strWork As String = ""
        Dim strHex As String
        Dim intRet As Integer

        If (intLen < 1) Then
            Return strWork
        End If

        ''-----maked for parsing
        For intCnt As Integer = 1 To intLen
            If (Loc_BytRecvAllLen1 < C_RecvMax) Then
                Loc_BytRecv1(Loc_BytRecvAllLen1) = bytReceiveBuffer(intCnt - 1)
                Loc_BytRecvAllLen1 = Loc_BytRecvAllLen1 + 1
            End If
        Next

        strHex = ModCommonSub.DoRetHex_ByByte(Loc_BytRecv1, Loc_BytRecvAllLen1)

        intRet = ModMELSECQ_3E.DoCheckIf3E(Loc_BytRecv1, Loc_BytRecvAllLen1)

        Select Case intRet
            Case 0
                FrmMain.DoDispSub("Recv:OK[" & Loc_BytRecvAllLen1.ToString() & "][" & strHex & "]")

                strWork = ModMELSECQ_3E.DoAnalyze3E(Loc_BytRecv1, Loc_BytRecvAllLen1)

                Loc_BytRecvAllLen1 = 0

                Return strWork

            Case 1
                FrmMain.DoDispSub("Resp:[" & Loc_BytRecvAllLen1.ToString() & "][" & strHex & "]")

                ' Receives the hex text rather than the bytes, so every offset in
                ' DoAnalyzeReadCmdResponse counts characters.
                DoAnalyzeReadCmdResponse(strHex)

                strWork = ""

                Loc_BytRecvAllLen1 = 0

                Return strWork

            Case -1
                FrmMain.DoDispSub("Recv:NO[" & Loc_BytRecvAllLen1.ToString() & "][" & strHex & "]")

                Return strWork

            Case Else
                FrmMain.DoDispSub("Recv:ER[" & Loc_BytRecvAllLen1.ToString() & "][" & strHex & "]")

                Loc_BytRecvAllLen1 = 0

                Return strWork

        End Select
    End Function

    ''' <summary>
    ''' Decodes the hex text of a read-command response for display. It needs at least 22 characters
    ''' starting with D000. Characters 18 to 21 are shown as RetCode, and the data follows from
    ''' character 22 in 4-character words, each passed through DoRetBINMODEPLCDATA_1WORD. For
    ''' example, 30 characters give (30 - 22) \ 4 = 2 words, at offsets 22 and 26.
    ''' </summary>
    Public Sub DoAnalyzeReadCmdResponse(ByVal sWork As String)
        Dim intMinLen As Integer = 22
        Dim intLen As Integer
        Dim intDataNum As Integer

        intLen = sWork.Length

        If (intLen < intMinLen) Then
            Exit Sub
        End If

        If (sWork.Substring(0, 4) <> "D000") Then
            Exit Sub
        End If

        ' Integer division drops a trailing partial word: 27 characters give one word, and the
        ' last character is ignored.
        intDataNum = (intLen - intMinLen) \ 4

        ' Exactly 22 characters means no data words, so nothing is shown, not even RetCode.
        If (intDataNum < 1) Then
            Exit Sub
        End If

        Dim sWork2 As String

        '----- data --------
        FrmMain.DoDispSub("RetCode:" & ModMELSECQCommon.DoRetBINMODEPLCDATA_1WORD(sWork.Substring(18, 4)))

        For intCnt As Integer = 1 To intDataNum
            sWork2 = sWork.Substring(intMinLen + (intCnt - 1) * 4, 4)
            ' The word index is shown zero-padded to four digits, for example [0001].
            FrmMain.DoDispSub(("[" & intCnt.ToString("0000") & "]") & ModMELSECQCommon.DoRetBINMODEPLCDATA_1WORD(sWork2))
        Next

    End Sub
End Module

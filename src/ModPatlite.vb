' Builds hexadecimal command strings for three lamp-and-buzzer device formats, and drives a USB
' unit directly through UPT_Ctrl. The RedBuzONOFF helpers map one on/off flag onto the first lamp
' and the buzzer field of the matching string builder. The RetWRCmd builders pack their arguments
' into a fixed frame, and the RetRDCmd functions return fixed read frames. The two UPT_Ctrl
' routines open the device, set patterns, wait, reset and close it, all on the calling thread.
Option Strict On
Option Explicit On

Module ModPatlite

    ''' <summary>
    ''' PHN format: the flag goes into bits 0 and 3, and the other six bits stay 0. Any non-zero
    ''' flag counts as on, so 1 gives 1 Or 8 = 9 and the command 5709, while 0 gives 5700.
    ''' </summary>
    Public Function DoPatlite_PHN_RedBuzONOFF(ByVal intONOFF As Integer) As String
        Dim intBit0 As Integer

        intBit0 = intONOFF

        Dim intBit1 As Integer
        Dim intBit2 As Integer

        intBit2 = 0
        intBit1 = 0
        Dim intBit3 As Integer
        Dim intBit4 As Integer
        Dim intBit5 As Integer
        Dim intBit6 As Integer
        Dim intBit7 As Integer

        intBit7 = 0
        intBit6 = 0
        intBit5 = 0
        intBit4 = 0
        intBit3 = intONOFF

        Dim stRet As String

        stRet = DoPatlite_RetWRCmd_PHN(intBit7, intBit6, intBit5, intBit4, intBit3, intBit2, intBit1, intBit0)

        Return stRet
    End Function

    ''' <summary>
    ''' PNS format: the flag is copied into the first lamp field and the buzzer field and formatted
    ''' as is, not reduced to 0 or 1. A flag of 1 gives 585853000006010000000001.
    ''' </summary>
    Public Function DoPatlite_PNS_RedBuzONOFF(ByVal intONOFF As Integer) As String
        Dim intR As Integer

        intR = intONOFF

        Dim intY As Integer
        Dim intG As Integer

        intG = 0
        intY = 0

        Dim intB As Integer
        Dim intW As Integer
        Dim intBuz As Integer

        intB = 0
        intW = 0
        intBuz = intONOFF

        Dim stRet As String

        stRet = DoPatlite_RetWRCmd_PNS(intR, intY, intG, intB, intW, intBuz)

        Return stRet

    End Function

    ''' <summary>
    ''' USB string format: the flag sets the first lamp and is also passed as the buzzer argument,
    ''' while the other lamps and C stay 0. A flag of 1 gives 0000026010000000, and 0 gives
    ''' 0000000000000000.
    ''' </summary>
    Public Function DoPatlite_USB_RedBuzONOFF(ByVal intONOFF As Integer) As String
        Dim intR As Integer

        intR = intONOFF

        Dim intY As Integer
        Dim intG As Integer
        Dim intB As Integer

        intG = 0
        intY = 0
        intB = 0

        Dim intC As Integer

        intC = 0

        Dim stRet As String

        stRet = DoPatlite_RetWRCmd_USB(intR, intY, intG, intB, intC, intONOFF)

        Return stRet

    End Function

    ''' <summary>
    ''' Opens the device, resets it, and lights one of the first three tower positions chosen by
    ''' intRYG (1, 2 or 3) with the buzzer on. Any other value turns everything off. The state is
    ''' held for 700 ms, then the device is reset and closed. Returns 0 on success and -1 whenever
    ''' UPT_Open returns non-zero, replacing the open result.
    ''' </summary>
    Public Function DoPatlite_Ctrl_REDON(ByVal intRYG As Integer) As Integer
        Dim intRET As Integer = 0

        intRET = UPT_Ctrl.UPT_Open()

        If (intRET = 0) Then
            Call UPT_Ctrl.UPT_Reset()

            Select Case intRYG
                Case 1
                    Call UPT_Ctrl.UPT_SetTower(ON_STATIC, OFF_STATIC, OFF_STATIC, OFF_STATIC, OFF_STATIC)
                    Call UPT_Ctrl.UPT_SetBuzEx(ON_STATIC, 0, BUZ_PITCH1, BUZ_PITCH_DFLT)

                Case 2
                    Call UPT_Ctrl.UPT_SetTower(OFF_STATIC, ON_STATIC, OFF_STATIC, OFF_STATIC, OFF_STATIC)
                    Call UPT_Ctrl.UPT_SetBuzEx(ON_STATIC, 0, BUZ_PITCH1, BUZ_PITCH_DFLT)

                Case 3
                    Call UPT_Ctrl.UPT_SetTower(OFF_STATIC, OFF_STATIC, ON_STATIC, OFF_STATIC, OFF_STATIC)
                    Call UPT_Ctrl.UPT_SetBuzEx(ON_STATIC, 0, BUZ_PITCH1, BUZ_PITCH_DFLT)

                Case Else
                    Call UPT_Ctrl.UPT_SetTower(OFF_STATIC, OFF_STATIC, OFF_STATIC, OFF_STATIC, OFF_STATIC)
                    Call UPT_Ctrl.UPT_SetBuzEx(OFF_STATIC, 0, BUZ_PITCH1, BUZ_PITCH_DFLT)

            End Select

            ' The hold keeps the pattern active before the reset below clears it, and blocks the
            ' caller for that time.
            System.Threading.Thread.Sleep(700)

            Call UPT_Ctrl.UPT_Reset()

            Call UPT_Ctrl.UPT_Close()
        Else
            intRET = -1
        End If

        Return intRET
    End Function

    ''' <summary>
    ''' Demonstration run: shows the DLL and firmware versions in message boxes, then shows three
    ''' lamp and buzzer patterns in turn. The first two are each held 700 ms, reset, and followed by
    ''' a 300 ms gap. The third is still set when the device is closed.
    ''' </summary>
    Public Sub DoPatlite_CtrlSample()
        Dim intVer As Integer
        Dim intRet As Integer
        Dim intDLLMajVer, intDLLMinVer, intDLLRevision As Integer
        Dim sVerX As String
        Dim intFirmMajVer, intFirmMinvVer, intFirmRevision As Integer

        intVer = UPT_Ctrl.UPT_GetDllVer()

        ' The version word packs the major number in bits 8-15, the minor in bits 4-7 and the
        ' revision in bits 0-3, so &H123 shows as 1.2.3.
        intDLLMajVer = (intVer >> 8) And &HFF
        intDLLMinVer = (intVer >> 4) And &HF
        intDLLRevision = intVer And &HF

        sVerX = "DLL ver : " & intDLLMajVer.ToString() & "." & intDLLMinVer.ToString() & "." & intDLLRevision.ToString()

        Call MsgBox(sVerX)

        intRet = UPT_Ctrl.UPT_Open()

        If (intRet = 0) Then
            Call UPT_Ctrl.UPT_Reset()

            intVer = UPT_Ctrl.UPT_GetFirmVer()

            intFirmMajVer = (intVer >> 8) And &HFF
            intFirmMinvVer = (intVer >> 4) And &HF
            intFirmRevision = intVer And &HF

            sVerX = "Firm ver : " & intFirmMajVer.ToString() & "." & intFirmMinvVer.ToString() & "." & intFirmRevision.ToString()

            Call MsgBox(sVerX)

            ''------ red
            Call UPT_Ctrl.UPT_SetTower(ON_STATIC, OFF_STATIC, OFF_STATIC, OFF_STATIC, ON_STATIC)
            Call UPT_Ctrl.UPT_SetBuzEx(ON_STATIC, 0, BUZ_PITCH1, BUZ_PITCH_DFLT)

            System.Threading.Thread.Sleep(700)

            Call UPT_Ctrl.UPT_Reset()

            System.Threading.Thread.Sleep(300)

            Call UPT_Ctrl.UPT_SetTower(OFF_STATIC, ON_STATIC, OFF_STATIC, ON_STATIC, OFF_STATIC)
            Call UPT_Ctrl.UPT_SetBuzEx(ON_STATIC, 0, BUZ_PITCH1, BUZ_PITCH_DFLT)

            System.Threading.Thread.Sleep(700)

            Call UPT_Ctrl.UPT_Reset()

            System.Threading.Thread.Sleep(300)

            Call UPT_Ctrl.UPT_SetTower(OFF_STATIC, OFF_STATIC, ON_STATIC, OFF_STATIC, OFF_STATIC)
            Call UPT_Ctrl.UPT_SetBuzEx(ON_STATIC, 1, BUZ_PITCH13, BUZ_PITCH_DFLT)

            Call UPT_Ctrl.UPT_Close()
        Else
            Call MsgBox("Failure to UPT_Open")
        End If

    End Sub

    ''' <summary>
    ''' The frame starts with 0000 and a buzzer field, which is 0260 when intBuz is non-zero and
    ''' 0000 otherwise. Three hex bytes follow, each packing two inputs as high and low nibble:
    ''' R=&amp;H10 and Y=&amp;H01, then G and B the same way, then C alone in the high nibble. A
    ''' final 00 ends it. Any non-zero input counts as on; R and Y on with the rest off gives
    ''' 0000000011000000.
    ''' </summary>
    Public Function DoPatlite_RetWRCmd_USB(ByVal intR As Integer, ByVal intY As Integer, ByVal intG As Integer, ByVal intB As Integer, ByVal intC As Integer, ByVal intBuz As Integer) As String
        Dim strMsg As String
        Dim intVal1 As Integer

        strMsg = "0000"

        If (intBuz <> 0) Then
            strMsg = strMsg & "0260"
        Else
            strMsg = strMsg & "0000"
        End If

        intVal1 = 0

        If (intR <> 0) Then
            intVal1 = &H10
        End If

        If (intY <> 0) Then
            intVal1 = intVal1 + 1
        End If

        strMsg = strMsg & intVal1.ToString("X2")

        intVal1 = 0

        If (intG <> 0) Then
            intVal1 = &H10
        End If

        If (intB <> 0) Then
            intVal1 = intVal1 + 1
        End If

        strMsg = strMsg & intVal1.ToString("X2")

        intVal1 = 0

        If (intC <> 0) Then
            intVal1 = &H10
        End If

        strMsg = strMsg & intVal1.ToString("X2")

        strMsg = strMsg & "00"

        Return strMsg
    End Function

    ''' <summary>
    ''' Sets bit k of intW when intBitk is non-zero, walking k from 0 to 7 while intUnit doubles
    ''' through 1, 2, 4 up to 128. Returns 57 followed by the byte in two hex digits: bits 3 and 0
    ''' give 9, so 5709, and all eight bits give 57FF.
    ''' </summary>
    Public Function DoPatlite_RetWRCmd_PHN(ByVal intBit7 As Integer, ByVal intBit6 As Integer, ByVal intBit5 As Integer, ByVal intBit4 As Integer, ByVal intBit3 As Integer, ByVal intBit2 As Integer, ByVal intBit1 As Integer, ByVal intBit0 As Integer) As String
        Dim intW As Integer = 0
        Dim intUnit As Integer = 1
        Dim stRet As String

        For intCnt As Integer = 0 To 7
            Select Case intCnt
                Case 0
                    If (intBit0 <> 0) Then
                        intW = intW Or intUnit
                    End If
                    Exit Select
                Case 1
                    If (intBit1 <> 0) Then
                        intW = intW Or intUnit
                    End If
                    Exit Select
                Case 2
                    If (intBit2 <> 0) Then
                        intW = intW Or intUnit
                    End If
                    Exit Select
                Case 3
                    If (intBit3 <> 0) Then
                        intW = intW Or intUnit
                    End If
                    Exit Select
                Case 4
                    If (intBit4 <> 0) Then
                        intW = intW Or intUnit
                    End If
                    Exit Select
                Case 5
                    If (intBit5 <> 0) Then
                        intW = intW Or intUnit
                    End If
                    Exit Select
                Case 6
                    If (intBit6 <> 0) Then
                        intW = intW Or intUnit
                    End If
                    Exit Select
                Case Else
                    If (intBit7 <> 0) Then
                        intW = intW Or intUnit
                    End If
                    Exit Select
            End Select

            intUnit = intUnit * 2
        Next

        stRet = "57" & intW.ToString("X2")

        Return stRet
    End Function

    Public Function DoPatlite_RetRDCmd_PHN() As String
        Dim stRet As String = "52"

        Return stRet
    End Function

    ''' <summary>
    ''' Fixed header 585853000006 followed by each argument in hex, in the order R, Y, G, B, W,
    ''' buzzer. Values 0 to 255 give two digits each. A larger or negative value produces more
    ''' digits and lengthens the frame.
    ''' </summary>
    Public Function DoPatlite_RetWRCmd_PNS(ByVal intR As Integer, ByVal intY As Integer, ByVal intG As Integer, ByVal intB As Integer, ByVal intW As Integer, ByVal intBuzzer As Integer) As String
        Dim stRet As String

        stRet = "585853000006" & intR.ToString("X2") & intY.ToString("X2") & intG.ToString("X2") & intB.ToString("X2") & intW.ToString("X2") & intBuzzer.ToString("X2")

        Return stRet
    End Function

    ''' <summary>
    ''' Read frame: the same header as the write frame, but with a final byte of 00 instead of 06
    ''' and no data fields.
    ''' </summary>
    Public Function DoPatlite_RetRDCmd_PNS() As String
        Dim stRet As String = "585853000000"

        Return stRet
    End Function
End Module

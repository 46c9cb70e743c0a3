' Sends commands to a PLC or signal device over TCP or a serial port, fills the send combo box
' with sample commands for the selected protocol, and writes timestamped messages to one of two
' list boxes. DoSendCommandCommon routes hex command text either to the TCP sender or to
' DoSendRS232C_BIN, which opens the port on demand through DoRSOpen. Both serial senders clear
' Loc_Rcv and record the outgoing text with DoSetQueue1_CheckMax before writing.
' DoDispReadWriteRegisterInf_ByEachProtocol must run before DoDispCmbSendTextInf_ByEachProtocol,
' because the latter builds its commands from the Loc_ device and address fields the former sets.
' Open and send errors are caught and shown through DoDispText instead of being thrown.
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'ウインドウモード0:フレームを１つ 1:フレームを２つ

    '3E

    Private Const C_MAX_ADDLINE As Integer = 100

    ''' <summary>
    ''' Open failures, such as a busy or unknown port name, are caught and shown, leaving the port
    ''' closed; each later send sees IsOpen false and tries to open it again.
    ''' </summary>
    Private Sub DoRSOpen()
        Try
            SerialPort1.PortName = G_ConnectRS232C_Port
            SerialPort1.BaudRate = G_RS232CBaudRate
            SerialPort1.DataBits = G_RS232CDataBits

            ' Parity code 1 is Odd and 2 is Even; 0 and any unknown code give None.
            Select Case G_RS232CParity
                Case 0
                    SerialPort1.Parity = System.IO.Ports.Parity.None
                Case 1
                    SerialPort1.Parity = System.IO.Ports.Parity.Odd
                Case 2
                    SerialPort1.Parity = System.IO.Ports.Parity.Even
                Case Else
                    SerialPort1.Parity = System.IO.Ports.Parity.None
            End Select

            ' Codes outside 0 to 2 select OnePointFive. A serial port cannot use no stop bits, so
            ' code 0 (None) opens with one.
            Select Case G_RS232CStopBits
                Case 0
                    SerialPort1.StopBits = System.IO.Ports.StopBits.One
                Case 1
                    SerialPort1.StopBits = System.IO.Ports.StopBits.One
                Case 2
                    SerialPort1.StopBits = System.IO.Ports.StopBits.Two
                Case Else
                    SerialPort1.StopBits = System.IO.Ports.StopBits.OnePointFive
            End Select

            SerialPort1.Open()

        Catch ex As Exception
            DoDispText("DoRSOpen:" & ex.Message)
        End Try
    End Sub

    Private Sub DoRSClose()
        If SerialPort1.IsOpen Then
            SerialPort1.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sends the text as bytes from encSjis. The logged count is buff.Length in characters, which
    ''' can be smaller than the number of bytes actually written when a character encodes to more
    ''' than one byte.
    ''' </summary>
    Private Sub DoSendRS232C(ByVal buff As String)
        Dim errMsg As String
        Dim strSendBuff() As Byte


        If SerialPort1.IsOpen = False Then
            DoRSOpen()
        End If
        ' Clearing Loc_Rcv before the write means reply text collected into it afterwards starts
        ' fresh for this command.
        Loc_Rcv = ""

        DoSetQueue1_CheckMax("SND:[" & buff.Length.ToString & "][" & buff & "]")

        Try
            strSendBuff = encSjis.GetBytes(buff)
            SerialPort1.Write(strSendBuff, 0, strSendBuff.Length)


        Catch ex As Exception
            errMsg = "DoSendRS232C:" & ex.Message
            DoDispText(errMsg)
        End Try
    End Sub

    '1バイト過ごとの文字に変換
    Private Sub DoSendRS232C_BIN(ByVal buff As String)
        Dim errMsg As String
        Dim strSendBuff() As Byte
        Dim sCNTMax As Integer

        If SerialPort1.IsOpen = False Then
            DoRSOpen()
        End If

        Loc_Rcv = ""
        Try
            '02 30 20 31 20 30 30 30 30 20 31 30 30 1B 03 35 30 20 20 20 0D
            sCNTMax = buff.Length \ 2
            DoSetQueue1_CheckMax("SND:[" & sCNTMax.ToString & "][" & buff & "]")

            ReDim strSendBuff(sCNTMax - 1)
            Dim i As Integer
            For i = 1 To sCNTMax
                ' Pair i starts at offset (i-1)*2, so for "0230" the second pass reads "30". The
                ' write comes after the loop, so a conversion failure on any pair sends nothing at
                ' all.
                strSendBuff(i - 1) = Convert.ToByte(DoRetValHex(buff.Substring((i - 1) * 2, 2)))
            Next

            SerialPort1.Write(strSendBuff, 0, strSendBuff.Length)


        Catch ex As Exception
            errMsg = "DoSendRS232C:" & ex.Message
            DoDispText(errMsg)
        End Try
    End Sub


    ''' <summary>
    ''' When G_Debug is above 0, nothing is sent: the command and current settings are logged and
    ''' shown in a message box, and 0 is returned. Otherwise G_TCP 0 sends over TCP and returns that
    ''' sender's result, and any other value sends over serial and returns 0, because serial errors
    ''' are only displayed.
    ''' </summary>
    Private Function DoSendCommandCommon(ByVal strCmd As String) As Integer
        Dim iRet As Integer
        Dim s As String

        If G_Debug > 0 Then
            s = "送信[" & strCmd & "]" & vbCrLf & DoRetCurrentCommSet4Disp() & vbCrLf & "G_TCP(0=TCPIP/1=Serial)=" & G_TCP.ToString & vbCrLf & "Loc_strPLCCMD:" & Loc_strPLCCMD
            KSPWrite_Logging(G_MyLOGLevelNow, 1, s)
            MsgBox(s, MsgBoxStyle.OkOnly, Me.Text)
            Return 0
        End If

        If G_TCP = 0 Then
            iRet = DoSendTCP2_Bin(strCmd)
        Else
            DoSendRS232C_BIN(strCmd)
            iRet = 0
        End If
        Return iRet
    End Function

    Private Sub DoSetSendStringCombo()

        DoDispCmbSendTextInf_ByEachProtocol()

    End Sub

    Private Sub DoDispReadWriteRegisterInf_ByEachProtocol()
        ' A protocol code outside 0 to 3 is reset to 0 and kept in the global, so later calls see
        ' the corrected value.
        If G_PROTOCOLSelect < 0 Or G_PROTOCOLSelect > 3 Then
            G_PROTOCOLSelect = 0
        End If

        ' The table is read from index 1, so protocol 0 uses element 1 and protocol 3 uses element
        ' 4.
        With G_DispDeviceDef(G_PROTOCOLSelect + 1)
            Loc_DeviceWordREAD = .sDevRD
            Loc_DeviceWordWRIT = .sDevWR
            Loc_intStartAdrREAD = .intStartDevNoRD
            Loc_intStartAdrWRIT = .intStartDevNoWR

            txtReadRegister.Text = Loc_DeviceWordREAD
            txtWriteRegister.Text = Loc_DeviceWordWRIT
            txtStartAdr.Text = Loc_intStartAdrREAD.ToString
            txtStartAdr2.Text = Loc_intStartAdrWRIT.ToString
        End With
    End Sub

    ''' <summary>
    ''' Only the 3E case adds read and write samples: word read, word write, bit read, bit write OFF
    ''' and bit write ON. 1E, 4E and Keyence add none, and any other code puts a MELSEC-Q read
    ''' command in the text box without listing it. The three Patlite Red+Buzzer items are always
    ''' appended last.
    ''' </summary>
    Private Sub DoDispCmbSendTextInf_ByEachProtocol()
        Dim strCmnd As String
        Dim iLenREAD As Integer
        Dim iLenWRIT As Integer
        ' ArrData(8) has nine elements, 0 to 8. Only the first eight are set, to 1 through 8,
        ' matching the write length of 8; element 8 stays 0.
        Dim ArrData(8) As Integer
        Dim iONOFF As Integer

        iONOFF = 0
        iLenREAD = 8
        iLenWRIT = 8

        ArrData(0) = 1
        ArrData(1) = 2
        ArrData(2) = 3
        ArrData(3) = 4
        ArrData(4) = 5
        ArrData(5) = 6
        ArrData(6) = 7
        ArrData(7) = 8

        cmbSendData.Items.Clear()
        cmbSendData.Text = ""

        Select Case G_PROTOCOLSelect
            Case GC_MCPROTOCOL_1E
            Case GC_MCPROTOCOL_3E

                strCmnd = DoRetPLCComand_ReadDevice(Loc_DeviceWordREAD, Loc_intStartAdrREAD, iLenREAD)
                strCmnd = strCmnd & DoRetReadCMDComment(Loc_DeviceWordREAD, Loc_intStartAdrREAD, iLenREAD)
                cmbSendData.Items.Add(strCmnd)

                strCmnd = DoRetPLCComand_Write(Loc_DeviceWordWRIT, Loc_intStartAdrWRIT, iLenWRIT, ArrData)
                strCmnd = strCmnd & DoRetWritCMDComment(Loc_DeviceWordWRIT, Loc_intStartAdrWRIT, iLenWRIT)
                cmbSendData.Items.Add(strCmnd)

                strCmnd = DoRetPLCComand_BitReadDevice(Loc_DeviceWordREAD, Loc_intStartAdrREAD, iLenREAD)
                strCmnd = strCmnd & DoRetReadBitCMDComment(Loc_DeviceWordREAD, Loc_intStartAdrREAD, iLenREAD)
                cmbSendData.Items.Add(strCmnd)

                iONOFF = 0
                strCmnd = DoRetPLCComand_BitWrite(Loc_DeviceWordWRIT, Loc_intStartAdrWRIT, iONOFF)
                strCmnd = strCmnd & DoRetWritBitCMDComment(Loc_DeviceWordWRIT, Loc_intStartAdrWRIT, iONOFF)
                cmbSendData.Items.Add(strCmnd)

                iONOFF = 1
                strCmnd = DoRetPLCComand_BitWrite(Loc_DeviceWordWRIT, Loc_intStartAdrWRIT, iONOFF)
                strCmnd = strCmnd & DoRetWritBitCMDComment(Loc_DeviceWordWRIT, Loc_intStartAdrWRIT, iONOFF)
                cmbSendData.Items.Add(strCmnd)

            Case GC_MCPROTOCOL_4E
            Case GC_KYPROTOCOL_KEYENCE
            Case Else
                cmbSendData.Text = DoMELSECQ_RetReadDCmd(Loc_DeviceWordREAD, GC_DORTATRO_READADR, GC_DORTATRO_READLEN)
        End Select

        iONOFF = 1
        strCmnd = DoPatlite_PHN_RedBuzONOFF(iONOFF)
        strCmnd = strCmnd & "(Patlite-PHN Red+Buz)"
        cmbSendData.Items.Add(strCmnd)
        strCmnd = DoPatlite_PNS_RedBuzONOFF(iONOFF)
        strCmnd = strCmnd & "(Patlite-PNS Red+Buz)"
        cmbSendData.Items.Add(strCmnd)
        strCmnd = DoPatlite_USB_RedBuzONOFF(iONOFF)
        strCmnd = strCmnd & "(Patlite-USB/SerialPort Red+Buz)"
        cmbSendData.Items.Add(strCmnd)    'USB/SerialPort
    End Sub

    Private Function DoRetReadCMDComment(ByVal sDeviceWordREAD As String, ByVal intStartAdrREAD As Integer, ByVal intLenREAD As Integer) As String
        Dim s As String

        ' For device "D", start 100 and length 8, this gives "(Read:D Adr(Hex):64 Len:8)": the
        ' address is shown in hex and the length in decimal.
        s = "(Read:" & sDeviceWordREAD & " Adr(Hex):" & intStartAdrREAD.ToString("X") & " Len:" & intLenREAD.ToString & ")"
        Return s
    End Function

    Private Function DoRetReadBitCMDComment(ByVal sDeviceWordREAD As String, ByVal intStartAdrREAD As Integer, ByVal intLenREAD As Integer) As String
        Dim s As String

        s = "(ReadBit:" & sDeviceWordREAD & " Adr(Hex):" & intStartAdrREAD.ToString("X") & " Len:" & intLenREAD.ToString & ")"
        Return s
    End Function

    Private Function DoRetWritCMDComment(ByVal sDeviceWordWRIT As String, ByVal intStartAdrWRIT As Integer, ByVal intLenWRIT As Integer) As String
        Dim s As String

        s = "(Write:" & sDeviceWordWRIT & " Adr(Hex):" & intStartAdrWRIT.ToString("X") & " Len:" & intLenWRIT.ToString & ")"
        Return s
    End Function

    Private Function DoRetWritBitCMDComment(ByVal sDeviceWordWRIT As String, ByVal intStartAdrWRIT As Integer, ByVal intONOFF As Integer) As String
        Dim s As String

        ' A write of 1 to D at 16 gives "(WriteBit:D Adr(Hex):10 1(1=ON/0=OFF))".
        s = "(WriteBit:" & sDeviceWordWRIT & " Adr(Hex):" & intStartAdrWRIT.ToString("X") & " " & intONOFF.ToString & "(1=ON/0=OFF))"
        Return s
    End Function

    Private Sub DoDispRcvNAMADataHex(ByVal sDat As String)

        ' The limit counts characters, not lines: once the text passes 100 characters it is wiped,
        ' and then this chunk is appended. The box can therefore go past 100 by one chunk, and
        ' each chunk is preceded by a space.
        If txtRcv.Text.Length > C_MAX_ADDLINE Then
            txtRcv.Text = ""
        End If

        txtRcv.Text = txtRcv.Text & " " & sDat

    End Sub

    Private Sub DoDispLastUpdateTime()
        Dim dtimeNow As Date
        dtimeNow = Date.Now

        lblLastUpdate.Text = dtimeNow.ToString("HH:mm:ss")

    End Sub

    Private Sub DoDispNowTime()
        Dim dtimeNow As Date
        dtimeNow = Date.Now

        lblTimeNow.Text = dtimeNow.ToString("HH:mm:ss")

    End Sub

    ''' <summary>
    ''' Adds CRLF and passes the text on; DoDispSub sends it to ListBox1 when Loc_ListenMode is 0
    ''' and to ListBox2 otherwise.
    ''' </summary>
    Public Sub DoDispText(ByVal sMsg As String)
        DoDispSub(sMsg & vbCrLf)

    End Sub
    Public Sub DoDispSub(ByVal sMsg As String)

        If Loc_ListenMode = 0 Then
            DoDisp1Sub(sMsg)
        Else
            DoDisp2Sub(sMsg)
        End If

    End Sub

    Private Sub DoDisp1Sub(ByVal sMsg As String)

        ' A failed license check stops both file logging and display. File logging itself does not
        ' depend on G_DispCom.
        If DoLicenseDOFUNCCHECK(GC_LICENSE_BUNRUI1, GC_LICENSE_NONMSGBOX) <> 0 Then
            Exit Sub
        End If

        If G_FileCom <> 0 Then
            KSPWrite_Logging(G_MyLOGLevelNow, 3, sMsg)
        End If

        If G_DispCom = 0 Then
            Exit Sub
        End If


        ' The list is emptied completely once it holds more than G_MaxLine_Listbox items, so it
        ' grows to that maximum plus one and then starts again.
        If ListBox1.Items.Count > G_MaxLine_Listbox Then
            ListBox1.Items.Clear()
        End If
        ListBox1.Items.Add(DoRetNowTime4LogEtc() & ":" & sMsg)
        ' Selecting the newest item scrolls it into view.
        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)

    End Sub

    Private Sub DoDisp2Sub(ByVal sMsg As String)

        ' Same flow as DoDisp1Sub, but it writes to the second frame's list box.
        If DoLicenseDOFUNCCHECK(GC_LICENSE_BUNRUI1, GC_LICENSE_NONMSGBOX) <> 0 Then
            Exit Sub
        End If

        If G_FileCom <> 0 Then
            KSPWrite_Logging(G_MyLOGLevelNow, 3, sMsg)
        End If

        If G_DispCom = 0 Then
            Exit Sub
        End If

        If ListBox2.Items.Count > G_MaxLine_Listbox Then
            ListBox2.Items.Clear()
        End If
        ListBox2.Items.Add(DoRetNowTime4LogEtc() & ":" & sMsg)
        ListBox2.SetSelected(ListBox2.Items.Count - 1, True)

    End Sub

    Public Sub DoKeyenceSendCMD(ByVal sCMD As String)
        ' Appends CRLF, converts the command to hex text and sends it through btnOneShot's click
        ' handler. PerformClick raises no click while the button is disabled, so in that state
        ' nothing is sent.
        cmbSendData.Text = DoRetHex_ByStr(sCMD & vbCrLf)
        btnOneShot.PerformClick()
    End Sub

    Public Sub DoSendCMD(ByVal sCMD As String)
        cmbSendData.Text = sCMD
        btnOneShot.PerformClick()

    End Sub
    ''' <summary>
    ''' btnStart always follows bOnOff. For users other than the super user, the address, port, send
    ''' combo and one-shot controls stay disabled whatever bOnOff is.
    ''' </summary>
    Private Sub DoControlEnableDisable1(ByVal bOnOff As Boolean)

        btnStart.Enabled = bOnOff
        If G_SuperUser = GC_SUPER_USER Then
            txtIPAddress.Enabled = bOnOff
            txtPortNo2.Enabled = bOnOff
            cmbSendData.Enabled = bOnOff
            btnOneShot.Enabled = bOnOff
            cmbSendData.Enabled = bOnOff
        Else
            txtIPAddress.Enabled = False
            txtPortNo2.Enabled = False
            btnOneShot.Enabled = False
            cmbSendData.Enabled = False
            cmbSendData.Enabled = False
        End If

    End Sub

    Private Sub DoControlEnableDisable2(ByVal bOnOff As Boolean)

        txtReadRegister.Enabled = bOnOff
        txtStartAdr.Enabled = bOnOff
        txtWriteRegister.Enabled = bOnOff
        txtStartAdr2.Enabled = bOnOff

    End Sub

    Private Sub DoControlEnableDisable3(ByVal bOnOff As Boolean)

        btnOneShot.Enabled = bOnOff

    End Sub

    Private Sub DoSwitchTCPRS232CMode()
        If G_TCP = 0 Then
            ' The panel is usable only in TCP mode (G_TCP 0) and is disabled for serial.
            Panel3.Enabled = True
        Else
            Panel3.Enabled = False
        End If
    End Sub

    Private Sub DoInitLicenseProc()
        Dim sMacAddr As String
        Dim sMacAddrSel As String
        Dim sMacAddrHex As String
        Dim intRet As Integer

        ' The MAC address files are written first, the plain one and then the hex from
        ' KSPDoCryptHex of the address at index 0, before DoLicenceInit and DoLicenseCheck run.
        sMacAddr = KSP_MACADR.KSPGetMacAddr()
        KSP_MACADR.KSPSaveMacAddress(G_MyPath)

        sMacAddrSel = KSP_MACADR.KSPDoRetSelectedMACADR(0)
        sMacAddrHex = KSPCrypt.KSPDoCryptHex(1, sMacAddrSel)
        KSP_MACADR.KSPSaveCryptHexMacAddress(G_MyPath, sMacAddrHex)

        DoLicenceInit()

        intRet = DoLicenseCheck(GC_APPLI_LICENSE_01ECS)

    End Sub

End Class

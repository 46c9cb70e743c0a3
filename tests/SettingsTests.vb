' Settings dialog, register settings, auto data rows, exit and logs.
Public Class SettingsTests

    ''' <summary>
    ''' Reads a settings or log file from the application folder after the program has written it.
    ''' </summary>
    Private Shared Function IniText(ByVal sName As String) As String
        Return IO.File.ReadAllText(IO.Path.Combine(Ui.AppDir, sName))
    End Function

    <Fact>
    Public Sub BaseSettingsDialogSavesAndRefusesEmptyPort()
        ' The dialog is driven inside the timer handler, so its results go into these locals and
        ' are checked only after the modal dialog has closed.
        Dim sShownProtocol As String = "", lstEmptyPort As List(Of String) = Nothing, sIniAfterEmpty As String = ""
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5141)
                   ' the dialog is modal: a timer of this thread drives it while it shows
                   Dim tmr As New Timer() With {.Interval = 300}
                   AddHandler tmr.Tick, Sub()
                                            ' Stopped first, so the handler runs once even though
                                            ' the modal loop keeps pumping timer ticks.
                                            tmr.Stop()
                                            ' The default instance is the dialog that the menu
                                            ' click is showing.
                                            Dim dlg As FrmSetBaseInf = Global.MILATIX.My.MyProject.Forms.FrmSetBaseInf
                                            sShownProtocol = dlg.cmbProtocolSelect.Text & "/" & dlg.cmbTCPCOMSelect.Text & "/" & dlg.txtPortNo.Text
                                            dlg.txtPortNo.Text = ""
                                            ' With the port empty, Set must show exactly one
                                            ' message box, and the INI must still hold 5141, so
                                            ' nothing was saved.
                                            lstEmptyPort = Ui.AcceptDialogsDuring(Sub() dlg.btnSet.PerformClick())
                                            sIniAfterEmpty = IniText("SIMULATION.INI")
                                            ' Index 3 is saved as PROTOCOL=3.
                                            dlg.cmbProtocolSelect.SelectedIndex = 3
                                            dlg.txtPortNo.Text = "5149"
                                            ' This click saves and closes the dialog, which ends
                                            ' the modal loop so the menu click returns.
                                            dlg.btnSet.PerformClick()
                                        End Sub
                   tmr.Start()
                   frm.基本設定ToolStripMenuItem.PerformClick()

                   Assert.Equal(GC_MCPROTOCOL_NAME3E & "/TCP/IP/5141", sShownProtocol)
                   Assert.Single(lstEmptyPort)
                   Assert.Contains("LISTENPORT=5141", sIniAfterEmpty)
                   Assert.Contains("PROTOCOL=3", IniText("SIMULATION.INI"))
                   Assert.Contains("LISTENPORT=5149", IniText("SIMULATION.INI"))
                   ' The title takes the new port at once.
                   Assert.Contains("[IP=127.0.0.1,PORT#=5149]", frm.Text)
                   Ui.CloseMain(frm)
               End Sub)
        ' started again, the program uses them
        Ui.Run(Sub()
                   ' ShowMain leaves the INI as the dialog saved it, so protocol 3 and port 5149
                   ' come back, and the read register becomes DM.
                   Dim frm As FrmMain = Ui.ShowMain()
                   Assert.Contains("PORT#=5149", frm.Text)
                   Assert.Equal("DM", frm.txtReadRegister.Text)
                   Ui.CloseMain(frm)
               End Sub)
        ' COM with stop bits "None" (code 0) opens the port with one stop bit
        IO.File.WriteAllText(IO.Path.Combine(Ui.AppDir, "SIMULATION.INI"), "[TCP/IP-COM]" & vbLf & "COMSELECT=1" & vbLf & "[RS232C]" & vbLf & "STOPBIT=0" & vbLf)
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.ShowMain()
                   ' Set to Two first, so the check proves that pressing start sets One rather
                   ' than keeping a default.
                   frm.SerialPort1.StopBits = IO.Ports.StopBits.Two
                   frm.btnStart.PerformClick()
                   Assert.Equal(IO.Ports.StopBits.One, frm.SerialPort1.StopBits)
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    <Fact>
    Public Sub RegisterSettingsUnlockSaveAndFeedSampleCommands()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5142)
                   ' The register fields are locked until the menu item is clicked. A first click
                   ' unlocks them; a second one saves and locks them again.
                   Assert.False(frm.txtReadRegister.Enabled)
                   frm.表示レジスタ設定ToolStripMenuItem.PerformClick()
                   Assert.True(frm.txtReadRegister.Enabled And frm.txtStartAdr.Enabled And frm.txtWriteRegister.Enabled And frm.txtStartAdr2.Enabled)
                   frm.txtReadRegister.Text = "W" : frm.txtStartAdr.Text = "200"
                   frm.txtWriteRegister.Text = "M" : frm.txtStartAdr2.Text = "300"
                   frm.表示レジスタ設定ToolStripMenuItem.PerformClick()

                   Assert.False(frm.txtReadRegister.Enabled Or frm.txtStartAdr2.Enabled)
                   ' With protocol 1 the values go to section PROTOCOL02, while PROTOCOL01 keeps D
                   ' and 100. Lines end in LF.
                   Assert.Contains("[PROTOCOL02]" & vbLf & "RDDEVICE=W" & vbLf & "RDDEVICENO=200" & vbLf & "WRDEVICE=M" & vbLf & "WRDEVICENO=300", IniText("DEFAULTDEVICE.INI"))
                   Assert.Contains("[PROTOCOL01]" & vbLf & "RDDEVICE=D" & vbLf & "RDDEVICENO=100", IniText("DEFAULTDEVICE.INI"))
                   ' The samples are rebuilt from the new registers: 200 shows as hex C8 with W's
                   ' code B4, and 300 shows as 12C for M.
                   Assert.Equal("500000FFFF03000C00010001040000C80000B40800(Read:W Adr(Hex):C8 Len:8)", frm.cmbSendData.Items(0).ToString())
                   Assert.Contains("(Write:M Adr(Hex):12C Len:8)", frm.cmbSendData.Items(1).ToString())
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    <Fact>
    Public Sub AutoDataFileLoadsRowsOrFails()
        Dim sNoRows As String = IO.Path.Combine(Ui.AppDir, "NOROWS.DAT")
        ' A file holding only blank and whitespace lines yields -1, as does a missing file.
        IO.File.WriteAllText(sNoRows, vbLf & "  " & vbLf)
        Assert.Equal(-1, DoReadAutoUpdateData(sNoRows))
        Assert.Equal(-1, DoReadAutoUpdateData(IO.Path.Combine(Ui.AppDir, "MISSING.DAT")))
        Dim sRows As String = IO.Path.Combine(Ui.AppDir, "ROWS.DAT")
        ' Of three lines, the blank one is skipped, so G_AutoDataCnt is 2 and the second row is
        ' stored at index 2. The empty field and the absent fourth read as 0.
        IO.File.WriteAllText(sRows, "1,2,3" & vbLf & vbLf & "4,,6" & vbLf)
        Assert.Equal(0, DoReadAutoUpdateData(sRows))
        Assert.Equal(2, G_AutoDataCnt)
        Assert.Equal({4, 0, 6, 0}, {G_AutoData(2, 1), G_AutoData(2, 2), G_AutoData(2, 3), G_AutoData(2, 4)})
        ' empty quoted fields, in the middle and at the end of a line
        Dim intLoc As Integer = 1
        ' The VB literal is the eight characters "",7,"". intLoc starts at 1, and each KspGetField
        ' call advances it past one field and its comma, ending past the line's end.
        Dim sLine As String = """"",7,"""""
        Assert.Equal({"", "7", ""}, {KspGetField(intLoc, sLine), KspGetField(intLoc, sLine), KspGetField(intLoc, sLine)})
        Assert.True(intLoc > sLine.Length)

        ' through the menu: the file dialog opens on AUTODATA.DAT beside the program
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5143)
                   ' The menu shows a file dialog and then a dialog titled with the main window's
                   ' caption, each accepted. The loaded file puts 1, 2 and 32 into boxes 1, 2 and
                   ' 32.
                   Dim lstCaption As List(Of String) = Ui.AcceptDialogsDuring(Sub() frm.自動データの取込ToolStripMenuItem.PerformClick())
                   Assert.Equal({"開くファイルを選択してください", frm.Text}, lstCaption)
                   Assert.Equal({"1", "2", "32"}, {frm.txtData001.Text, frm.txtData002.Text, frm.txtData032.Text})
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    <Fact>
    Public Sub AutoModeStepsThroughRowsAndAnswersThem()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5144)
                   ' before a file is loaded it only says so
                   Assert.Single(Ui.AcceptDialogsDuring(Sub() frm.データ自動モードToolStripMenuItem.PerformClick()))
                   Assert.False(frm.データ自動モードToolStripMenuItem.Checked)
                   Assert.Equal(0, G_DataAutoUpdateFlg)

                   Assert.Equal(0, DoReadAutoUpdateData(IO.Path.Combine(Ui.AppDir, "AUTODATA.DAT")))
                   ' G_AutoData_Interval is a shared global; 1 makes the rows step quickly, and 5
                   ' is put back before closing for the tests that follow.
                   G_AutoData_Interval = 1
                   frm.データ自動モードToolStripMenuItem.PerformClick()
                   Assert.True(frm.データ自動モードToolStripMenuItem.Checked)
                   Using cli = Ui.StartListening(frm, 5144)
                       Assert.True(Ui.WaitFor(Function() frm.txtData001.Text = "100"))
                       ' The reply carries 6400 and C800, that is 100 and 200 read little-endian
                       ' from the current row.
                       Assert.Equal("D00000FFFF030006000000" & "6400C800", Ui.Hex(Ui.Exchange(cli, Ui.Bytes("500000FFFF03000C00100001040000640000A80200"))))
                   End Using
                   Assert.True(Ui.WaitFor(Function() frm.txtData001.Text = "1000"))
                   G_AutoData_Interval = 5
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitSavesAddressAndEndsLogs()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5145)
                   frm.txtIPAddress.Text = "127.0.0.5"
                   Using cli = Ui.StartListening(frm, 5145)
                       ' One request, so the communication log gets a Recv line.
                       Ui.Exchange(cli, Ui.Bytes("500000FFFF03000C00100001040000450000A80100"))
                   End Using
                   frm.終了XToolStripMenuItem.PerformClick()
                   ' Pumping lets the close finish before IsDisposed is checked.
                   Ui.Pump(200)
                   Assert.True(frm.IsDisposed)
               End Sub)
        ' Exit writes the address typed into the window to the INI, and the main log ends with its
        ' closing line.
        Assert.Contains("PLCIPADR=127.0.0.5", IniText("SIMULATION.INI"))
        Assert.EndsWith("Main End.", IniText("MainLog-1.log").TrimEnd())
        Assert.Contains("Recv:OK[21][500000FFFF03000C00100001040000450000A80100]", IniText("ComLog-1.log"))
    End Sub

End Class

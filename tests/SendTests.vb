' Sending commands to a PLC, played by a TcpListener of the test on this machine.
Public Class SendTests

    ''' <summary>
    ''' Hex text of a 20-byte command (40 characters). The command-line and remote tests wait for
    ''' exactly 20 bytes at the PLC side and compare them back as hex. The refused-connection test
    ''' sends it to a port nobody listens on.
    ''' </summary>
    Private Const C_READ3E As String = "500000FFFF03000C000100010400006400A80800"

    ' Reads from the PLC side until intLen bytes came or the time is up.
    Private Shared Function Receive(ByVal plc As Net.Sockets.TcpClient, ByVal intLen As Integer) As Byte()
        ' Every chunk that arrives is appended, so a reply split over several TCP reads is joined.
        ' The result can be longer than intLen if more came at once, or shorter if the 20-second
        ' wait ran out.
        Dim lst As New List(Of Byte)
        ' WaitFor runs DoEvents on this thread, which is also the form's thread, so the program
        ' can keep sending while the test waits.
        Ui.WaitFor(Function()
                       If plc.Available > 0 Then
                           ' The buffer is sized by Available, so the read takes only what is
                           ' already queued.
                           Dim bytBuf(plc.Available - 1) As Byte
                           plc.GetStream().Read(bytBuf, 0, bytBuf.Length)
                           lst.AddRange(bytBuf)
                       End If
                       ' The count is checked after every pass, whether or not bytes came.
                       Return lst.Count >= intLen
                   End Function, 20000)
        Return lst.ToArray()
    End Function

    Private Shared Function Accept(ByVal lsn As Net.Sockets.TcpListener) As Net.Sockets.TcpClient
        ' Waits up to 20 seconds, pumping messages, for the program to connect before accepting,
        ' so the form can run its connect on this same thread.
        Ui.WaitFor(Function() lsn.Pending(), 20000)
        Return lsn.AcceptTcpClient()
    End Function

    Private Shared Function StartProgram(ByVal sArgs As String) As Process
        ' Runs the built program as its own process under mono from the application folder, so it
        ' reads the SIMULATION.INI that the test wrote there. The caller disposes of the process.
        Dim info As New ProcessStartInfo("mono", "MILATIX.exe " & sArgs) With {.WorkingDirectory = Ui.AppDir, .UseShellExecute = False}
        Return Process.Start(info)
    End Function

    <Fact>
    Public Sub SendBoxSendsCommandAndShowsPlcReply()
        ' This listener plays the PLC on 5132 and is opened before the form starts, so the
        ' one-shot send finds it. The form itself listens on 5131.
        Dim lsn As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 5132)
        lsn.Start()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5131)
                   ' Sets the program's global G_SuperUser to GC_SUPER_USER; each send test here
                   ' does so before pressing a send button.
                   G_SuperUser = GC_SUPER_USER
                   frm.txtPortNo2.Text = "5132"
                   frm.cmbSendData.SelectedIndex = 0
                   frm.btnOneShot.PerformClick()
                   Using plc = Accept(lsn)
                       ' The send-list entry is hex text followed by a bracketed description, so
                       ' the part before "(" is the hex of the bytes that must arrive, 21 here.
                       Assert.Equal(frm.cmbSendData.Text.Substring(0, frm.cmbSendData.Text.IndexOf("(")), Ui.Hex(Receive(plc, 21)))
                       ' 19 bytes: the words 0B00, 1600, 2100 and 2C00 are read little-endian as
                       ' 11, 22, 33 and 44. The program shows them as [0001]000B up to [0004]002C.
                       Dim bytRes() As Byte = Ui.Bytes("D00000FFFF03000A0000000B00160021002C00")
                       plc.GetStream().Write(bytRes, 0, bytRes.Length)
                       ' The fourth word shown means the whole reply was read and listed.
                       Assert.True(Ui.WaitFor(Function() Ui.Shown(frm).Contains("[0004]002C")))
                       ' text that is not hex is refused, not sent as other bytes
                       frm.cmbSendData.Text = "1G02"
                       frm.btnOneShot.PerformClick()
                       Assert.Contains("<DoSendTCP1_Bin_Sub Err>", Ui.Shown(frm))
                       Assert.DoesNotContain("Send:[2][1G02]", Ui.Shown(frm))
                   End Using
                   ' The whole reply is logged with its length of 19 and end code 0000.
                   Assert.Contains("Resp:[19][D00000FFFF03000A0000000B00160021002C00]", Ui.Shown(frm))
                   Assert.Contains("RetCode:0000", Ui.Shown(frm))
                   Assert.Contains("[0001]000B", Ui.Shown(frm))
                   ' The send error leaves the main window open.
                   Assert.True(frm.Visible)
                   Ui.CloseMain(frm)
               End Sub)
        lsn.Stop()
    End Sub

    <Fact>
    Public Sub RefusedConnectionShowsErrorsAndWindowStays()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5133)
                   G_SuperUser = GC_SUPER_USER
                   ' Nothing listens on 5134, so the connection is refused.
                   frm.txtPortNo2.Text = "5134"
                   frm.cmbSendData.Text = C_READ3E
                   frm.btnOneShot.PerformClick()
                   Dim sShown As String = Ui.Shown(frm)
                   ' Splitting on the marker gives one more piece than it occurs, so exactly two
                   ' error lines must come from the one refused send.
                   Assert.Equal(2, sShown.Split({"<DoSendTCP1_Bin_Sub Err>"}, StringSplitOptions.None).Length - 1)
                   Assert.True(frm.Visible)
                   Assert.True(frm.btnOneShot.Enabled)
                   ' text too short to send leaves the controls as they are
                   frm.cmbSendData.Text = "012"
                   frm.btnOneShot.PerformClick()
                   ' And on two Booleans evaluates both sides, so both buttons must still be
                   ' enabled.
                   Assert.True(frm.btnOneShot.Enabled And frm.btnStart.Enabled)
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    <Fact>
    Public Sub CommandLineSendsOnceAndEnds()
        ' The started program reads this file, and the test listens on the same port the file
        ' names as LISTENPORT; the program's send arrives there.
        Ui.WriteSimulationIni(1, 5135)
        Dim lsn As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 5135)
        lsn.Start()
        Using p As Process = StartProgram("-S -C " & C_READ3E)
            Using plc = Accept(lsn)
                Assert.Equal(C_READ3E, Ui.Hex(Receive(plc, 20)))
            End Using
            ' The program must end by itself within 20 seconds after sending once.
            Assert.True(p.WaitForExit(20000))
        End Using
        lsn.Stop()
    End Sub

    <Fact>
    Public Sub RemoteModeForwardsEachUdpDatagram()
        Ui.WriteSimulationIni(1, 5136)
        Dim lsn As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 5136)
        lsn.Start()
        ' In this mode the program keeps running; Finally kills it whatever the assertions do.
        Using p As Process = StartProgram("-S -R")
            Try
                ' the program is ready once its UDP port is bound
                Ui.WaitFor(Function() IO.File.ReadAllText("/proc/net/udp").Contains(":" & (5136).ToString("X4") & " "), 20000)
                Using udp As New Net.Sockets.UdpClient()
                    ' The datagram carries ASCII hex text, yet the PLC side must receive the 20
                    ' bytes the text spells, so the program turns the hex text into bytes before
                    ' forwarding.
                    Dim bytCmd() As Byte = Text.Encoding.ASCII.GetBytes(C_READ3E)
                    udp.Send(bytCmd, bytCmd.Length, "127.0.0.1", 5136)
                    Using plc = Accept(lsn)
                        Assert.Equal(C_READ3E, Ui.Hex(Receive(plc, 20)))
                        ' The second datagram arrives over the same TCP connection, as no second
                        ' Accept is made.
                        bytCmd = Text.Encoding.ASCII.GetBytes("0102")
                        udp.Send(bytCmd, bytCmd.Length, "127.0.0.1", 5136)
                        Assert.Equal("0102", Ui.Hex(Receive(plc, 2)))
                    End Using
                End Using
                ' Forwarding two datagrams does not end the program.
                Assert.False(p.HasExited)
            Finally
                p.Kill()
            End Try
        End Using
        lsn.Stop()
    End Sub

    <Fact>
    Public Sub KeyenceCommandWindowSendsItsCommands()
        Dim lsn As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 5138)
        lsn.Start()
        Ui.Run(Sub()
                   ' Protocol 3, with the form listening on 5137 and sending to the test's 5138.
                   Dim frm As FrmMain = Ui.StartMain(3, 5137)
                   G_SuperUser = GC_SUPER_USER
                   frm.txtPortNo2.Text = "5138"
                   frm.キーエンスコマンド送信ToolStripMenuItem.PerformClick()
                   Dim kwin As FrmKeyenceSndCmd = Global.MILATIX.My.MyProject.Forms.FrmKeyenceSndCmd
                   Assert.True(kwin.Visible)
                   ' The command window is placed so that it overlaps the main window's right edge
                   ' by 15 pixels.
                   Assert.Equal(frm.Left + frm.Width - 15, kwin.Left)
                   ' Each command is ASCII text ending in CRLF. WRS carries ten " 00000" fields
                   ' and RD a ten-digit field.
                   Dim sExpect As String = "ST MR0000" & vbCrLf & "RS MR0000" & vbCrLf & "WR DM0000.U 00000" & vbCrLf & _
                       "WRS DM0000.U" & String.Concat(Enumerable.Repeat(" 00000", 10)) & vbCrLf & "RD DM0000.D 0000000000" & vbCrLf
                   kwin.btnCmdST.PerformClick()
                   ' Only one Accept is made, so the four later commands go over the connection
                   ' the ST button opened.
                   Using plc = Accept(lsn)
                       kwin.btnCmdRS.PerformClick()
                       kwin.btnCmdWR.PerformClick()
                       kwin.btnCmdWRS.PerformClick()
                       kwin.btnCmdRD.PerformClick()
                       ' Receive waits for the total length of all five lines, so they must all
                       ' arrive in this order.
                       Assert.Equal(sExpect, Text.Encoding.ASCII.GetString(Receive(plc, sExpect.Length)))
                   End Using
                   kwin.Close()
                   Ui.CloseMain(frm)
               End Sub)
        lsn.Stop()
    End Sub

End Class

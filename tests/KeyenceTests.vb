' KEYENCE host-link simulator on TCP (text lines ending in CR), through the program's form and listener.
Public Class KeyenceTests

    Private Shared Function Ask(ByVal cli As Net.Sockets.TcpClient, ByVal sCmd As String) As String
        ' Each command is sent as ASCII with a single CR terminator, and the reply bytes are
        ' decoded as ASCII.
        Return Text.Encoding.ASCII.GetString(Ui.Exchange(cli, Text.Encoding.ASCII.GetBytes(sCmd & vbCr)))
    End Function

    <Fact>
    Public Sub ReadsAnswerScreenValues()
        Ui.Run(Sub()
                   ' Each test uses its own port number for both start-up and listening.
                   Dim frm As FrmMain = Ui.StartMain(3, 5121)
                   frm.txtData001.Text = "123" : frm.txtData002.Text = "456" : frm.txtData003.Text = "789"
                   Using cli = Ui.StartListening(frm, 5121)
                       ' RD answers with five zero-padded decimal digits plus CR LF; DM100, the
                       ' first read address, maps to txtData001.
                       Assert.Equal("00123" & vbCrLf, Ask(cli, "RD DM100"))
                       Assert.Equal("00123 00456 00789" & vbCrLf, Ask(cli, "RDS DM100 3"))
                   End Using
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    <Fact>
    Public Sub WritesShowInWriteRegisters()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(3, 5122)
                   Using cli = Ui.StartListening(frm, 5122)
                       Assert.Equal("OK" & vbCrLf, Ask(cli, "WR DM120 7"))
                       ' DM120 is the first write address and lands in txtData101.
                       Assert.Equal("7", frm.txtData101.Text)
                       Assert.Equal("OK" & vbCrLf, Ask(cli, "WRS DM120 2 5 6"))
                   End Using
                   ' WRS writes only its count of words, so the third box keeps 0 and the earlier
                   ' 7 is overwritten.
                   Assert.Equal({"5", "6", "0"}, {frm.txtData101.Text, frm.txtData102.Text, frm.txtData103.Text})
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    <Fact>
    Public Sub OtherCommandsAndUnknownCommand()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(3, 5123)
                   Using cli = Ui.StartListening(frm, 5123)
                       Assert.Equal("OK" & vbCrLf, Ask(cli, "ST MR0000"))
                       Assert.Equal("OK" & vbCrLf, Ask(cli, "RS MR0000"))
                       Assert.Equal("CC" & vbCrLf, Ask(cli, "CR"))
                       Assert.Equal("E1" & vbCrLf, Ask(cli, "ZZ 1"))
                   End Using
                   ' The bracketed number is the command's character count: 4 for "ZZ 1" and 9 for
                   ' "ST MR0000".
                   Assert.True(Ui.WaitFor(Function() Ui.Shown(frm).Contains("RCV[4][ZZ 1]")))
                   Assert.Contains("RCV[9][ST MR0000]", Ui.Shown(frm))
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    ' The parser's rules: data formats, two words a value for .D/.L, the register windows.
    <Fact>
    Public Sub FormatsStepsAndWindows()
        ModKV_L20V.DoInitKeyence()
        G_KeyenceRDRegisterSHU = "DM" : G_KeyenceRDRegisterTopAdr = 100
        G_KeyenceWRRegisterSHU = "DM" : G_KeyenceWRRegisterTopAdr = 120
        Array.Clear(G_KeyenceRDRegister, 0, G_KeyenceRDRegister.Length)
        Array.Clear(G_KeyenceWRRegister, 0, G_KeyenceWRRegister.Length)
        ' Register arrays are 1-based, so index 1 is DM100 in the read window and DM120 in the
        ' write window.
        G_KeyenceRDRegister(1) = 1 : G_KeyenceRDRegister(2) = 2 : G_KeyenceRDRegister(3) = 3 : G_KeyenceRDRegister(4) = &HFFFF

        ' .D joins two words with the first as the high word: 1 and 2 give 65538, and 3 and 0xFFFF
        ' give 262143, padded to ten digits.
        Assert.Equal("0000065538 0000262143", ModKV_L20V.DoKeyenceAnalyzeCMD("RDS DM100.D 2"))
        Assert.Equal("FFFF", ModKV_L20V.DoKeyenceAnalyzeCMD("RD DM103.H"))
        ' DM132 holds no set value and EM100 is not mapped to the DM read window, so both read
        ' 00000.
        Assert.Equal("00000", ModKV_L20V.DoKeyenceAnalyzeCMD("RD DM132"))
        Assert.Equal("00000", ModKV_L20V.DoKeyenceAnalyzeCMD("RD EM100"))

        ' The same split runs in reverse and stores each 32-bit value as high word, then low word.
        Assert.Equal("OK", ModKV_L20V.DoKeyenceAnalyzeCMD("WRS DM120.D 2 65538 262143"))
        Assert.Equal({1, 2, 3, &HFFFF}, {G_KeyenceWRRegister(1), G_KeyenceWRRegister(2), G_KeyenceWRRegister(3), G_KeyenceWRRegister(4)})
        ' The DM136 and EM120 writes still answer OK but store nothing, as the next check shows.
        Assert.Equal("OK", ModKV_L20V.DoKeyenceAnalyzeCMD("WR DM136 9"))
        Assert.Equal("OK", ModKV_L20V.DoKeyenceAnalyzeCMD("WR EM120 9"))
        Assert.DoesNotContain(9, G_KeyenceWRRegister.Skip(1))
        Assert.Equal("E1", ModKV_L20V.DoKeyenceAnalyzeCMD("R"))

        ' signed and 32-bit values, bits cleared by 0, writes outside the window, unknown devices
        Assert.Equal({"-00001", "4294901760", "-0000065536"}, {ModKV_L20V.DoKeyenceAnalyzeCMD("RD DM103.S"), ModKV_L20V.DoKeyenceAnalyzeCMD("RD DM103.D"), ModKV_L20V.DoKeyenceAnalyzeCMD("RD DM103.L")})
        Assert.Equal("OK", ModKV_L20V.DoKeyenceAnalyzeCMD("WR DM122.D 4294967295"))
        Assert.Equal({&HFFFF, &HFFFF}, {G_KeyenceWRRegister(3), G_KeyenceWRRegister(4)})
        ModKV_L20V.DoKeyenceAnalyzeCMD("WR DM121.B 1")
        ModKV_L20V.DoKeyenceAnalyzeCMD("WR DM121.B 0")
        ModKV_L20V.DoKeyenceAnalyzeCMD("WR DM136.D 65539")
        ' Register 1, DM120, still holds the 1 from the earlier .D write.
        Assert.Equal(1, G_KeyenceWRRegister(1))
        Assert.Equal({"E1", "E1"}, {ModKV_L20V.DoKeyenceAnalyzeCMD("RD ZZ100"), ModKV_L20V.DoKeyenceAnalyzeCMD("WR DM120.X 1")})
    End Sub

End Class

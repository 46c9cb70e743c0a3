' MELSEC simulator on TCP (MC protocol 3E and 1E, binary), through the program's form and listener.
Public Class MelsecTests

    <Fact>
    Public Sub Simulator3E_ReadsEightScreenWordsAndShowsWrittenWords()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5111)
                   For i As Integer = 1 To 8
                       frm.Controls.Find("txtData" & i.ToString("000"), True)(0).Text = (i * 11).ToString()
                   Next
                   frm.txtData008.Text = "4660"
                   Using cli = Ui.StartListening(frm, 5111)
                       ' batch read of 8 words at D100: length field 2 + 16 = 18, end code 0, the 8 words
                       Assert.Equal("D00000FFFF03001200" & "0000" & "0B00160021002C00370042004D003412", _
                                    Ui.Hex(Ui.Exchange(cli, Ui.Bytes("500000FFFF03000C00100001040000640000A80800"))))
                       ' batch write of 3 words at D120
                       Assert.Equal("D00000FFFF030002000000", _
                                    Ui.Hex(Ui.Exchange(cli, Ui.Bytes("500000FFFF03001200100001140000780000A80300070008000900"))))
                   End Using
                   Assert.Equal({"7", "8", "9", "0"}, {frm.txtData101.Text, frm.txtData102.Text, frm.txtData103.Text, frm.txtData104.Text})
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    <Fact>
    Public Sub Simulator1E_ReadsAndWritesScreenWords()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(0, 5112)
                   frm.txtData001.Text = "101" : frm.txtData002.Text = "102" : frm.txtData003.Text = "103" : frm.txtData004.Text = "65535"
                   Using cli = Ui.StartListening(frm, 5112)
                       Assert.Equal("81006500660067" & "00FFFF", Ui.Hex(Ui.Exchange(cli, Ui.Bytes("01FF0A006400000020440400"))))
                       Assert.Equal("8300", Ui.Hex(Ui.Exchange(cli, Ui.Bytes("03FF0A00780000002044020005000600"))))
                       ' a request that arrives in two parts is answered once it is whole
                       Assert.Empty(Ui.Exchange(cli, Ui.Bytes("01FF0A0064"), 1000))
                       Assert.Equal("810065006600", Ui.Hex(Ui.Exchange(cli, Ui.Bytes("00000020440200"))))
                   End Using
                   Assert.Equal({"5", "6", "0"}, {frm.txtData101.Text, frm.txtData102.Text, frm.txtData103.Text})
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    <Fact>
    Public Sub UnknownFrameGetsNoReplyAndTheNextFrameIsAnswered()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5113)
                   Using cli = Ui.StartListening(frm, 5113)
                       Assert.Empty(Ui.Exchange(cli, Ui.Bytes("510000FFFF03000C00100001040000640000A80100"), 1000))
                       Assert.Contains("Recv:ER[21][510000FFFF03000C00100001040000640000A80100]", Ui.Shown(frm))
                       Assert.Equal("D00000FFFF030004000000" & "0000", Ui.Hex(Ui.Exchange(cli, Ui.Bytes("500000FFFF03000C00100001040000640000A80100"))))
                       ' a request that arrives in two parts is answered once it is whole
                       Assert.Empty(Ui.Exchange(cli, Ui.Bytes("500000FFFF03000C0010"), 1000))
                       Assert.Equal("D00000FFFF030004000000" & "0000", Ui.Hex(Ui.Exchange(cli, Ui.Bytes("0001040000640000A80100"))))
                   End Using
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

    ' The rules the simulator answers by: frame checks, the 32/16-word windows of one device.
    <Fact>
    Public Sub FrameChecksAndRegisterWindows()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(1, 5114)
                   Assert.Equal(-1, ModMELSECQ_3E.DoCheckIf3E(Ui.Bytes("500000FFFF0300"), 7))
                   Assert.Equal(-1, ModMELSECQ_3E.DoCheckIf3E(Ui.Bytes("500000FFFF03000C0010000104"), 13))
                   Assert.Equal(1, ModMELSECQ_3E.DoCheckIf3E(Ui.Bytes("D00000FFFF030002000000"), 11))
                   Assert.Equal(-99, ModMELSECQ_3E.DoCheckIf3E(Ui.Bytes("D40000FFFF030002000000"), 11))
                   Assert.Equal(-1, ModMELSECQ_1E.DoCheckIf1E(Ui.Bytes("03FF0A007800000020440200050006"), 15))
                   Assert.Equal(-1, ModMELSECQ_1E.DoCheckIf1E(Ui.Bytes("03FF0A007800000020440000" & "0500"), 14))
                   Assert.Equal(-99, ModMELSECQ_1E.DoCheckIf1E(Ui.Bytes("02FF0A006400000020440100"), 12))
                   ' the 1E read the program builds is one its simulator answers
                   Dim bytCmd() As Byte = Ui.Bytes(ModMELSECQ_1E.DoMELSECQ_1E_RetReadDCmd("D", 100, 2))
                   Assert.Equal(0, ModMELSECQ_1E.DoCheckIf1E(bytCmd, bytCmd.Length))

                   frm.txtData001.Text = "5" : frm.txtData032.Text = "7"
                   Using cli = Ui.StartListening(frm, 5114)
                       ' D131 is the last read word; D132 and W100 lie outside the window
                       Assert.Equal("D00000FFFF0300060000000700" & "0000", Ui.Hex(Ui.Exchange(cli, Ui.Bytes("500000FFFF03000C00100001040000830000A80200"))))
                       Assert.Equal("D00000FFFF030004000000" & "0000", Ui.Hex(Ui.Exchange(cli, Ui.Bytes("500000FFFF03000C00100001040000640000B40100"))))
                       ' writes past D135 or to another device are dropped
                       Ui.Exchange(cli, Ui.Bytes("500000FFFF03001000100001140000870000A80200" & "01000200"))
                       Ui.Exchange(cli, Ui.Bytes("500000FFFF03000E00100001140000780000B40100" & "0300"))
                       ' with the read register set to W200 (表示レジスタ設定), a read with W's code B4 answers the screen
                       frm.表示レジスタ設定ToolStripMenuItem.PerformClick()
                       frm.txtReadRegister.Text = "W" : frm.txtStartAdr.Text = "200" : frm.txtData002.Text = "14"
                       frm.表示レジスタ設定ToolStripMenuItem.PerformClick()
                       Assert.Equal("D00000FFFF030008000000" & "05000E000000", Ui.Hex(Ui.Exchange(cli, Ui.Bytes("500000FFFF03000C00100001040000C80000B40300"))))
                   End Using
                   Assert.Equal({"0", "0", "1"}, {frm.txtData101.Text, frm.txtData115.Text, frm.txtData116.Text})
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

End Class

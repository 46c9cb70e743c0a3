''' <summary>
''' Starts the main window with protocol 0 on port 5101. It checks what the start-up step fills in:
''' the title with version, MAC and address, the D100/D120 registers, and exactly three Patlite send
''' samples.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowShowsTitleRegistersAndSendList()
        Ui.Run(Sub()
                   Dim frm As FrmMain = Ui.StartMain(0, 5101)

                   Assert.StartsWith("PLCシミュレータ Ver.1.0.0", frm.Text)
                   Assert.Contains("MAC【", frm.Text)
                   Assert.Contains("[IP=127.0.0.1,PORT#=5101]", frm.Text)
                   Assert.Equal({"D", "100", "D", "120"}, {frm.txtReadRegister.Text, frm.txtStartAdr.Text, frm.txtWriteRegister.Text, frm.txtStartAdr2.Text})
                   Assert.Equal(3, frm.cmbSendData.Items.Count)
                   For Each o As Object In frm.cmbSendData.Items
                       Assert.Contains("(Patlite-", o.ToString())
                   Next
                   Ui.CloseMain(frm)
               End Sub)
    End Sub

End Class

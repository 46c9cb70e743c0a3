' Test helper: runs the program's main form as the program makes it (its My.Forms default
' instance, shown), each test on a thread of its own, since a default instance belongs to the
' thread that made it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Ui

    Public ReadOnly AppDir As String = KSPBAS1.KSPMyAppDir()

    Public Sub Run(ByVal body As Action)
        Dim exFail As Exception = Nothing
        Dim th As New Threading.Thread(Sub()
                                           Try
                                               body()
                                           Catch ex As Exception
                                               exFail = ex
                                           End Try
                                       End Sub)
        th.SetApartmentState(Threading.ApartmentState.STA)
        th.Start()
        th.Join()
        If exFail IsNot Nothing Then Throw New Exception(exFail.ToString())
    End Sub

    ' Pumps the form's messages until the condition holds; False after the timeout.
    Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal intMSec As Integer = 8000) As Boolean
        Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        While sw.ElapsedMilliseconds < intMSec
            Application.DoEvents()
            If cond() Then Return True
            Threading.Thread.Sleep(10)
        End While
        Return False
    End Function

    Public Sub Pump(ByVal intMSec As Integer)
        WaitFor(Function() False, intMSec)
    End Sub

    ' SIMULATION.INI as the settings dialog writes it: protocol, TCP/IP, listen port and PLC address.
    Public Sub WriteSimulationIni(ByVal intProtocol As Integer, ByVal intPort As Integer)
        IO.File.WriteAllText(IO.Path.Combine(AppDir, "SIMULATION.INI"), _
            "[PROTOCOLSELECT]" & vbLf & "PROTOCOL=" & intProtocol & vbLf & "[TCP/IP-COM]" & vbLf & "COMSELECT=0" & vbLf & _
            "[TCP/IP]" & vbLf & "LISTENPORT=" & intPort & vbLf & "PLCIPADR=127.0.0.1" & vbLf)
    End Sub

    ' Starts the main window with these settings and waits for its start-up step (the send list).
    Public Function StartMain(ByVal intProtocol As Integer, ByVal intPort As Integer) As FrmMain
        IO.File.Copy(IO.Path.Combine(AppDir, "..", "..", "..", "..", "src", "DEFAULTDEVICE.INI"), IO.Path.Combine(AppDir, "DEFAULTDEVICE.INI"), True)
        WriteSimulationIni(intProtocol, intPort)
        Return ShowMain()
    End Function

    ' Starts the main window with the settings as they are.
    Public Function ShowMain() As FrmMain
        Dim frm As FrmMain = Global.MILATIX.My.MyProject.Forms.FrmMain
        frm.Show()
        Assert.True(WaitFor(Function() frm.cmbSendData.Items.Count > 0), "start-up step did not run")
        Return frm
    End Function

    Public Sub CloseMain(ByVal frm As FrmMain)
        frm.Close()
        Pump(100)
    End Sub

    ' The lines shown in both log lists.
    Public Function Shown(ByVal frm As FrmMain) As String
        Dim sb As New Text.StringBuilder()
        For Each o As Object In frm.ListBox1.Items : sb.AppendLine(o.ToString()) : Next
        For Each o As Object In frm.ListBox2.Items : sb.AppendLine(o.ToString()) : Next
        Return sb.ToString()
    End Function

    ' Hex text of bytes, and bytes of hex text.
    Public Function Hex(ByVal bytData() As Byte) As String
        Return BitConverter.ToString(bytData).Replace("-", "")
    End Function

    Public Function Bytes(ByVal sHex As String) As Byte()
        Dim bytRet(sHex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytRet.Length - 1
            bytRet(i) = Convert.ToByte(sHex.Substring(i * 2, 2), 16)
        Next
        Return bytRet
    End Function

    ' Sends a request to the listening form and returns what it answers ("" when nothing comes).
    Public Function Exchange(ByVal cli As Net.Sockets.TcpClient, ByVal bytReq() As Byte, Optional ByVal intMSec As Integer = 3000) As Byte()
        cli.GetStream().Write(bytReq, 0, bytReq.Length)
        WaitFor(Function() cli.Available > 0, intMSec)
        Pump(200)
        Dim bytRes(cli.Available - 1) As Byte
        If bytRes.Length > 0 Then cli.GetStream().Read(bytRes, 0, bytRes.Length)
        Return bytRes
    End Function

    ' Starts the form's listener (開始) and connects a client to it.
    Public Function StartListening(ByVal frm As FrmMain, ByVal intPort As Integer) As Net.Sockets.TcpClient
        frm.btnStart.PerformClick()
        Return New Net.Sockets.TcpClient("127.0.0.1", intPort)
    End Function

    ' Answers each dialog of Windows Forms' own (message box, file dialog) that shows while the
    ' action runs with its accept button, and returns their captions.
    Public Function AcceptDialogsDuring(ByVal act As Action) As List(Of String)
        Dim lstCaption As New List(Of String)
        Dim tmr As New Timer() With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If f.GetType().Namespace.StartsWith("System.Windows.Forms") AndAlso f.Visible Then
                                         lstCaption.Add(f.Text)
                                         f.AcceptButton.PerformClick()
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        act()
        Pump(400)
        tmr.Stop()
        Return lstCaption
    End Function

End Module

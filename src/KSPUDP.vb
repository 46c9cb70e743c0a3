''' <summary>
''' リモートモードのUDP受信。受信した各データグラムを文字列としてキューに貯める。
''' </summary>
Module KSPUDP

    Private Loc_objUdp As System.Net.Sockets.UdpClient = Nothing
    Private Loc_RecvQueue As New Queue(Of String)

    Public Sub KSPUDP_RecvAsync()
        ' The client binds to G_CLient1PortNo and is itself passed as the async state, so the
        ' callback needs no shared field.
        Loc_objUdp = New System.Net.Sockets.UdpClient(G_CLient1PortNo)
        Loc_objUdp.BeginReceive(AddressOf KSPUDP_Received, Loc_objUdp)
    End Sub

    Private Sub KSPUDP_Received(ByVal ar As IAsyncResult)
        Dim objUdp As System.Net.Sockets.UdpClient = CType(ar.AsyncState, System.Net.Sockets.UdpClient)
        Dim objRemote As System.Net.IPEndPoint = Nothing
        Try
            Dim bytRecv() As Byte = objUdp.EndReceive(ar, objRemote)
            SyncLock Loc_RecvQueue
                ' Each datagram becomes one queue entry decoded with Encoding.Default; the lock
                ' pairs with the one in KSPUDP_GetRecvData.
                Loc_RecvQueue.Enqueue(System.Text.Encoding.Default.GetString(bytRecv))
            End SyncLock
            ' Receiving is re-armed after every datagram; once KSPUDP_Close closes the client,
            ' EndReceive throws and the loop ends in the catch.
            objUdp.BeginReceive(AddressOf KSPUDP_Received, objUdp)
        Catch ex As Exception
            '閉じられた
        End Try
    End Sub

    '一番古い受信文字列、なければ ""
    Public Function KSPUDP_GetRecvData() As String
        SyncLock Loc_RecvQueue
            If Loc_RecvQueue.Count < 1 Then Return ""
            Return Loc_RecvQueue.Dequeue()
        End SyncLock
    End Function

    Public Sub KSPUDP_Close()
        If Loc_objUdp Is Nothing Then Exit Sub
        Loc_objUdp.Close()
        Loc_objUdp = Nothing
    End Sub

End Module

''' <summary>
''' Collects the hardware addresses of non-loopback adapters into a 1-based array and writes them to
''' files in a given folder. KSPGetMacAddr must run first, since KSPDoRetSelectedMACADR and
''' KSPSaveMacAddress read the array and count it fills.
''' </summary>
Module KSP_MACADR

    ''' <summary>
    ''' このPCのアダプタのMACアドレス "XX-XX-XX-XX-XX-XX"（1から KSD_MACADRESS_Cnt まで）
    ''' </summary>
    Public KSD_MACADRESS() As String = New String() {""}
    Public KSD_MACADRESS_Cnt As Integer = 0

    Public Function KSPGetMacAddr() As String
        Dim lstMac As New List(Of String)
        For Each objNic As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            If objNic.NetworkInterfaceType = System.Net.NetworkInformation.NetworkInterfaceType.Loopback Then Continue For
            Dim bytMac() As Byte = objNic.GetPhysicalAddress().GetAddressBytes()
            ' Adapters reporting an empty physical address are skipped.
            If bytMac.Length = 0 Then Continue For
            lstMac.Add(BitConverter.ToString(bytMac))
        Next
        ' The empty entry at index 0 makes the array 1-based.
        lstMac.Insert(0, "")
        KSD_MACADRESS = lstMac.ToArray()
        KSD_MACADRESS_Cnt = lstMac.Count - 1
        Return KSPDoRetSelectedMACADR(0)
    End Function

    '(intIx+1)番目のアドレス、なければ ""
    Public Function KSPDoRetSelectedMACADR(ByVal intIx As Integer) As String
        ' intIx is 0-based: 0 returns element 1, and with no adapters the count is 0, so every
        ' index returns an empty string.
        If intIx < 0 Or intIx >= KSD_MACADRESS_Cnt Then Return ""
        Return KSD_MACADRESS(intIx + 1)
    End Function

    Public Sub KSPSaveMacAddress(ByVal sDir As String)
        Dim sLines(KSD_MACADRESS_Cnt - 1) As String
        Array.Copy(KSD_MACADRESS, 1, sLines, 0, KSD_MACADRESS_Cnt)
        System.IO.File.WriteAllLines(sDir & "\MACADR.TXT", sLines)
    End Sub

    Public Sub KSPSaveCryptHexMacAddress(ByVal sDir As String, ByVal sHex As String)
        System.IO.File.WriteAllText(sDir & "\" & GC_AESMAC_FILENAME, sHex)
    End Sub

End Module

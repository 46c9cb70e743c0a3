' Builds MC protocol binary request frames as hex text for 3E or 4E, using the header from
' DoRetHEAD and the device and byte-order helpers of ModMELSECQCommon. It covers word and bit
' batch reads, word batch writes, single-point bit writes and a fixed read of the B area.
Option Strict Off
Option Explicit On

Module ModNTTLAB
    ''' <summary>
    ''' Fixed read window for DoCALTEVEXRetPLCCommand_ReadB: 800 points of B starting at 512.
    ''' </summary>
    Public G_CALTEVEX_PLCBADR_START As Integer = 512
    Public G_CALTEVEX_PLCBLEN As Integer = 800

    Public Function DoCALTEVEXRetPLCCommand_ReadB() As String
        Return DoRetPLCComand_ReadDevice("B", G_CALTEVEX_PLCBADR_START, G_CALTEVEX_PLCBLEN)
    End Function

    Public Function DoRetPLCComand_ReadDevice(ByVal sKIGOU As String, ByVal intAdr As Integer, ByVal intReadLen As Integer) As String
        Dim sCMD As String
        Dim sDATA As String
        Dim strDevNo As String
        Dim DEVCODE As String
        ' Only the low word of the address is sent, low byte first and followed by a fixed 00
        ' byte; the device code comes from DoRetPLCDeviceCode_BinHex.
        strDevNo = DoRetHex4(intAdr)
        sDATA = DoRetHex4LittleEndian(intReadLen)
        DEVCODE = DoRetPLCDeviceCode_BinHex(sKIGOU)
        ' The 0C00 length field counts the 12 bytes after it: six fixed bytes, three address
        ' bytes, one device byte and the two-byte point count.
        sCMD = DoRetHEAD() & "00FFFF03000C00010001040000" & _
                               DoRetBINMODEPLCDATA_1WORD(strDevNo) & "00" & _
                               DEVCODE & sDATA
        Return sCMD
    End Function

    Public Function DoRetPLCComand_Write(ByVal sKIGOU As String, ByVal intAdr As Integer, ByVal intDataNum As Integer, ByRef intData() As Integer) As String
        Dim sCMD As String
        Dim i As Integer
        Dim sDATA As String
        Dim strDevNo As String
        Dim DEVCODE As String
        strDevNo = DoRetHex4(intAdr)
        sDATA = DoRetHex4LittleEndian(intDataNum)
        DEVCODE = DoRetPLCDeviceCode_BinHex(sKIGOU)
        ' The length grows by two bytes per data word, so three words give 18, sent as 1200.
        sCMD = DoRetHEAD() & "00FFFF0300" & DoRetHex4LittleEndian(12 + intDataNum * 2) & "100001140000" & _
                               DoRetBINMODEPLCDATA_1WORD(strDevNo) & "00" & _
                               DEVCODE & sDATA
        For i = 0 To intDataNum - 1
            sCMD = sCMD & DoRetHex4LittleEndian(intData(i))

        Next
        Return sCMD
    End Function

    'ビット単位の一括読出し（サブコマンド0100）
    Public Function DoRetPLCComand_BitReadDevice(ByVal sKIGOU As String, ByVal intAdr As Integer, ByVal intReadLen As Integer) As String
        Dim sCMD As String
        sCMD = DoRetHEAD() & "00FFFF03000C00010001040100" & _
                               DoRetBINMODEPLCDATA_1WORD(DoRetHex4(intAdr)) & "00" & _
                               DoRetPLCDeviceCode_BinHex(sKIGOU) & DoRetHex4LittleEndian(intReadLen)
        Return sCMD
    End Function

    'ビット単位の一括書込み（サブコマンド0100）1点 ON="10" OFF="00"
    Public Function DoRetPLCComand_BitWrite(ByVal sKIGOU As String, ByVal intAdr As Integer, ByVal intONOFF As Integer) As String
        Dim sCMD As String
        Dim sDATA As String = "00"
        If intONOFF <> 0 Then sDATA = "10"
        ' One point is written, so the length is 13 and the single data byte is 10 for ON and 00
        ' for OFF.
        sCMD = DoRetHEAD() & "00FFFF0300" & DoRetHex4LittleEndian(12 + 1) & "100001140100" & _
                               DoRetBINMODEPLCDATA_1WORD(DoRetHex4(intAdr)) & "00" & _
                               DoRetPLCDeviceCode_BinHex(sKIGOU) & DoRetHex4LittleEndian(1) & sDATA
        Return sCMD
    End Function

End Module

' Holds the shared communication settings for the PLC simulation: the protocol name list, the
' selected protocol code, TCP and serial parameters, a simulation code and a table of display
' device definitions. DoInitPLCSimulation sets these up in a fixed order. It fills the protocol
' names, allocates the device memory arrays, loads device names and start numbers from
' DEFAULTDEVICE.INI, runs protocol setup and COM port discovery, reads link settings from
' SIMULATION.INI, and finally runs the auto data setup. Each INI reader has a writer for the same
' keys, and DoRetCurrentCommSet4Disp turns the active link settings into a one-line summary.
Option Strict On
Option Explicit On

Module ModPLCSimulation
    
    Private Loc_TCPOpenFlag As Integer
    Private Loc_SendIP As String
    Private Loc_SendPortNo As Integer

    Public Const GC_DORTATRO_READREG As String = "D "
    Public Const GC_DORTATRO_READADR As Integer = 100
    Public Const GC_DORTATRO_WRITADR As Integer = 120
    Public Const GC_DORTATRO_READLEN As Integer = 12
    Public Const GC_CALTEVEX_READREG As String = "B "
    Public Const GC_PRILENOR_READADR As Integer = 512
    Public Const GC_CALTEVEX_WRITADR As Integer = 100
    ''' <summary>
    ''' Upper bounds used to ReDim each device's read and write data arrays. With VB bounds this
    ''' gives 33 and 17 elements, and the init loops use indices 1 up to the bound.
    ''' </summary>
    Public Const GC_PLCMEMR_NUM As Integer = 32
    Public Const GC_PLCMEMW_NUM As Integer = 16
    ''' <summary>
    ''' One display slot: a read device and a write device, each with a name, a code, a start number
    ''' and a data array. Names and start numbers come from DEFAULTDEVICE.INI, and the arrays are
    ''' sized by DoInitPLCMemoryArea.
    ''' </summary>
    Public Structure TSTRUCT_DISPDEVICE
        Dim sDevRD As String
        Dim intDevCodeRD As Integer
        Dim intStartDevNoRD As Integer
        Dim intPLCMEMRD_Data() As Integer
        Dim sDevWR As String
        Dim intDevCodeWR As Integer
        Dim intStartDevNoWR As Integer
        Dim intPLCMEMWR_Data() As Integer
    End Structure
    Public Const GC_MCPROTOCOL_NAME1E As String = "MELSEC MCプロトコル(1E)"
    Public Const GC_MCPROTOCOL_NAME3E As String = "MELSEC MCプロトコル(3E)"
    Public Const GC_MCPROTOCOL_NAME4E As String = "MELSEC MCプロトコル(4E)"
    Public Const GC_KYPROTOCOL_NAME As String = "KEYENCEプロトコル"
    ''' <summary>
    ''' G_Protocol gets six slots (0 to 5), but DoInitPLCSimulation fills only 1 to 4. Each name
    ''' therefore sits one index above its protocol code: GC_MCPROTOCOL_3E = 1 is named by
    ''' G_Protocol(2).
    ''' </summary>
    Public GC_ProtocolMaxCnt As Integer = 5
    Public G_Protocol(GC_ProtocolMaxCnt) As String
    Public G_ProtocolCnt As Integer = 0
    Public G_ConnectRS232C_Port As String = "COM1"
    Public G_RS232CBaudRate As Integer = 115200
    Public G_RS232CDataBits As Integer = 8
    ''' <summary>
    ''' Parity 1 is shown as Odd, 2 as Even and anything else as None. Stop bits 1, 2 and 3 are
    ''' shown as One, Two and OnePointFive, and any other value as None.
    ''' </summary>
    Public G_RS232CParity As Integer = 2
    Public G_RS232CStopBits As Integer = 1
    ''' <summary>
    ''' One-character control strings: STX 0x02, ETX 0x03, CR 0x0D and LF 0x0A.
    ''' </summary>
    Public STX As String = Microsoft.VisualBasic.ChrW(&H2)
    Public ETX As String = Microsoft.VisualBasic.ChrW(&H3)
    Public G_CR As String = Microsoft.VisualBasic.ChrW(&HD)
    Public G_LF As String = Microsoft.VisualBasic.ChrW(&HA)
    Public G_IF_FrmKeyenceSndCmd As Boolean = False
    ''' <summary>
    ''' A value of 0 makes the summary show the TCP/IP settings, and any other value shows the
    ''' serial settings. It is loaded from and saved to the TCP/IP-COM section.
    ''' </summary>
    Public G_TCP As Integer = 0

    ''' <summary>
    ''' Slot count for G_DispDeviceDef. The array has indices 0 to 4, and every loop here uses 1 to
    ''' 4, matching sections PROTOCOL01 to PROTOCOL04.
    ''' </summary>
    Public GC_DISPDEVICEDEFCnt As Integer = 4
    Public G_DispDeviceDef(GC_DISPDEVICEDEFCnt) As TSTRUCT_DISPDEVICE
    ''' <summary>
    ''' Module fields are initialized in declaration order, and the protocol codes below are fields,
    ''' not constants. This line therefore takes the default 0 of GC_MCPROTOCOL_1E before that
    ''' field's own initializer runs, so changing GC_MCPROTOCOL_1E would not change this starting
    ''' value.
    ''' </summary>
    Public G_PROTOCOLSelect As Integer = GC_MCPROTOCOL_1E
    Public GC_MCPROTOCOL_1E As Integer = 0
    Public GC_MCPROTOCOL_3E As Integer = 1
    Public GC_MCPROTOCOL_4E As Integer = 2
    Public GC_KYPROTOCOL_KEYENCE As Integer = 3

    ''' <summary>
    ''' 99 means no simulation override. Any other value read from the INI can force the protocol to
    ''' 3E in DoRS232CInitDefault.
    ''' </summary>
    Public G_SimulationCode As Integer = 99

    ''' <summary>
    ''' Device memory arrays are allocated before DoReadDispDeviceInf runs, and that routine only
    ''' sets names and start numbers, so the arrays stay in place. SIMULATION.INI is read after the
    ''' protocol and COM port setup calls. Any of those calls that read G_PROTOCOLSelect or the
    ''' serial fields therefore see the starting values, not the INI values.
    ''' </summary>
    Public Sub DoInitPLCSimulation()
        G_Protocol(1) = GC_MCPROTOCOL_NAME1E
        G_Protocol(2) = GC_MCPROTOCOL_NAME3E
        G_Protocol(3) = GC_MCPROTOCOL_NAME4E
        G_Protocol(4) = GC_KYPROTOCOL_NAME

        G_ProtocolCnt = 4

        DoInitPLCMemoryArea()

        DoReadDispDeviceInf()

        Call ModMELSECQCommon.DoInitMelsecProtocol()
        Call ModKV_L20V.DoInitKeyence()

        Call KSPCOMPort.KSPGetCOMPort()

        Call DoRS232CInit()

        Call ModAutoData.DoInitAutoData()
    End Sub

    ''' <summary>
    ''' Allocates and zeroes the read and write data arrays of slots 1 to 4, and blanks their device
    ''' names and start numbers.
    ''' </summary>
    Private Sub DoInitPLCMemoryArea()
        For intCnt As Integer = 1 To GC_DISPDEVICEDEFCnt
            With G_DispDeviceDef(intCnt)
                .sDevRD = ""
                .intDevCodeRD = 0
                .intStartDevNoRD = 0
                ReDim .intPLCMEMRD_Data(GC_PLCMEMR_NUM)
                .sDevWR = ""
                .intStartDevNoWR = 0
                .intStartDevNoWR = 0
                ReDim .intPLCMEMWR_Data(GC_PLCMEMW_NUM)
            End With
        Next

        For intCnt1 As Integer = 1 To GC_DISPDEVICEDEFCnt
            With G_DispDeviceDef(intCnt1)
                For intCnt2 As Integer = 1 To GC_PLCMEMR_NUM
                    .intPLCMEMRD_Data(intCnt2) = 0
                Next
                For intCnt2 As Integer = 1 To GC_PLCMEMW_NUM
                    .intPLCMEMWR_Data(intCnt2) = 0
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Despite its name, this loads every link setting, not only the serial ones, by delegating to
    ''' DoRS232CInitDefault.
    ''' </summary>
    Public Sub DoRS232CInit()
        Call DoRS232CInitDefault()
    End Sub

    ''' <summary>
    ''' Reads SIMULATION.INI under G_MyPath. Each read passes the current global as the default, so
    ''' a missing key leaves that value unchanged. Numeric keys go through Val and then CInt: text
    ''' such as 12abc becomes 12, and non-numeric text becomes 0.
    ''' </summary>
    Private Sub DoRS232CInitDefault()
        Dim strFilePath As String
        Dim strRegKey As String

        strFilePath = G_MyPath & "\SIMULATION.INI"

        strRegKey = "PROTOCOLSELECT"

        G_PROTOCOLSelect = CInt(Val(KSPDoGetIniString2(strRegKey, "PROTOCOL", G_PROTOCOLSelect.ToString(), strFilePath)))

        strRegKey = "TCP/IP-COM"

        G_TCP = CInt(Val(KSPDoGetIniString2(strRegKey, "COMSELECT", G_TCP.ToString(), strFilePath)))

        strRegKey = "TCP/IP"

        G_CLient1PortNo = CInt(Val(KSPDoGetIniString2(strRegKey, "LISTENPORT", G_CLient1PortNo.ToString(), strFilePath)))

        G_PLC_IPADR = KSPDoGetIniString2(strRegKey, "PLCIPADR", G_PLC_IPADR, strFilePath)

        strRegKey = "RS232C"

        G_ConnectRS232C_Port = KSPDoGetIniString2(strRegKey, "COMPORT", G_ConnectRS232C_Port, strFilePath)

        G_RS232CBaudRate = CInt(Val(KSPDoGetIniString2(strRegKey, "BAUDRATE", G_RS232CBaudRate.ToString(), strFilePath)))

        G_RS232CDataBits = CInt(Val(KSPDoGetIniString2(strRegKey, "DATALEN", G_RS232CDataBits.ToString(), strFilePath)))

        G_RS232CParity = CInt(Val(KSPDoGetIniString2(strRegKey, "PARITY", G_RS232CParity.ToString(), strFilePath)))

        G_RS232CStopBits = CInt(Val(KSPDoGetIniString2(strRegKey, "STOPBIT", G_RS232CStopBits.ToString(), strFilePath)))

        strRegKey = "SIMULATION"

        G_SimulationCode = CInt(Val(KSPDoGetIniString2(strRegKey, "CODE", G_SimulationCode.ToString(), strFilePath)))

        ' Simulation code override: when CODE is not 99 and differs from PROTOCOL, the protocol is
        ' forced to 3E. For example, CODE=0 with PROTOCOL=3 gives 1, while CODE=3 with PROTOCOL=3
        ' keeps 3.
        If (G_SimulationCode <> 99) Then
            If (G_SimulationCode <> G_PROTOCOLSelect) Then
                G_PROTOCOLSelect = GC_MCPROTOCOL_3E
            End If
        End If

    End Sub

    ''' <summary>
    ''' Saves only the PLC IP address, to the TCP/IP section.
    ''' </summary>
    Public Sub DoSetInitValue2()
        Dim strFilePath As String
        Dim strRegKey As String

        strFilePath = G_MyPath & "\SIMULATION.INI"

        strRegKey = "TCP/IP"

        Call KSPDoSetIniString(strRegKey, "PLCIPADR", G_PLC_IPADR, strFilePath)
    End Sub

    ''' <summary>
    ''' Saves the protocol, link type, listen port and serial settings. The PLC IP address and the
    ''' simulation CODE are not written here, so the file keeps whatever values it already had for
    ''' them.
    ''' </summary>
    Public Sub DoSetIniValue()
        Dim strFilePath As String
        Dim strRegKey As String

        strFilePath = G_MyPath & "\SIMULATION.INI"

        strRegKey = "PROTOCOLSELECT"

        Call KSPDoSetIniString(strRegKey, "PROTOCOL", G_PROTOCOLSelect.ToString(), strFilePath)

        strRegKey = "TCP/IP-COM"

        Call KSPDoSetIniString(strRegKey, "COMSELECT", G_TCP.ToString(), strFilePath)

        strRegKey = "TCP/IP"

        Call KSPDoSetIniString(strRegKey, "LISTENPORT", G_CLient1PortNo.ToString(), strFilePath)

        strRegKey = "RS232C"

        Call KSPDoSetIniString(strRegKey, "COMPORT", G_ConnectRS232C_Port, strFilePath)

        Call KSPDoSetIniString(strRegKey, "BAUDRATE", G_RS232CBaudRate.ToString(), strFilePath)
        Call KSPDoSetIniString(strRegKey, "DATALEN", G_RS232CDataBits.ToString(), strFilePath)
        Call KSPDoSetIniString(strRegKey, "PARITY", G_RS232CParity.ToString(), strFilePath)
        Call KSPDoSetIniString(strRegKey, "STOPBIT", G_RS232CStopBits.ToString(), strFilePath)
    End Sub

    ''' <summary>
    ''' Loads read and write device names and start numbers for slots 1 to 4 from sections
    ''' PROTOCOL01 to PROTOCOL04 of DEFAULTDEVICE.INI. The fields are blanked first, so a missing
    ''' key yields an empty name or 0 rather than an earlier value.
    ''' </summary>
    Public Sub DoReadDispDeviceInf()
        Dim strFilePath As String
        Dim strRegKey As String

        strFilePath = G_MyPath & "\DEFAULTDEVICE.INI"

        For intCnt As Integer = 1 To GC_DISPDEVICEDEFCnt
            With G_DispDeviceDef(intCnt)
                .sDevRD = ""
                .intStartDevNoRD = 0
                .sDevWR = ""
                .intStartDevNoWR = 0
            End With
        Next

        For intCnt As Integer = 1 To GC_DISPDEVICEDEFCnt
            strRegKey = "PROTOCOL" & intCnt.ToString("00")

            With G_DispDeviceDef(intCnt)
                .sDevRD = KSPDoGetIniString2(strRegKey, "RDDEVICE", .sDevRD, strFilePath)
                .intStartDevNoRD = CInt(Val(KSPDoGetIniString2(strRegKey, "RDDEVICENO", .intStartDevNoRD.ToString(), strFilePath)))

                .sDevWR = KSPDoGetIniString2(strRegKey, "WRDEVICE", .sDevWR, strFilePath)
                .intStartDevNoWR = CInt(Val(KSPDoGetIniString2(strRegKey, "WRDEVICENO", .intStartDevNoWR.ToString(), strFilePath)))
            End With

        Next

    End Sub

    ''' <summary>
    ''' Writes the same four keys per slot that DoReadDispDeviceInf reads. Device codes and data
    ''' arrays are not stored.
    ''' </summary>
    Public Sub DoWriteDispDeviceInf()
        Dim strFilePath As String
        Dim strRegKey As String

        strFilePath = G_MyPath & "\DEFAULTDEVICE.INI"

        For intCnt As Integer = 1 To GC_DISPDEVICEDEFCnt
            strRegKey = "PROTOCOL" & intCnt.ToString("00")

            With G_DispDeviceDef(intCnt)
                Call KSPDoSetIniString(strRegKey, "RDDEVICE", .sDevRD, strFilePath)
                Call KSPDoSetIniString(strRegKey, "RDDEVICENO", .intStartDevNoRD.ToString(), strFilePath)

                Call KSPDoSetIniString(strRegKey, "WRDEVICE", .sDevWR, strFilePath)
                Call KSPDoSetIniString(strRegKey, "WRDEVICENO", .intStartDevNoWR.ToString(), strFilePath)
            End With

        Next
    End Sub

    ''' <summary>
    ''' Builds the link summary according to G_TCP. With the default serial values it returns
    ''' (COMPort=COM1,Baud=115200,Data=8,Parity=Even,Stop=One). With G_TCP = 0 it returns
    ''' (IP=...,Port#=...), built from the PLC address and the listen port.
    ''' </summary>
    Public Function DoRetCurrentCommSet4Disp() As String
        Dim strWork As String = ""

        If (G_TCP = 0) Then
            strWork = strWork & "IP=" & G_PLC_IPADR
            strWork = strWork & ",Port#=" & G_CLient1PortNo.ToString()
        Else
            strWork = strWork & "COMPort=" & G_ConnectRS232C_Port
            strWork = strWork & ",Baud=" & G_RS232CBaudRate.ToString()
            strWork = strWork & ",Data=" & G_RS232CDataBits.ToString()

            Select Case G_RS232CParity
                Case 1
                    strWork = strWork & ",Parity=Odd"
                Case 2
                    strWork = strWork & ",Parity=Even"
                Case Else
                    strWork = strWork & ",Parity=None"
            End Select

            Select Case G_RS232CStopBits
                Case 1
                    strWork = strWork & ",Stop=One"
                Case 2
                    strWork = strWork & ",Stop=Two"
                Case 3
                    strWork = strWork & ",Stop=OnePointFive"
                Case Else
                    strWork = strWork & ",Stop=None"
            End Select
        End If

        Return "(" & strWork & ")"
    End Function
End Module

' Decides whether the program runs licensed or as a trial. DoLicenceInit reads the encrypted LIC
' value from LIC.INI and has the external crypt executable turn it into a string: the first 17
' characters become G_LicensedMAC and any trailing digits become G_LicensedNo. DoLicenseCheck then
' looks for that MAC in the KSD_MACADRESS list and tests G_LicensedNo as a bit set of application
' numbers. The results live in shared module fields (G_HaveLicense, G_HaveMailLicense,
' G_LicensedMAC) that the function gates and the title-bar text read, so DoLicenceInit must run
' before DoLicenseCheck, and both before those gates. Separate ITEM keys turn on per-option flags
' by comparing a decrypted value with the selected MAC plus an ITEM number. Option Strict Off lets
' Val's Double and And's Integer be used directly as Integer and Boolean.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports System.String
Imports Microsoft.VisualBasic


Module ModLicense


    ''' <summary>
    ''' Trial cutoff: DoLicenseDOFUNCCHECK and DoLicenseCANDOFUNC compare Val(KSPToday2()) with this
    ''' number and let unlicensed callers through only while that value is below it.
    ''' </summary>
    Private Const C_LIMIT_FOR_TRIALVER As Integer = 20190531

    Public Const GC_LIC_INIFILE As String = "LIC.INI"
    ''' <summary>
    ''' DoDEBUGSaveLicIniMAC writes every decrypted licence string into this file under section MAC,
    ''' key MACnn, overwriting the previous value on each DoLicenceInit.
    ''' </summary>
    Public Const GC_LIC_INIFILE_ForCHECK As String = "MAC.INI"

    ''' <summary>
    ''' DoDecryptMAC and DoCryptMAC resolve this against G_MyPath, run it with redirected output and
    ''' take its trimmed standard output as their result.
    ''' </summary>
    Private Const C_CRYPT_PROCESS As String = "CryptDeCrypt32.exe"

    '********************************************************************************************************
    Public Const GC_LICENSEMINLEN As Integer = 17     '17:MACADR(12)+:+9999(4)
    Public Const GC_AESMAC_FILENAME As String = "MAC.TXT"
    ''' <summary>
    ''' DoLicenseCheck_CheckMAC sets this to 1 on a MAC match, and
    ''' DoLicenseCheck_RetLicenceExistFlag then keeps or clears it. Any nonzero value skips the
    ''' trial test and drops the trial mark from the title bar.
    ''' </summary>
    Public G_HaveLicense As Integer = 0
    ''' <summary>
    ''' Only DoLicenseCheck_RetLicenceExistFlag sets this, to 1 when the mail bit is present;
    ''' nothing in this module sets it back to 0.
    ''' </summary>
    Public G_HaveMailLicense As Integer = 0

    Public GC_NOLICENSE_MSG As String = ("試用期限が過ぎているため実行できません。")

    Public G_TrialVer_Msg As String = "【試用版】"
    Public G_TrialVer_Msg2 As String = "【試用版】期限切れです。"

    ''' <summary>
    ''' Filled by DoLicenceInitOption: 1 only when ITEM1 decrypts to the selected MAC followed by
    ''' ITEM01, otherwise 0.
    ''' </summary>
    Public G_LastDayAutoRecvOPTION1 As Integer = 0
    ''' <summary>
    ''' Same rule as the option above, but for ITEM2 and the suffix ITEM02.
    ''' </summary>
    Public G_LastMonAutoRecvOPTION2 As Integer = 0

    ''' <summary>
    ''' Encrypted licence text from key LIC of section SYSTEM in LIC.INI. Its current value is
    ''' passed as the default, so a missing key leaves it unchanged.
    ''' </summary>
    Public G_Lic As String = ""
    ''' <summary>
    ''' First GC_LICENSEMINLEN characters of the decrypted licence. Empty means no licence, and
    ''' DoLicenseCheck blanks it whenever the check fails.
    ''' </summary>
    Public G_LicensedMAC As String = ""
    Public G_LicensedMAC_BACKUP As String = ""   'ショートカットで CALL したとき G_LicMAC が覆い隠されるため
    ''' <summary>
    ''' Parsed from the characters after the first 17 of the decrypted licence and tested as a bit
    ''' set; any value below GC_APPLI_LICENSE_BASENO grants nothing.
    ''' </summary>
    Public G_LicensedNo As Integer = 0


    '-----------------------------------------------------------------------------------------------------------------------
    Public GC_LICENSE_BUNRUI1 As Integer = 1       ' CAN NOT LICENSE
    Public GC_LICENSE_BUNRUI5 As Integer = 5       ' S.T.A. LICENSE

    ''' <summary>
    ''' Once the trial has run out, this is the only category for which the function gates return 0;
    ''' BUNRUI1 and BUNRUI5 get -1 like any other value.
    ''' </summary>
    Public GC_LICENSE_BUNRUI9 As Integer = 9
    '-----------------------------------------------------------------------------------------------------------------------
    '2017

    Public GC_APPLI_LICENSE_BASENO As Integer = 5000
    ''' <summary>
    ''' Each number is the base 5000 plus one power of two, so subtracting the base leaves a single
    ''' bit: 01ECS 1, 02DMV 2, 03ECV 4 and so on up to 11Resv05 1024, with 13MAIL 4096. A licence
    ''' number can add several bits, e.g. 5003 = 5000 + 1 + 2 grants 01ECS and 02DMV. Exactly 5000
    ''' (AL) grants every number.
    ''' </summary>
    Public GC_APPLI_LICENSE_AL As Integer = 5000
    Public GC_APPLI_LICENSE_01ECS As Integer = 5001
    Public GC_APPLI_LICENSE_02DMV As Integer = 5002
    Public GC_APPLI_LICENSE_03ECV As Integer = 5004
    Public GC_APPLI_LICENSE_04ARD As Integer = 5008
    Public GC_APPLI_LICENSE_05NTM As Integer = 5016
    Public GC_APPLI_LICENSE_06PLS As Integer = 5032    'PLS
    Public GC_APPLI_LICENSE_07ESM As Integer = 5064    'ESM
    Public GC_APPLI_LICENSE_08ESE As Integer = 5128    'ESE
    Public GC_APPLI_LICENSE_09EKP As Integer = 5256    'EKP
    Public GC_APPLI_LICENSE_10Resv04 As Integer = 5512 'Resv04
    Public GC_APPLI_LICENSE_11Resv05 As Integer = 6024 'Resv05
    Public GC_APPLI_LICENSE_13MAIL As Integer = 9096      'MAIL

    '-----------------------------------------------------------------------------------------------------------------
    Public GC_LICENSE_NONMSGBOX As Integer = 0
    Public GC_LICENSE_USEMSGBOX As Integer = 1
    ''' <summary>
    ''' DoLicenceInit sets this back to GC_LICENSE_USEMSGBOX.
    ''' </summary>
    Public G_License_UseMsgBox_FLag As Integer = GC_LICENSE_USEMSGBOX

    '**************************************************************************************************************
    Public Sub DoLicenceInit()
        '****************************************************************
        Call DoLicenceInitDefault()

        ' Reset before decrypting so that an early Exit Sub on a short result leaves no licence.
        ' G_LicensedNo is not reset, so it keeps any earlier value when the result is too short or
        ' exactly 17 characters.
        G_License_UseMsgBox_FLag = GC_LICENSE_USEMSGBOX
        G_LicensedMAC = ""
        G_LicensedMAC_BACKUP = ""
        G_HaveLicense = 0

        Dim sDecryptMAC As String
        ' G_Lic must already hold the value DoLicenceInitDefault just loaded. An empty G_Lic
        ' returns an empty string without starting the crypt process.
        sDecryptMAC = DoDecryptMAC(G_Lic)
        Call DoDEBUGSaveLicIniMAC(sDecryptMAC)


        ' Three cases by length: under 17 means no licence; exactly 17 sets only the MAC; longer
        ' sets the MAC from the first 17 characters and the number from the rest.
        If sDecryptMAC.Length < GC_LICENSEMINLEN Then
            G_LicensedMAC = ""
            Exit Sub
        ElseIf sDecryptMAC.Length = GC_LICENSEMINLEN Then
            G_LicensedMAC = sDecryptMAC
        Else

            G_LicensedMAC = sDecryptMAC.Substring(0, GC_LICENSEMINLEN)
            ' Only 1 to 4 trailing characters are parsed, e.g. a 21-character result ending in
            ' 5003 gives 5003. Results of 22 or more characters give 0, which counts as no
            ' application licence. Val stops at the first non-numeric character.
            If sDecryptMAC.Length <= (GC_LICENSEMINLEN + 4) Then
                G_LicensedNo = Val(sDecryptMAC.Substring(GC_LICENSEMINLEN, sDecryptMAC.Length - GC_LICENSEMINLEN))
            Else
                G_LicensedNo = 0

            End If

        End If
        ' The backup is taken only here, so it keeps the decrypted MAC even after DoLicenseCheck
        ' blanks G_LicensedMAC.
        G_LicensedMAC_BACKUP = G_LicensedMAC
    End Sub

    Private Sub DoLicenceInitDefault()
        '****************************************************************
        Dim sx As String
        sx = G_MyPath & "\" & GC_LIC_INIFILE
        Dim s1 As String = "SYSTEM"
        ' Passing G_Lic as the default keeps its existing value when LIC.INI has no SYSTEM/LIC
        ' key.
        G_Lic = KSPDoGetIniString2(s1, "LIC", G_Lic, sx)
    End Sub

    Public Sub DoLicenceInitOption()
        '****************************************************************
        Dim sx As String
        sx = G_MyPath & "\" & GC_LIC_INIFILE
        Dim s1 As String = "ITEM"

        Dim sItem1 As String
        Dim sItem2 As String
        Dim sItem3 As String
        Dim sDefault As String = ""

        sItem1 = KSPDoGetIniString2(s1, "ITEM1", sDefault, sx)
        sItem2 = KSPDoGetIniString2(s1, "ITEM2", sDefault, sx)
        sItem3 = KSPDoGetIniString2(s1, "ITEM3", sDefault, sx)

        Dim intType As Integer

        ' An empty ITEM value turns the option off without decrypting anything. Otherwise the
        ' option number tells DoRetOptionLicense which ITEMnn suffix to expect.
        If sItem1 = "" Then
            G_LastDayAutoRecvOPTION1 = 0
        Else
            intType = 1
            G_LastDayAutoRecvOPTION1 = DoRetOptionLicense(intType, sItem1)
        End If


        If sItem2 = "" Then
            G_LastMonAutoRecvOPTION2 = 0
        Else
            intType = 2
            G_LastMonAutoRecvOPTION2 = DoRetOptionLicense(intType, sItem2)
        End If

    End Sub

    ''' <summary>
    ''' Returns 1 only when sWork decrypts (KSPDoDeCryptHex mode 1) to exactly the MAC from
    ''' KSPDoRetSelectedMACADR(0), then "ITEM", then the option as two digits; option 2, for
    ''' example, expects MAC &amp; "ITEM02". A decryption exception or a result under 23 characters
    ''' gives 0. DoCryptMACOption encrypts this same form.
    ''' </summary>
    Private Function DoRetOptionLicense(ByVal intOptionNo As Integer, ByVal sWork As String) As Integer
        Dim sOption As String = ""
        Try
            sOption = KSPDoDeCryptHex(1, sWork)
        Catch
            Return 0
        End Try

        If sOption.Length < 23 Then
            Return 0
        End If

        Dim sMAC As String
        Dim sCheckOption As String
        sMAC = KSP_MACADR.KSPDoRetSelectedMACADR(0)
        sCheckOption = sMAC & "ITEM" & intOptionNo.ToString("00")
        Dim intRet As Integer
        If sOption = sCheckOption Then
            intRet = 1
        Else
            intRet = 0
        End If
        Return intRet

    End Function

    ''' <summary>
    ''' Returns 0 when licensed or before the trial limit. Otherwise it shows the expired message
    ''' unless intMSGBOXOnOff equals GC_LICENSE_NONMSGBOX, then returns 0 only for
    ''' GC_LICENSE_BUNRUI9 and -1 for anything else.
    ''' </summary>
    Public Function DoLicenseDOFUNCCHECK(ByVal intBUNRUI As Integer, ByVal intMSGBOXOnOff As Integer) As Integer
        '********************************************************************************************************

        '試用版のチェック処理
        If G_HaveLicense <> 0 Then
            Return 0     '機能実行可能
        End If

        Dim iToday As Integer
        iToday = Val(KSPToday2())
        If iToday < C_LIMIT_FOR_TRIALVER Then
            Return 0           '機能可能
        End If

        If intMSGBOXOnOff <> GC_LICENSE_NONMSGBOX Then
            MsgBox(G_TrialVer_Msg2, MsgBoxStyle.Information)
        End If

        '***********************************************************
        '機能停止
        '機能種別　で可能かどうかファンクションで判断する
        Select Case intBUNRUI
            ' VB Case branches do not fall through, so the empty BUNRUI1 and BUNRUI5 branches
            ' leave the Select and reach Return -1.
            Case GC_LICENSE_BUNRUI1
            Case GC_LICENSE_BUNRUI5
            Case GC_LICENSE_BUNRUI9
                Return 0
            Case Else
        End Select
        Return -1 '機能実行不可

    End Function

    ''' <summary>
    ''' Makes the same decision as DoLicenseDOFUNCCHECK, but always shows the expired message once
    ''' the trial has run out.
    ''' </summary>
    Public Function DoLicenseCANDOFUNC(ByVal intBUNRUI As Integer) As Integer
        '********************************************************************************************************

        'ライセンスのチェック処理
        If G_HaveLicense <> 0 Then
            Return 0     '機能実行可能
        End If

        '-------------------------------------------------------------------------------------------------------
        Dim iToday As Integer
        iToday = Val(KSPToday2())
        If iToday < C_LIMIT_FOR_TRIALVER Then
            Return 0           '機能可能
        End If

        '***********************************************************
        ' 試用版のチェック処理

        MsgBox(G_TrialVer_Msg2, MsgBoxStyle.Information)

        '機能種別　で可能かどうかファンクションで判断する
        Select Case intBUNRUI
            Case GC_LICENSE_BUNRUI1
            Case GC_LICENSE_BUNRUI5
            Case GC_LICENSE_BUNRUI9
                Return 0
            Case Else
        End Select
        Return -1 '機能実行不可

    End Function
    ''' <summary>
    ''' Returns 0 only when the licensed MAC is on this PC and G_LicensedNo covers
    ''' intAppliLicenseNo. Any failure returns -1 and blanks G_LicensedMAC, so the title bar falls
    ''' back to the caller's MAC. DoLicenceInit must have run first.
    ''' </summary>
    Public Function DoLicenseCheck(ByVal intAppliLicenseNo As Integer) As Integer
        '#######################################################################################

        Dim iRet As Integer = -1

        G_HaveLicense = 0
        ' The return value is ignored; the outcome is read back through G_HaveLicense.
        Call DoLicenseCheck_CheckMAC()  '（このＰＣのMACADRを見るだけではない）

        If G_HaveLicense = 0 Then
            G_LicensedMAC = "" '暗号コードチェックで該当しない場合はライセンスはないとみなす
            Return iRet
        End If


        iRet = DoLicenseCheck_RetLicenceExistFlag(intAppliLicenseNo)     '0=OK, -1=NG
        If iRet = 0 Then
            Return 0
        Else

            G_LicensedMAC = "" '暗号コードチェックで該当しない場合はライセンスはないとみなす
            Return iRet
        End If
    End Function

    ''' <summary>
    ''' Scans KSD_MACADRESS from index 1 to KSD_MACADRESS_Cnt for an exact, case-sensitive match
    ''' with G_LicensedMAC, setting G_HaveLicense to 1 on the first hit. An empty MAC or an empty
    ''' list returns -1 at once. Exceptions are swallowed, and the result then follows
    ''' G_HaveLicense.
    ''' </summary>
    Public Function DoLicenseCheck_CheckMAC() As Integer
        '#################################################================
        'LicENSE(.INI)に記録してあるLicENSE番号（MACADR+No）が、
        ' このＰＣで取得しているMACADR一覧にあればＯＫLicENSEはある
        'ないときはNG
        '#################################################################


        G_HaveLicense = 0
        Try

            If G_LicensedMAC.Length < 1 Then
                Return -1 'ないときはNG
            End If

            If KSD_MACADRESS_Cnt < 1 Then
                Return -1 'ないときはNG
            End If

            Dim iX As Integer
            For iX = 1 To KSD_MACADRESS_Cnt
                If G_LicensedMAC = KSD_MACADRESS(iX) Then
                    G_HaveLicense = 1
                    Exit For
                End If
            Next

        Catch ex As Exception
        End Try

        If G_HaveLicense = 0 Then
            Return -1 'ないときはNG
        Else
            Return 0 'ＯＫ

        End If


    End Function

    Public Function DoLicenseCheck_RetLicenceExistFlag(ByVal intAppliLicenseNo As Integer) As Integer
        '########################################################################################################
        '　その能力があり...というロジック関数をここに書くこと


        Dim iRet As Integer = -1
        If G_LicensedNo < GC_APPLI_LICENSE_BASENO Then
            G_HaveLicense = 0
            Return iRet
        End If

        If G_LicensedNo = GC_APPLI_LICENSE_AL Then
            G_HaveLicense = 1
            Return 0
        End If

        ' Subtracting the base turns both numbers into bit sets, and And keeps the shared bits; a
        ' nonzero result counts as True. Example: 9097 - 5000 = 4097, and 4097 And 4096 = 4096, so
        ' mail is licensed.
        If ((G_LicensedNo - GC_APPLI_LICENSE_BASENO) And (GC_APPLI_LICENSE_13MAIL - GC_APPLI_LICENSE_BASENO)) Then
            G_HaveMailLicense = 1
        End If

        ' Example: licence 5003 gives 3. Asking for 02DMV gives 3 And 2 = 2, which is allowed;
        ' asking for 03ECV gives 3 And 4 = 0, which is refused. Asking for AL (5000) gives a zero
        ' mask and is refused unless the licence is exactly 5000.
        If ((G_LicensedNo - GC_APPLI_LICENSE_BASENO) And (intAppliLicenseNo - GC_APPLI_LICENSE_BASENO)) Then
            G_HaveLicense = 1
            Return 0
        Else
            G_HaveLicense = 0
            Return iRet
        End If


    End Function


    ''' <summary>
    ''' Runs the crypt executable with the fixed -A, -V0 -C2 -S6 switches and the input appended
    ''' last, then returns its trimmed standard output. Returns "" for empty input or when the
    ''' process cannot run.
    ''' </summary>
    Public Function DoDecryptMAC(ByVal sAESMAC As String) As String
        '##############################################################
        Dim sRet As String = ""
        Dim sData As String
        Dim C_SPACE As String
        Dim sVersQuery As String
        Dim iVersionOption As Integer
        Dim sVersionOption As String
        C_SPACE = Space(1)
        iVersionOption = 2017

        sVersQuery = "-AJAVASYS" & iVersionOption.ToString("0000") & ""
        sVersionOption = "-V0" & C_SPACE & "-C2" & C_SPACE & "-S6"
        If sAESMAC.Length < 1 Then
            Return sRet
        End If
        sData = "" & sAESMAC & ""

        Dim sArg As String
        sArg = sVersQuery & C_SPACE & sVersionOption & C_SPACE & sData

        Dim sProcName As String
        sProcName = G_MyPath & "\" & C_CRYPT_PROCESS
        sRet = DoExecProc5MULTIRedirect(sProcName, sArg)

        Return sRet.Trim

    End Function

    ''' <summary>
    ''' Same as DoDecryptMAC except that it passes -C1 instead of -C2.
    ''' </summary>
    Public Function DoCryptMAC(ByVal sMAC As String) As String
        '##############################################################
        Dim sRet As String = ""
        Dim sData As String
        Dim C_SPACE As String
        Dim sVersQuery As String
        Dim iVersionOption As Integer
        Dim sVersionOption As String
        C_SPACE = Space(1)
        iVersionOption = 2017

        sVersQuery = "-AJAVASYS" & iVersionOption.ToString("0000") & ""
        sVersionOption = "-V0" & C_SPACE & "-C1" & C_SPACE & "-S6"
        If sMAC.Length < 1 Then
            Return sRet
        End If
        sData = "" & sMAC & ""

        Dim sArg As String
        sArg = sVersQuery & C_SPACE & sVersionOption & C_SPACE & sData

        Dim sProcName As String
        sProcName = G_MyPath & "\" & C_CRYPT_PROCESS
        sRet = DoExecProc5MULTIRedirect(sProcName, sArg)

        Return sRet.Trim

    End Function

    ''' <summary>
    ''' Builds sMAC &amp; "ITEM" &amp; the option number as two digits and encrypts it with
    ''' KSPDoCryptHex mode 1; option 1, for example, encrypts MAC &amp; "ITEM01". An empty sMAC
    ''' returns "".
    ''' </summary>
    Public Function DoCryptMACOption(ByVal sMAC As String, ByVal intOptionNo As Integer) As String
        '##############################################################
        Dim sRet As String = ""
        If sMAC.Length < 1 Then
            Return sRet
        End If

        '00         ：　自動的にその月を処理する
        '01,02,0？：　その月のその項目のデータを抽出する
        Dim sItemCode As String
        sItemCode = sMAC & "ITEM" & intOptionNo.ToString("00")
        sRet = KSPDoCryptHex(1, sItemCode)

        Return sRet.Trim

    End Function

    ''' <summary>
    ''' Builds the name and "Ver." plus the version and three spaces. It then adds the trial mark
    ''' when unlicensed and 【M】 when mail is licensed. Next comes the licensed MAC, or else the
    ''' caller's MAC after four spaces. Last come IP and port when G_TCP is 0, or COM port and baud
    ''' rate otherwise.
    ''' </summary>
    Public Function DoMakeLicenseInfForTitleBar(ByVal sMe As String, ByVal sVerNo As String, ByVal sMacAdr As String, _
                                                ByVal sIP As String, ByVal intPortNo As Integer, ByVal sCOMPort As String, ByVal intBaudRate As Integer) As String
        Dim sRet As String
        sRet = sMe & " Ver." & sVerNo & Space(3)
        If G_HaveLicense = 0 Then
            sRet = sRet & G_TrialVer_Msg
        End If

        If G_HaveMailLicense > 0 Then
            sRet = sRet & ("【M】")
        End If
        If G_LicensedMAC.Length > 0 Then
            sRet = sRet & ("MAC【" & G_LicensedMAC & "】")
        Else
            sRet = sRet & ("    MAC【" & sMacAdr & "】")
        End If

        If G_TCP = 0 Then
            sRet = sRet & Space(3) & "[IP=" & sIP & ",PORT#=" & intPortNo.ToString & "]"
        Else
            sRet = sRet & Space(3) & "[PORT=" & sCOMPort & ",BAUDRATE=" & intBaudRate.ToString & "]"
        End If

        Return sRet
    End Function

    ''' <summary>
    ''' DoLicenceInit calls this with every decrypted result, including an empty one.
    ''' </summary>
    Public Sub DoDEBUGSaveLicIniMAC(ByVal sDecryptMAC As String)
        '********************************************************
        Dim sx As String
        sx = G_MyPath & "\" & GC_LIC_INIFILE_ForCHECK
        Dim s1 As String = "MAC"

        Call KSPDoSetIniString(s1, "MACnn", sDecryptMAC, sx)
    End Sub

End Module

''' <summary>
''' Reversibly maps strings of single-byte characters through a keyed substitution, appending a
''' running four-digit checksum, and offers a hex-text wrapper around it. KSPMakeKey copies one of
''' the base tables into the LocKeyAscii buffer, sets LocKeyLen and applies a fixed sequence of
''' position swaps chosen by key type. KSPDoCrypt and KSPDoDeCrypt rebuild that key before their
''' character loop. They then pass each character to DoCrypt1 or DoDeCrypt1, which find its 1-based
''' key position with DoRetConvTableLoc and shift it by an amount tied to its place in the string.
''' All of this state is module-level, so the key in use is whatever the most recent KSPMakeKey call
''' built.
''' </summary>
Module KSPCrypt

    'KSPMakeKey Make Rule
    Public Const C_KeyNo_1 As Integer = 1
    Public Const C_KeyNo_2UPLOAD As Integer = 2
    Public Const C_KeyNo_3DB As Integer = 3
    Public Const C_KeyNo_4DWLOAD As Integer = 4
    Public Const C_KeyNo_5INTERNAL2 As Integer = 5

    ''' <summary>
    ''' Base tables for the key: a character's position in the swapped copy is its code, so altering
    ''' a table changes every encrypted value.
    ''' </summary>
    Dim LocConvTable1 As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz.,- !""#$%&'()*+/:"
    Dim LocConvTable2 As String = "dcbajiXWVUTSRQZYkl89opHGFEDCBAJI07-.POLNMK,mnxwvutsrqzy635421hgfe"
    Dim LocConvTable3 As String = "dcbajiXWVUTSRQZYkl89opHGFEDCBAJI07-.POLNMK,mnxwvutsrqzy635421hgfe"

    ''' <summary>
    ''' Working key filled by DoSwapKey; only indices 0 to LocKeyLen are searched or produced, and a
    ''' base table longer than 101 characters would not fit.
    ''' </summary>
    Dim LocKeyAscii(0 To 100) As Byte
    ''' <summary>
    ''' Index of the last key character (table length minus one), also used as the modulus when
    ''' shifting; it stays 0 until KSPMakeKey runs, which makes the per-character functions return
    ''' 0.
    ''' </summary>
    Dim LocKeyLen As Integer

    '****** signture of Create Functions

    'return ::  * translated string is defferent from original
    '              return string is including plus last  xxxx(difference sum num)
    Public Function KSPDoCryptHex(ByVal intKeyType As Integer, ByVal sSrc As String) As String
        ' Encrypts with KSPDoCrypt and writes each result character's code as lowercase hex digits
        ' without zero padding; an empty source or an unknown key type gives an empty string.
        Dim int32ChkSum As Integer = 0
        Dim sRet As String = KSPDoCrypt(intKeyType, sSrc, int32ChkSum)
        Dim sRet16 As String = ""
        Dim bWork As Byte
        Dim i As Integer

        For i = 1 To sRet.Length
            ' Convert.ToByte throws OverflowException if Asc returns a code above 255.
            bWork = Convert.ToByte(Asc(sRet.Substring(i - 1, 1)))
            sRet16 &= Convert.ToString(bWork, 16)
        Next i
        Return sRet16
    End Function
    ''' <summary>
    ''' Reads sSrcHex as consecutive two-digit hex pairs, rebuilds the characters and passes them to
    ''' KSPDoDeCrypt; a trailing odd digit is dropped by the integer division, and a non-hex pair
    ''' makes Convert.ToByte throw.
    ''' </summary>
    Public Function KSPDoDeCryptHex(ByVal intKeyType As Integer, ByVal sSrcHex As String) As String
        Dim int32ChkSum As Integer = 0
        Dim sRet As String
        Dim sWork As String = ""
        Dim sWork2 As String
        Dim bWork As Byte
        Dim i As Integer
        For i = 1 To sSrcHex.Length \ 2
            sWork2 = sSrcHex.Substring((i - 1) * 2, 2)
            bWork = Convert.ToByte(sWork2, 16)
            sWork &= Chr(bWork)
        Next i
        sRet = KSPDoDeCrypt(intKeyType, sWork, int32ChkSum)
        Return sRet
    End Function

    '%FUNCTION KSPDoCrypt : return value is no error Ret="" or ok (length >1)
    Public Function KSPDoCrypt(ByVal intKeyType As Integer, ByVal sSrc As String, ByRef int32ChkSum As Integer) As String
        ' Output is one key character per source character followed by the checksum as four
        ' digits, so a 3-character input yields 7 characters. All five cases run the same DoCrypt1
        ' loop and differ only through the key KSPMakeKey built; a key type outside 1 to 5 matches
        ' no case and the result stays empty.
        Dim byteSrcAsc() As Byte
        Dim byteDstAsc As Byte

        Dim intL, i As Integer
        Dim intKeyLen As Integer
        Dim int32LocChkSum As Integer

        intL = sSrc.Length
        ' Empty input returns before KSPMakeKey, so the shared key is left as it was.
        If (intL < 1) Then Return ""
        ReDim byteSrcAsc(intL)
        int32LocChkSum = 0

        KSPDoCrypt = ""
        For i = 0 To intL - 1
            byteSrcAsc(i) = Convert.ToByte(Asc(sSrc.Substring(i, 1)))
        Next

        ' Must run before the loop, because DoCrypt1 reads LocKeyAscii and LocKeyLen, which this
        ' call fills for intKeyType.
        intKeyLen = KSPMakeKey(intKeyType)

        Select Case intKeyType
            Case C_KeyNo_1
                For i = 0 To intL - 1
                    byteDstAsc = DoCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoCrypt = KSPDoCrypt & Chr(byteDstAsc)
                Next i
                ' DoCrypt1 keeps the sum in 0 to 9999, so "0000" always gives exactly four digits,
                ' which KSPDoDeCrypt relies on when it splits off the last four characters.
                KSPDoCrypt = KSPDoCrypt & int32LocChkSum.ToString("0000")

            Case C_KeyNo_2UPLOAD
                For i = 0 To intL - 1
                    byteDstAsc = DoCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoCrypt = KSPDoCrypt & Chr(byteDstAsc)
                Next i
                KSPDoCrypt = KSPDoCrypt & int32LocChkSum.ToString("0000")

            Case C_KeyNo_3DB
                For i = 0 To intL - 1
                    byteDstAsc = DoCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoCrypt = KSPDoCrypt & Chr(byteDstAsc)
                Next i
                KSPDoCrypt = KSPDoCrypt & int32LocChkSum.ToString("0000")

            Case C_KeyNo_4DWLOAD
                For i = 0 To intL - 1
                    byteDstAsc = DoCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoCrypt = KSPDoCrypt & Chr(byteDstAsc)
                Next i
                KSPDoCrypt = KSPDoCrypt & int32LocChkSum.ToString("0000")

            Case C_KeyNo_5INTERNAL2
                For i = 0 To intL - 1
                    byteDstAsc = DoCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoCrypt = KSPDoCrypt & Chr(byteDstAsc)
                Next i
                KSPDoCrypt = KSPDoCrypt & int32LocChkSum.ToString("0000")

        End Select
    End Function

    '%FUNCTION  KSPDoDeCrypt : return value is no error Ret="" or ok (length >4)
    Public Function KSPDoDeCrypt(ByVal intKeyType As Integer, ByVal sSrc As String, ByRef int32ChkSum As Integer) As String
        ' Decrypts the text before the last four characters and returns it only if the checksum
        ' rebuilt from the recovered positions equals those four digits; otherwise, or with fewer
        ' than five characters, it returns an empty string.
        Dim byteSrcAsc() As Byte
        Dim byteDstAsc As Byte

        Dim i As Integer
        Dim intL As Integer
        Dim intKeyLen As Integer
        Dim int32ValChkSum As Integer
        Dim int32LocChkSum As Integer

        intL = sSrc.Length
        If (intL < 1) Then Return ""
        ReDim byteSrcAsc(intL)
        int32LocChkSum = 0
        KSPDoDeCrypt = ""

        For i = 0 To intL - 1
            byteSrcAsc(i) = Convert.ToByte(Asc(sSrc.Substring(i, 1)))
        Next
        ' At least one data character plus the four checksum digits is needed.
        If intL < 5 Then Return ""
        intL = intL - 4
        ' Val reads only leading digits, so non-digit text here yields a partial number or 0 and
        ' normally fails the comparison below.
        int32ValChkSum = Convert.ToInt32(Val(sSrc.Substring(sSrc.Length - 4, 4)))
        intKeyLen = KSPMakeKey(intKeyType)

        Select Case intKeyType
            Case C_KeyNo_1
                For i = 0 To intL - 1
                    byteDstAsc = DoDeCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoDeCrypt = KSPDoDeCrypt & Chr(byteDstAsc)
                Next i
                ' DoDeCrypt1 adds the recovered position, the same value DoCrypt1 added, so an
                ' unaltered string reproduces the stored sum.
                If int32ValChkSum <> int32LocChkSum Then KSPDoDeCrypt = ""
            Case C_KeyNo_2UPLOAD
                For i = 0 To intL - 1
                    byteDstAsc = DoDeCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoDeCrypt = KSPDoDeCrypt & Chr(byteDstAsc)
                Next i
                If int32ValChkSum <> int32LocChkSum Then KSPDoDeCrypt = ""

            Case C_KeyNo_3DB
                For i = 0 To intL - 1
                    byteDstAsc = DoDeCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoDeCrypt = KSPDoDeCrypt & Chr(byteDstAsc)
                Next i
                If int32ValChkSum <> int32LocChkSum Then KSPDoDeCrypt = ""
            Case C_KeyNo_4DWLOAD
                For i = 0 To intL - 1
                    byteDstAsc = DoDeCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoDeCrypt = KSPDoDeCrypt & Chr(byteDstAsc)
                Next i
                If int32ValChkSum <> int32LocChkSum Then KSPDoDeCrypt = ""
            Case C_KeyNo_5INTERNAL2
                For i = 0 To intL - 1
                    byteDstAsc = DoDeCrypt1(byteSrcAsc(i), i, int32LocChkSum)
                    KSPDoDeCrypt = KSPDoDeCrypt & Chr(byteDstAsc)
                Next i
                If int32ValChkSum <> int32LocChkSum Then KSPDoDeCrypt = ""
        End Select

    End Function

    ''' <summary>
    ''' Shifts the character's 1-based key position forward by iKey, wraps it into 1 to LocKeyLen
    ''' and returns the key byte there. Example with LocKeyLen = 10: a byte at position 9 and source
    ''' index 2 gives iKey = 3 and iDst = (9 + 3 - 1) Mod 10 + 1 = 2, so LocKeyAscii(1) is returned
    ''' and 9 is added to the checksum.
    ''' </summary>
    Private Function DoCrypt1(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        Dim iKey, iConv, iDst As Integer

        If (LocKeyLen < 1) Then Return 0

        intLoc = intLoc + 1
        ' The shift grows with position but restarts every 50 characters: source indices 0 and 50
        ' both get iKey 1.
        iKey = intLoc Mod 50

        ' A byte not found in the key gives 0, which adds nothing to the checksum.
        iConv = DoRetConvTableLoc(bSrc)
        iDst = (iConv + (iKey) - 1) Mod (LocKeyLen) + 1
        bDst = LocKeyAscii(iDst - 1)
        ' The checksum sums unshifted positions and is kept under 10000 to fit the four-digit
        ' suffix.
        intChkSum = intChkSum + iConv
        intChkSum = intChkSum Mod 10000

        Return bDst
    End Function
    Private Function DoCrypt2UPLOAD(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        If (LocKeyLen < 1) Then Return 0

        Return bDst
    End Function
    Private Function DoCrypt3DB(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        If (LocKeyLen < 1) Then Return 0

        Return bDst
    End Function
    Private Function DoCrypt4DWLOAD(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        If (LocKeyLen < 1) Then Return 0

        Return bDst
    End Function
    Private Function DoCrypt5INTERNAL2(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        If (LocKeyLen < 1) Then Return 0

        Return bDst
    End Function
    ''' <summary>
    ''' Inverse of DoCrypt1: shifts back by the same iKey, adding LocKeyLen before Mod so a shift
    ''' below position 1 wraps to the top of the range. Continuing the example, position 2 at source
    ''' index 2 gives (2 - 3 - 1 + 10) Mod 10 + 1 = 9.
    ''' </summary>
    Private Function DoDeCrypt1(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        Dim iKey, iConv As Integer


        If (LocKeyLen < 1) Then Return 0

        intLoc = intLoc + 1
        iKey = intLoc Mod 50

        iConv = DoRetConvTableLoc(bSrc)
        iConv = (iConv - (iKey) - 1 + LocKeyLen) Mod (LocKeyLen) + 1
        bDst = LocKeyAscii(iConv - 1)
        ' Adds the recovered position, matching what DoCrypt1 added for the same character.
        intChkSum = intChkSum + iConv
        intChkSum = intChkSum Mod 10000


        Return bDst
    End Function
    Private Function DoDeCrypt2UPLOAD(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        If (LocKeyLen < 1) Then Return 0

        Return bDst
    End Function
    Private Function DoDeCrypt3DB(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        If (LocKeyLen < 1) Then Return 0

        Return bDst
    End Function
    Private Function DoDeCrypt4DWLOAD(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        If (LocKeyLen < 1) Then Return 0

        Return bDst
    End Function
    Private Function DoDeCrypt5INTERNAL2(ByVal bSrc As Byte, ByVal intLoc As Integer, ByRef intChkSum As Integer) As Byte
        Dim bDst As Byte = 0
        If (LocKeyLen < 1) Then Return 0

        Return bDst
    End Function


    ''' <summary>
    ''' Types 1 to 3 start from LocConvTable1, type 4 from LocConvTable2 and type 5 from
    ''' LocConvTable3; an unknown type matches no case and leaves the previous key, or the initial
    ''' empty state, in place.
    ''' </summary>
    Public Function KSPMakeKey(ByVal intKeyType As Integer) As Integer
        Select Case intKeyType
            Case C_KeyNo_1
                DoSwapKey(intKeyType, LocConvTable1)
            Case C_KeyNo_2UPLOAD
                DoSwapKey(intKeyType, LocConvTable1)
            Case C_KeyNo_3DB
                DoSwapKey(intKeyType, LocConvTable1)
            Case C_KeyNo_4DWLOAD
                DoSwapKey(intKeyType, LocConvTable2)
            Case C_KeyNo_5INTERNAL2
                DoSwapKey(intKeyType, LocConvTable3)
        End Select

        Return LocKeyLen
    End Function
    ''' <summary>
    ''' Copies sBaseKey into LocKeyAscii and applies the swap pairs for intKeyType; types 4 and 5
    ''' have no pairs, so their key is the base table unchanged.
    ''' </summary>
    Private Sub DoSwapKey(ByVal intKeyType As Integer, ByVal sBaseKey As String)
        Dim intI As Integer

        ' LocKeyLen is the last index, not the count: a table of n characters gives LocKeyLen = n
        ' - 1.
        LocKeyLen = sBaseKey.Length - 1

        For intI = 0 To LocKeyLen
            LocKeyAscii(intI) = Convert.ToByte(Asc(sBaseKey.Substring(intI, 1)))
        Next

        ' The swaps act one after another on the same array; changing, removing or adding a pair
        ' alters the key and stops earlier output from decrypting.
        Select Case intKeyType
            Case C_KeyNo_1
                DoSwap1(0, 62)
                DoSwap1(1, 63)
                DoSwap1(2, 20)
                DoSwap1(3, 21)
                DoSwap1(4, 22)
                DoSwap1(5, 23)
                DoSwap1(6, 24)
                DoSwap1(7, 25)
                DoSwap1(8, 48)
                DoSwap1(9, 49)
                DoSwap1(10, 61)
                DoSwap1(11, 60)
                DoSwap1(12, 59)
                DoSwap1(13, 58)
                DoSwap1(14, 57)
                DoSwap1(15, 56)
                DoSwap1(16, 55)
                DoSwap1(17, 54)
                DoSwap1(18, 53)
                DoSwap1(19, 52)

                DoSwap1(36, 35)
                DoSwap1(37, 34)
                DoSwap1(38, 33)
                DoSwap1(39, 32)
                DoSwap1(40, 31)
                DoSwap1(41, 30)
                DoSwap1(42, 29)
                DoSwap1(43, 28)
                DoSwap1(44, 27)
                DoSwap1(45, 26)

            Case C_KeyNo_2UPLOAD
                DoSwap1(0, 49)
                DoSwap1(1, 62)
                DoSwap1(2, 63)
                DoSwap1(3, 20)
                DoSwap1(4, 21)
                DoSwap1(5, 22)
                DoSwap1(6, 23)
                DoSwap1(7, 24)
                DoSwap1(8, 25)
                DoSwap1(9, 48)
                DoSwap1(10, 60)
                DoSwap1(11, 59)
                DoSwap1(12, 58)
                DoSwap1(13, 57)
                DoSwap1(14, 56)
                DoSwap1(15, 55)
                DoSwap1(16, 54)
                DoSwap1(17, 53)
                DoSwap1(18, 52)
                DoSwap1(19, 61)


                DoSwap1(36, 34)
                DoSwap1(37, 33)
                DoSwap1(38, 32)
                DoSwap1(39, 31)
                DoSwap1(40, 30)
                DoSwap1(41, 29)
                DoSwap1(42, 28)
                DoSwap1(43, 27)
                DoSwap1(44, 26)
                DoSwap1(45, 35)

            Case C_KeyNo_3DB
                DoSwap1(0, 62)
                DoSwap1(1, 25)
                DoSwap1(2, 24)
                DoSwap1(3, 21)
                DoSwap1(4, 23)
                DoSwap1(5, 22)
                DoSwap1(6, 20)
                DoSwap1(7, 63)
                DoSwap1(8, 48)
                DoSwap1(9, 49)
                DoSwap1(10, 59)
                DoSwap1(11, 58)
                DoSwap1(12, 57)
                DoSwap1(13, 56)
                DoSwap1(14, 55)
                DoSwap1(15, 54)
                DoSwap1(16, 53)
                DoSwap1(17, 52)
                DoSwap1(18, 61)
                DoSwap1(19, 60)
                DoSwap1(36, 33)
                DoSwap1(37, 32)
                DoSwap1(38, 31)
                DoSwap1(39, 30)
                DoSwap1(40, 29)
                DoSwap1(41, 28)
                DoSwap1(42, 27)
                DoSwap1(43, 26)
                DoSwap1(44, 35)
                DoSwap1(45, 34)
            Case C_KeyNo_4DWLOAD
            Case C_KeyNo_5INTERNAL2
        End Select



    End Sub
    ''' <summary>
    ''' Exchanges two entries of LocKeyAscii in place; applying the same pair twice restores the
    ''' original order.
    ''' </summary>
    Private Sub DoSwap1(ByVal intSwapLoc1 As Integer, ByVal intSwapLoc2 As Integer)
        Dim cWk As Byte
        cWk = LocKeyAscii(intSwapLoc1)
        LocKeyAscii(intSwapLoc1) = LocKeyAscii(intSwapLoc2)
        LocKeyAscii(intSwapLoc2) = cWk
    End Sub
    ''' <summary>
    ''' Linear search over indices 0 to LocKeyLen that returns the 1-based position of the first
    ''' match, so a byte appearing twice in the key always resolves to its first position, and 0
    ''' means not found.
    ''' </summary>
    Private Function DoRetConvTableLoc(ByVal bSrc As Byte) As Integer
        Dim iConv As Integer = 0
        Dim i As Integer


        For i = 0 To LocKeyLen
            If (bSrc = LocKeyAscii(i)) Then
                iConv = i + 1
                Exit For
            End If
        Next i

        Return iConv
    End Function

End Module

' Shared helpers for a Windows Forms program. They turn digit text (half-width or full-width) into
' integers, turn bytes and integers into fixed-width hex text, pad or trim strings to fixed
' widths, and show, transform or draw on images in a PictureBox. The parsers are built on the
' one-character lookups DoRetStrNum and DoRetStrNumHex, and the hex formatters are built on
' DoRetHex2 and DoRetHex2byByte. The only module-level state is the two encodings, which are set
' once when the module loads. The picture routines work on the box's current Image, so rotating,
' flipping or drawing on it needs an image loaded first.
Option Explicit On
Option Strict On

Imports System.Windows.Forms 'フォーム

Module ModCommonSub


    Private encUni As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-16")
    ''' <summary>
    ''' Used by DoRetHex_ByStr, so a hex dump shows the Shift-JIS byte sequence of the text rather
    ''' than its UTF-16 code units.
    ''' </summary>
    Private encSjis As System.Text.Encoding = _
     System.Text.Encoding.GetEncoding("shift-jis")

    ''' <summary>
    ''' Reads hex text, e.g. "1F" gives 1*16+15 = 31. Lower-case a-f are not digits here: any
    ''' character that is not a hex digit gives -1, the error. Nothing gives 0. An overflow (past
    ''' "7FFFFFFF") is swallowed and returns the value built before the digit that overflowed.
    ''' </summary>
    Public Function DoRetValHex(ByVal strVal As String) As Integer
        Dim ret As Integer = 0
        Try

            Dim i As Integer
            Dim outInt As Integer = 0

            For i = 1 To strVal.Length
                ' Full-width digits and letters are accepted here too, so "ＦＦ" parses the same as
                ' "FF", giving 255.
                outInt = DoRetStrNumHex(strVal.Substring(i - 1, 1))
                If outInt < 0 Then Return -1
                ' Digits accumulate left to right. For "FF" the value goes 0*16+15 = 15, then
                ' 15*16+15 = 255.
                ret = ret * 16 + outInt
            Next
        Catch ex As Exception
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Builds the value left to right, so "305" goes 3, 30, 305, and full-width digits count the
    ''' same. An overflow past 2147483647, or a Nothing argument, raises an exception that is
    ''' caught, and the method returns whatever had been built so far (0 for Nothing).
    ''' </summary>
    Public Function DoRetValDec(ByVal strVal As String) As Integer
        Dim ret As Integer = 0
        Try

            Dim i As Integer
            Dim outInt As Integer = 0

            For i = 1 To strVal.Length
                outInt = DoRetStrNum(strVal.Substring(i - 1, 1))
                ret = ret * 10 + outInt
            Next
        Catch ex As Exception
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' 1文字の文字を数値変換する
    ''' </summary>
    ''' <param name="sCHAR1">1文字の文字</param>
    ''' <returns>値[0から15の範囲でない場合は-1でNG]</returns>
    Public Function DoRetStrNumHex(ByVal sCHAR1 As String) As Integer
        Dim ret As Integer = 0

        ' Decimal digits are tried first, so only the letters need their own cases here.
        ret = DoRetStrNum(sCHAR1)
        If ret < 0 Then
            Select Case sCHAR1
                Case "A" : Return 10
                Case "B" : Return 11
                Case "C" : Return 12
                Case "D" : Return 13
                Case "E" : Return 14
                Case "F" : Return 15
                Case "Ａ" : Return 10
                Case "Ｂ" : Return 11
                Case "Ｃ" : Return 12
                Case "Ｄ" : Return 13
                Case "Ｅ" : Return 14
                Case "Ｆ" : Return 15
            End Select
            ' This is reached by lower-case letters, other characters, and strings that are not
            ' exactly one character long.
            ret = -1
        End If
        Return ret
    End Function
    ''' <summary>
    ''' 1文字の文字を数値変換する
    ''' </summary>
    ''' <param name="sCHAR1">1文字の文字</param>
    ''' <returns>値[0から9の範囲でない場合は-1でNG]</returns>
    Public Function DoRetStrNum(ByVal sCHAR1 As String) As Integer
        ' This is an exact whole-string match, so "" or "12" fall to Case Else and give -1.
        Select Case sCHAR1
            Case "0" : Return 0
            Case "1" : Return 1
            Case "2" : Return 2
            Case "3" : Return 3
            Case "4" : Return 4
            Case "5" : Return 5
            Case "6" : Return 6
            Case "7" : Return 7
            Case "8" : Return 8
            Case "9" : Return 9
            Case "０" : Return 0
            Case "１" : Return 1
            Case "２" : Return 2
            Case "３" : Return 3
            Case "４" : Return 4
            Case "５" : Return 5
            Case "６" : Return 6
            Case "７" : Return 7
            Case "８" : Return 8
            Case "９" : Return 9
            Case Else : Return -1
        End Select
    End Function
    Public Function DoRetHex_ByStr(ByVal sMsg As String) As String
        Try
            ' Each Shift-JIS byte becomes two hex digits, so "A" gives "41". Any encoding failure
            ' is caught and returns "".
            Dim bytes() As Byte = encSjis.GetBytes(sMsg)
            Return DoRetHex_ByByte(bytes, bytes.Length)
        Catch ex As Exception

        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Only the first intLen elements are used; an intLen past the array's end throws. Each value
    ''' keeps only its low two hex digits, so {1, 255, 256} gives "01FF00".
    ''' </summary>
    Public Function DoRetHex_ByInt(ByVal intVal() As Integer, ByVal intLen As Integer) As String
        Dim ret_Str As String = ""
        Dim i As Integer
        For i = 1 To intLen
            ret_Str = ret_Str & DoRetHex2(intVal(i - 1))
        Next
        Return ret_Str
    End Function
    Public Function DoRetHex_ByByte(ByVal bytVal() As Byte, ByVal intLen As Integer) As String
        Dim ret_Str As String = ""
        Dim i As Integer
        For i = 1 To intLen
            ret_Str = ret_Str & DoRetHex2byByte(bytVal(i - 1))
        Next
        Return ret_Str
    End Function
    Public Function DoRetChr_ByByte(ByVal bytVal() As Byte, ByVal intLen As Integer) As String
        Dim ret_Str As String = ""
        Dim i As Integer
        For i = 1 To intLen
            ' Chr is applied to each byte on its own, so a character made of several bytes is not
            ' joined back together; DoRetStr_ByByte decodes the bytes as a whole instead.
            ret_Str = ret_Str & Chr(bytVal(i - 1))
        Next
        Return ret_Str
    End Function
    Public Function DoRetStr_ByByte(ByVal bytVal() As Byte, ByVal intLen As Integer) As String
        Dim bytes() As Byte
        Dim ret_Str As String = ""

        ' The copy limits decoding to the first intLen bytes. An intLen of 0 makes an empty array
        ' and returns "".
        ReDim bytes(intLen - 1)
        Dim i As Integer
        For i = 0 To intLen - 1
            bytes(i) = bytVal(i)
        Next

        ' Decoding uses the platform's default encoding, not the Shift-JIS field.
        ret_Str = System.Text.Encoding.Default.GetString(bytes)

        Return ret_Str
    End Function
    ''' <summary>
    ''' 1Byteのhex変換を行う
    ''' </summary>
    Public Function DoRetHex2byByte(ByVal bbytesVal As Byte) As String
        ' Hex gives one or two digits for a byte. Prefixing zeros and keeping the last two pads
        ' the result, so 10 becomes "A", then "00A", then "0A".
        Dim ret As String = "00" & Hex(bbytesVal)
        Return ret.Substring(ret.Length - 2, 2)
    End Function
    Public Function DoRetHex2(ByVal int2bytesVal As Integer) As String
        ' Values above 255 lose their upper digits, so &H1AB gives "AB". A negative value keeps
        ' its low byte, so -1 gives "FF".
        Dim ret As String = "00" & Hex(int2bytesVal)
        Return ret.Substring(ret.Length - 2, 2)
    End Function
    Public Function DoRetHex4(ByVal int2bytesVal As Integer) As String
        ' Same idea as DoRetHex2 but with four digits, so 255 gives "00FF" and &H12345 gives
        ' "2345".
        Dim ret As String = "0000" & Hex(int2bytesVal)
        Return ret.Substring(ret.Length - 4, 4)
    End Function
    Public Function DoRetInt2Str(ByVal intVal As Integer, ByVal intLen As Integer) As String
        Dim ret As String
        ' Widths over 8 cannot be served by the 8-zero prefix, so they return "0".
        If intLen > 8 Then Return "0"
        ret = "00000000" & intVal.ToString
        ' This both pads and truncates. 42 at width 4 gives "0042", and 12345 at width 3 keeps
        ' "345".
        Return ret.Substring(ret.Length - intLen, intLen)
    End Function
    Public Function DoRetStr2Str(ByVal sVal As String, ByVal intLen As Integer) As String
        Dim ret As String
        Dim wIntVal As Integer
        If intLen > 8 Then Return "0"
        Try
            ' Integer.Parse accepts surrounding spaces and a sign, so " 7" becomes "00000007"
            ' before trimming. Text that cannot be parsed falls to all zeros.
            wIntVal = Integer.Parse(sVal)
            ret = "00000000" & wIntVal.ToString
        Catch ex As Exception
            ret = "00000000"
        End Try
        Return ret.Substring(ret.Length - intLen, intLen)
    End Function

    Public Function DoRetStr_ByStrAndLen(ByVal sVal As String, ByVal intLen As Integer) As String
        If sVal.Length = intLen Then Return sVal
        ' Long text is cut on the right and short text is padded with spaces on the right. Length
        ' counts UTF-16 characters, not Shift-JIS bytes.
        If sVal.Length > intLen Then Return sVal.Substring(0, intLen)
        Return sVal.PadRight(intLen, " "c)
    End Function
    Public Function DoRetStr_ByStrAndLenZero(ByVal sVal As String, ByVal intLen As Integer) As String
        If sVal.Length = intLen Then Return sVal
        ' Unlike DoRetStr_ByStrAndLen, this keeps the rightmost characters and pads zeros on the
        ' left, so "123" at 5 gives "00123" and "123456" at 4 gives "3456".
        If sVal.Length > intLen Then Return sVal.Substring(sVal.Length - intLen, intLen)
        Return sVal.PadLeft(intLen, "0"c)
    End Function

    Private Sub DoDispPic_byPICSIZE(ByVal objPictureBox As System.Windows.Forms.PictureBox, _
          ByVal strFullPath As String)

        'PictureBox1のSizeModeをAutoSizeにして、イメージを表示
        With objPictureBox
            ' AutoSize makes the box take the image's pixel size. Image.FromFile keeps the file
            ' open until the image is disposed.
            .SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            .Image = System.Drawing.Image.FromFile(strFullPath)
        End With

    End Sub

    'イメージを拡大して表示する場合
    Private Sub DoDispPic_Stretch(ByVal objPictureBox As System.Windows.Forms.PictureBox, _
          ByVal dblBAI As Double)

        'PictureBox1のSizeModeをStretchImageにする
        With objPictureBox
            ' The new size scales the current size, so 200x100 at 1.5 becomes 300x150. CInt rounds
            ' halves to even.
            .SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
            'サイズを拡大する
            .Size = New Size(CInt(.Size.Width * dblBAI), CInt(.Size.Height * dblBAI))
        End With


    End Sub

    'PictureBox1のイメージを削除する場合
    Private Sub DoClearPicBox(ByVal objPictureBox As System.Windows.Forms.PictureBox)

        'PictureBox1の設定したイメージをクリアする
        Try
            'PictureBox1にイメージが読み込まれていれば、Imageを破棄する
            With objPictureBox
                If .Image IsNot Nothing Then
                    ' The reference is cleared after Dispose so that the box is not left holding a
                    ' disposed image.
                    .Image.Dispose()
                    .Image = Nothing
                End If
            End With
        Catch ex As Exception
        End Try

    End Sub


    'イメージを90度回転して表示する
    Private Sub DoDispPic_90Deg(ByVal objPictureBox As System.Windows.Forms.PictureBox)

        'RotateFlipメソッドで回転
        Try
            With objPictureBox
                ' RotateFlip changes the bitmap in place. Assigning the same image back makes the
                ' box take up the new size and repaint. With no image, the exception is caught and
                ' nothing happens.
                .Image.RotateFlip(System.Drawing.RotateFlipType.Rotate90FlipNone)
                .Image = .Image
            End With
        Catch ex As Exception
        End Try



    End Sub

    'イメージを左右反転して表示する
    Private Sub DoDispPic_Mirror(ByVal objPictureBox As System.Windows.Forms.PictureBox)

        'RotateFlipメソッドで反転
        Try
            With objPictureBox
                ' This is the same in-place change and reassignment as the 90-degree rotation, but
                ' it mirrors left to right.
                .Image.RotateFlip(System.Drawing.RotateFlipType.RotateNoneFlipX)
                .Image = .Image
            End With
        Catch ex As Exception
        End Try


    End Sub

    Private Sub DoDispPic_VerChar(ByVal objPictureBox As System.Windows.Forms.PictureBox)

        Dim g As System.Drawing.Graphics
        'StringFormatオブジェクトの作成
        Dim sf As New System.Drawing.StringFormat( _
            System.Drawing.StringFormatFlags.DirectionVertical)

        'Graphicsオブジェクトの作成
        With objPictureBox
            ' Drawing goes into the image's own pixels, so the text stays through repaints and
            ' later rotations. This also sets the box's Font property.
            g = System.Drawing.Graphics.FromImage(.Image)

            '描画するフォントの作成
            .Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 20)

            '文字列を描画する
            g.DrawString("縦書き表示です。", .Font, System.Drawing.Brushes.Red, _
                CSng(.Size.Width * 0.5), 5, sf)

            .Image = .Image
        End With


        sf.Dispose()
        g.Dispose()

    End Sub

    Private Sub DoDispPic_ByTransCol(ByVal objPictureBox As System.Windows.Forms.PictureBox)

        '透過イメージにするbmpファイルを読み込む
        Dim bmp As New System.Drawing.Bitmap("..\..\gara.bmp")
        Dim g As System.Drawing.Graphics
        'PictureBox1のSizeModeをStretchImageにする
        With objPictureBox
            ' The box is sized to the bitmap and refreshed before drawing, so its own repaint does
            ' not paint over the drawing right away. Pixels drawn through CreateGraphics are not
            ' kept, and the next repaint erases them.
            .SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
            'サイズを同じにする
            .Size = New System.Drawing.Size(bmp.Width, bmp.Height)
            .Refresh()

            'Graphicsオブジェクトの作成
            g = .CreateGraphics()
        End With

        '透過色にする色を指定する
        bmp.MakeTransparent(System.Drawing.Color.Blue)

        'Graphicsオブジェクトに描画する
        g.DrawImage(bmp, 0, 0)

        g.Dispose()
        bmp.Dispose()
    End Sub

    Private Sub DoDispPic_AnimationGIF(ByVal objPictureBox As System.Windows.Forms.PictureBox)

        With objPictureBox
            .SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            ' A PictureBox animates a multi-frame GIF on its own once the GIF is assigned as its
            ' Image.
            .Image = System.Drawing.Image.FromFile("..\..\ani.gif")
        End With

    End Sub

    'PictureBox1に文字列を描画する
    Public Sub DoDispStringHorizontal(ByVal PictureBox1 As System.Windows.Forms.PictureBox)

        'PictureBox1の大きさのBitmapオブジェクトを作成する
        Dim bmp As New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)

        Dim font As System.Drawing.Font
        'Bitmap全体に文字列を描画する
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
        font = New System.Drawing.Font("MS UI Gothic", 20)

        ' The bitmap matches the box size, so text that runs past the edges is clipped.
        g.DrawString("これはテストです。", font, System.Drawing.Brushes.Blue, 0, 0)

        font.Dispose()
        ' The bitmap keeps the drawn pixels, so the font and Graphics can be released before
        ' display. The bitmap itself is handed to the box; the one it held before is disposed.
        g.Dispose()

        'PictureBox1に表示する
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        PictureBox1.Image = bmp

    End Sub
    Public Sub DoDispStringVertical(ByVal PictureBox1 As System.Windows.Forms.PictureBox)

        'PictureBox1の大きさのBitmapオブジェクトを作成する
        Dim bmp As New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)

        Dim font As System.Drawing.Font
        'Bitmap全体に文字列を描画する
        Dim g As System.Drawing.Graphics = _
            System.Drawing.Graphics.FromImage(bmp)
        'フォント名の先頭に"@"を付けると縦書き用のフォントになる
        Dim s As String = "テストです。"
        font = New System.Drawing.Font("@ＭＳ ゴシック", _
            16, System.Drawing.FontStyle.Bold)
        '縦書きにするStringFormatを指定する
        Dim sf As New System.Drawing.StringFormat()
        ' DirectionVertical lays the lines out top to bottom. Combined with the vertical font,
        ' this gives upright vertical text.
        sf.FormatFlags = System.Drawing.StringFormatFlags.DirectionVertical

        g.DrawString(s, font, System.Drawing.Brushes.Black, 0, 0, sf)
        '後始末
        sf.Dispose()
        font.Dispose()
        g.Dispose()

        'PictureBox1に表示する
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        ' Handing over the new bitmap after the old one is disposed keeps exactly one live image
        ' in the box.
        PictureBox1.Image = bmp

    End Sub
    Public Function DoRetNowTime4LogEtc() As String
        ' The time is local. "ddd" is the abbreviated day name in the current culture, and "/" and
        ' ":" are replaced by that culture's date and time separators.
        Return System.DateTime.Now.ToString("yyyy/MM/dd (ddd) HH:mm:ss")
    End Function

End Module

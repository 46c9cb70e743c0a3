''' <summary>
''' 自動データ（AUTODATA.DAT）：1行が読込レジスタ1～32の値
''' </summary>
Module ModAutoData

    Public Const GC_AUTODATA_MAX As Integer = 1000

    '0:OFF 他:次に表示する行
    Public G_DataAutoUpdateFlg As Integer = 0
    Public G_AutoDataCnt As Integer = 0
    '1行あたりの秒数
    Public G_AutoData_Interval As Integer = 5
    ''' <summary>
    ''' Rows 1 to G_AutoDataCnt and columns 1 to GC_PLCMEMR_NUM are used; index 0 of each dimension
    ''' stays unused.
    ''' </summary>
    Public G_AutoData(GC_AUTODATA_MAX, GC_PLCMEMR_NUM) As Integer

    Public Sub DoInitAutoData()
        G_AutoDataCnt = 0
        Array.Clear(G_AutoData, 0, G_AutoData.Length)
    End Sub

    '0:OK -1:ファイルなし、読込エラー、データなし
    Public Function DoReadAutoUpdateData(ByVal sFile As String) As Integer
        Dim sLines() As String

        Try
            sLines = System.IO.File.ReadAllLines(sFile)
        Catch ex As Exception
            ' A failed read returns before the clear, so the earlier data stays loaded.
            Return -1
        End Try

        DoInitAutoData()
        For Each sLine As String In sLines
            If sLine.Trim() = "" Then Continue For
            ' Rows past 1000 are ignored; blank lines are skipped before this check and are not
            ' counted.
            If G_AutoDataCnt >= GC_AUTODATA_MAX Then Exit For
            G_AutoDataCnt = G_AutoDataCnt + 1

            Dim intLoc As Integer = 1
            For intCnt As Integer = 1 To GC_PLCMEMR_NUM
                ' Val turns text that is not a number into 0.
                G_AutoData(G_AutoDataCnt, intCnt) = CInt(Val(KspGetField(intLoc, sLine)))
            Next
        Next

        If G_AutoDataCnt < 1 Then Return -1
        Return 0
    End Function

End Module

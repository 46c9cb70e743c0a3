''' <summary>
''' Copies the serial port names the system reports into JALDETROComPortName, 1-based, with
''' JALDETROComPortNameCnt as the count.
''' </summary>
Module KSPCOMPort

    ''' <summary>
    ''' このPCのCOMポート名（1から JALDETROComPortNameCnt まで）
    ''' </summary>
    Public JALDETROComPortName() As String = New String() {""}
    Public JALDETROComPortNameCnt As Integer = 0

    Public Sub KSPGetCOMPort()
        Dim sPorts() As String = System.IO.Ports.SerialPort.GetPortNames()
        JALDETROComPortNameCnt = sPorts.Length
        ' Element 0 is left Nothing, so with no ports the array holds only that element.
        ReDim JALDETROComPortName(JALDETROComPortNameCnt)
        For intCnt As Integer = 1 To JALDETROComPortNameCnt
            JALDETROComPortName(intCnt) = sPorts(intCnt - 1)
        Next
    End Sub

End Module

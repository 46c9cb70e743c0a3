''' <summary>
''' Buffers received message strings in one module-level FIFO queue. DoSetQueueRSRCV_CheckMax
''' empties the whole queue once more than 1000 entries are waiting, then adds the new one, and
''' enqueue errors are ignored. DoGetQueueRSRCV returns the oldest entry, or an empty string when
''' the queue is empty or the dequeue fails.
''' </summary>
Module ModQueueRSRCV

    Private Loc_QueueRSRCV As New Queue(Of String)

    Public Sub DoSetQueueRSRCV_CheckMax(ByVal sMsg As String)
        If (DoRetQueueCntRSRCV() > 1000) Then

            Call DoClearQueueRSRCV()

        End If

        Call DoSetQueueRSRCV(sMsg)
    End Sub

    Public Sub DoSetQueueRSRCV(ByVal sMsg As String)
        Try
            Call Loc_QueueRSRCV.Enqueue(sMsg)
        Catch ex As Exception

        End Try
    End Sub

    Public Function DoRetQueueCntRSRCV() As Integer
        Return Loc_QueueRSRCV.Count

    End Function

    Public Function DoGetQueueRSRCV() As String
        Try

            If (DoRetQueueCntRSRCV() < 1) Then
                Return ""
            End If

            Return Loc_QueueRSRCV.Dequeue()

        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Sub DoClearQueueRSRCV()

        While (DoRetQueueCntRSRCV() > 0)

            Call Loc_QueueRSRCV.Clear()

            System.Windows.Forms.Application.DoEvents()

        End While
    End Sub
End Module

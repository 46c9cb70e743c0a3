' Holds one module-wide first-in, first-out queue of strings. DoSetQueue1 or DoSetQueue1_CheckMax
' fill it, and DoGetQueue1 takes items one at a time; no locking is used.
Option Explicit On

Imports System
Imports System.Math
Imports System.String
Imports Microsoft.VisualBasic

Module ModQueue
    Private Loc_Queue1 As New Queue(Of String)

    Public Sub DoSetQueue1_CheckMax(ByVal sMsg As String)

        ' Clearing once the count exceeds 1000 caps the queue at 1001 items; the discarded
        ' messages are lost without notice.
        If DoRetQueueCnt1() > 1000 Then
            Call DoClearQueue1()
        End If
        Call DoSetQueue1(sMsg)

    End Sub

    Public Sub DoSetQueue1(ByVal sMsg As String)

        Try

            Loc_Queue1.Enqueue(sMsg)

        Catch ex As Exception

        End Try

    End Sub

    Public Function DoRetQueueCnt1() As Integer
        DoRetQueueCnt1 = Loc_Queue1.Count
    End Function

    Public Function DoGetQueue1() As String

        Dim sRet As String

        Try

            ' An empty queue returns "", which cannot be told apart from a queued empty string.
            If DoRetQueueCnt1() < 1 Then
                sRet = ""
            Else
                sRet = Loc_Queue1.Dequeue
            End If

        Catch ex As Exception
            sRet = ""
        End Try

        DoGetQueue1 = sRet

    End Function

    Public Sub DoClearQueue1()
        ' Repeats Clear, letting pending Windows messages run through DoEvents, until the count
        ' reads 0.
        While DoRetQueueCnt1() > 0
            Loc_Queue1.Clear()
            Application.DoEvents()
        End While

    End Sub

End Module

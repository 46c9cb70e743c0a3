''' <summary>
''' Builds text commands that set, reset, write and read device memory, and hands each one to the
''' main form's DoKeyenceSendCMD routine. Every button handler joins a command word, an address from
''' DoKeyenceMakeMemoryAdrStr and, where needed, a type suffix and data from DoKeyenceMakeDataStr.
''' Load sets the global G_IF_FrmKeyenceSndCmd flag, and FormClosed clears it and resets the main
''' form's start button and listen mode. The address, single value and ten-value array are held in
''' fields shared by all handlers.
''' </summary>
Public Class FrmKeyenceSndCmd

    Private Loc_MemoryAdr As Integer = 0
    Private Loc_Data As Integer = 0

    Private Const C_DATANUM As Integer = 10
    ''' <summary>
    ''' An upper bound of 10 gives eleven elements, but Init and the WRS handler use only indices 1
    ''' to 10.
    ''' </summary>
    Private Loc_DataMulti(C_DATANUM) As Integer
    Private Loc_TypeU As String = "U"
    Private Loc_TypeD As String = "D"

    ''' <summary>
    ''' Load sets this to 1 and the first Activated event resets it to 0.
    ''' </summary>
    Private Loc_FirstTime As Integer = 0

    Private Sub Init()
        Dim I As Integer
        For I = 1 To C_DATANUM
            Loc_DataMulti(I) = 0
        Next
    End Sub

    Private Sub FrmKeyenceSndCmd_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Loc_FirstTime = 0 Then Exit Sub
        Loc_FirstTime = 0
    End Sub
    Private Sub FrmKeyenceSndCmd_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        G_IF_FrmKeyenceSndCmd = False
        ' Closing this form also disables the main form's start button and sets its listen mode
        ' back to 0.
        FrmMain.btnStart.Enabled = False
        FrmMain.Loc_ListenMode = 0

    End Sub
    Private Sub FrmKeyenceSndCmd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = G_MyIcon

        G_IF_FrmKeyenceSndCmd = True

        Loc_FirstTime = 1
        Me.Top = FrmMain.Top
        ' Docks this form against the main form's right edge, overlapping it by 15 pixels.
        Me.Left = FrmMain.Left + FrmMain.Width - 15

        Init()

    End Sub

    '****f*****************************************************************
    '* NAME: btnCmdST_Click
    '*
    '* DESC:
    '* Klick auf "btnCmdST..." Button
    '*
    '* NOTES:
    '*
    '* IN: VOID
    '*
    '* OUT: VOID
    '*
    '************************************************************************
    Private Sub btnCmdST_Click(sender As Object, e As EventArgs) Handles btnCmdST.Click
        Dim StrSendMsg As String
        StrSendMsg = "ST MR" + DoKeyenceMakeMemoryAdrStr(Loc_MemoryAdr)
        FrmMain.DoKeyenceSendCMD(StrSendMsg)
    End Sub
    Private Sub btnCmdRS_Click(sender As Object, e As EventArgs) Handles btnCmdRS.Click
        Dim StrSendMsg As String
        StrSendMsg = "RS MR" + DoKeyenceMakeMemoryAdrStr(Loc_MemoryAdr)
        FrmMain.DoKeyenceSendCMD(StrSendMsg)
    End Sub
    Private Sub btnCmdWR_Click(sender As Object, e As EventArgs) Handles btnCmdWR.Click
        Dim StrSendMsg As String
        StrSendMsg = "WR DM" + DoKeyenceMakeMemoryAdrStr(Loc_MemoryAdr) + "." + Loc_TypeU + " " + DoKeyenceMakeDataStr(Loc_Data, Loc_TypeU)
        FrmMain.DoKeyenceSendCMD(StrSendMsg)
    End Sub
    Private Sub btnCmdWRS_Click(sender As Object, e As EventArgs) Handles btnCmdWRS.Click
        Dim I As Integer
        Dim StrSendMsg As String
        StrSendMsg = "WRS DM" + DoKeyenceMakeMemoryAdrStr(Loc_MemoryAdr) + "." + Loc_TypeU
        For I = 1 To C_DATANUM
            ' Each value gets a leading space, so the command reads "WRS DM", the address, ".U",
            ' then the ten values in index order.
            StrSendMsg = StrSendMsg + " " + DoKeyenceMakeDataStr(Loc_DataMulti(I), Loc_TypeU)
        Next
        FrmMain.DoKeyenceSendCMD(StrSendMsg)
    End Sub
    Private Sub btnCmdRD_Click(sender As Object, e As EventArgs) Handles btnCmdRD.Click
        Dim StrSendMsg As String
        ' The read uses type D for both the suffix and the data argument, while the writes use U.
        StrSendMsg = "RD DM" + DoKeyenceMakeMemoryAdrStr(Loc_MemoryAdr) + "." + Loc_TypeD + " " + DoKeyenceMakeDataStr(Loc_Data, Loc_TypeD)
        FrmMain.DoKeyenceSendCMD(StrSendMsg)
    End Sub
End Class

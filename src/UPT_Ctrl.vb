''' <summary>
''' Exposes the native functions of USB_PAT_Tower.dll to .NET code through DllImport. It also
''' defines Byte constants for lamp states, colours and buzzer pitches that callers pass as
''' arguments.
''' </summary>
Module UPT_Ctrl

    ''' <summary>
    ''' OFF_STATIC to PATT_KEEP use 0 to 5 and 9, and UPT_RED to UPT_CLR use 10 to 14, so no state
    ''' value coincides with a colour value.
    ''' </summary>
    Public Const OFF_STATIC As Byte = 0
    Public Const ON_STATIC As Byte = 1
    Public Const PATT_MOVE1 As Byte = 2
    Public Const PATT_MOVE2 As Byte = 3
    Public Const PATT_MOVE3 As Byte = 4
    Public Const PATT_MOVE4 As Byte = 5
    Public Const PATT_KEEP As Byte = 9
    Public Const UPT_RED As Byte = 10
    Public Const UPT_YEL As Byte = 11
    Public Const UPT_GRN As Byte = 12
    Public Const UPT_BLU As Byte = 13
    Public Const UPT_CLR As Byte = 14

    ' Buzzer pitch (BUZ_PITCH)
    Public Const BUZ_PITCH_OFF As Byte = 20
    ''' <summary>
    ''' BUZ_PITCH1 to BUZ_PITCH13 run without gaps from 21 to 33, so pitch n is 20 + n.
    ''' BUZ_PITCH_OFF is 20, and BUZ_PITCH_DFLT stands apart at 59.
    ''' </summary>
    Public Const BUZ_PITCH1 As Byte = 21
    Public Const BUZ_PITCH2 As Byte = 22
    Public Const BUZ_PITCH3 As Byte = 23
    Public Const BUZ_PITCH4 As Byte = 24
    Public Const BUZ_PITCH5 As Byte = 25
    Public Const BUZ_PITCH6 As Byte = 26
    Public Const BUZ_PITCH7 As Byte = 27
    Public Const BUZ_PITCH8 As Byte = 28
    Public Const BUZ_PITCH9 As Byte = 29
    Public Const BUZ_PITCH10 As Byte = 30
    Public Const BUZ_PITCH11 As Byte = 31
    Public Const BUZ_PITCH12 As Byte = 32
    Public Const BUZ_PITCH13 As Byte = 33
    Public Const BUZ_PITCH_DFLT As Byte = 59


    ''' <summary>
    ''' Each import binds to its named entry point with the Cdecl convention. If USB_PAT_Tower.dll
    ''' cannot be loaded, the failure surfaces as an exception on the first call rather than at
    ''' startup.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("USB_PAT_Tower.dll", _
     EntryPoint:="UPT_Open", _
      CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
      CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
     Public Function UPT_Open() As Int32
    End Function

    ''' <summary>
    ''' UPT_Close returns nothing, so callers cannot tell from it whether closing worked.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("USB_PAT_Tower.dll", _
         EntryPoint:="UPT_Close", _
         CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
         CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
    Public Sub UPT_Close()
    End Sub

    <System.Runtime.InteropServices.DllImport("USB_PAT_Tower.dll", _
             EntryPoint:="UPT_SetLight", _
             CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
             CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
    Public Function UPT_SetLight(ByVal color As Byte, _
 ByVal led_state As Byte) _
 As Int32
    End Function
    ''' <summary>
    ''' Parameters are positional in the declared order red, yel, grn, blu, clr, and the native side
    ''' receives them in exactly that order.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("USB_PAT_Tower.dll", _
     EntryPoint:="UPT_SetTower", _
     CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
     CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
 Public Function UPT_SetTower(ByVal red As Byte, _
 ByVal yel As Byte, _
 ByVal grn As Byte, _
 ByVal blu As Byte, _
 ByVal clr As Byte) _
 As Int32
    End Function

    <System.Runtime.InteropServices.DllImport("USB_PAT_Tower.dll", _
 EntryPoint:="UPT_SetBuz", _
 CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
 CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
Public Function UPT_SetBuz(ByVal buz_state As Byte, _
 ByVal limit As Byte) _
 As Int32
    End Function


    ''' <summary>
    ''' Takes the two arguments of UPT_SetBuz plus two pitch bytes; the BUZ_PITCH constants, all
    ''' below 256, fit these Byte parameters.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("USB_PAT_Tower.dll", _
 EntryPoint:="UPT_SetBuzEx", _
 CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
 CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
Public Function UPT_SetBuzEx(ByVal buz_state As Byte, _
 ByVal limit As Byte, _
 ByVal pitch1 As Byte, _
 ByVal pitch2 As Byte) _
 As Int32
    End Function


    <System.Runtime.InteropServices.DllImport("USB_PAT_Tower.dll", _
         EntryPoint:="UPT_Reset", _
         CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
         CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
    Public Function UPT_Reset() As Int32
    End Function


    ''' <summary>
    ''' UPT_GetFirmVer and UPT_GetDllVer return UInt16, unlike the Int32 results of the other calls,
    ''' so a caller storing them needs a type that holds 0 to 65535.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("USB_PAT_Tower.dll", _
     EntryPoint:="UPT_GetFirmVer", _
     CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
     CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
 Public Function UPT_GetFirmVer() As UInt16
    End Function

    <System.Runtime.InteropServices.DllImport("USB_PAT_Tower.dll", _
 EntryPoint:="UPT_GetDllVer", _
 CharSet:=System.Runtime.InteropServices.CharSet.Auto, _
 CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)> _
Public Function UPT_GetDllVer() As UInt16
    End Function

End Module

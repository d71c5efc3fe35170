' Declares platform-invoke bindings to color-settings functions exported from accore.dll, in four
' Get and four Set forms that take one to four settings structures. Each binding names its export
' by the decorated C++ symbol and the Cdecl convention, so both must match the native export
' exactly. Structures go ByRef as pointers, so the native side can read or fill them in place.
Imports System.Runtime.InteropServices


Namespace ColorInterop
''' <summary>
''' Module members are shared, so callers use these bindings directly by name; the empty bodies are
''' supplied by the runtime on the first call.
''' </summary>
Module NativeColors



    'AcColorSettings get/set
    <DllImport("accore.dll", EntryPoint:="?acedGetCurrentColors@@YA_NPEAUAcColorSettings@@@Z", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetCurrentColors(ByRef settings As OsnapzBG.ExtApp.AcColorSettings) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function



    ''' <summary>
    ''' The structures follow the parameter order of the decorated name; swapping them would hand
    ''' the native code the wrong structure at each address.
    ''' </summary>
    <DllImport("accore.dll", EntryPoint:="?acedGetCurrentColorsEx@@YA_NPEAUAcColorSettings@@PEAUAcColorSettingsEx@@@Z", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetCurrentColorsEx(ByRef settings As OsnapzBG.ExtApp.AcColorSettings, ByRef settingsEx As OsnapzBG.ExtApp.AcColorSettingsEx) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function



    ''' <summary>
    ''' U1 marshalling matters on every binding: default Boolean marshalling reads four bytes, while
    ''' the native result is a one-byte bool.
    ''' </summary>
    <DllImport("accore.dll", EntryPoint:="?acedGetCurrentColorsEx2@@YA_NPEAUAcColorSettings@@PEAUAcColorSettingsEx@@PEAUAcColorSettingsEx2@@@Z", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetCurrentColorsEx2(ByRef settings As OsnapzBG.ExtApp.AcColorSettings, ByRef settingsEx As OsnapzBG.ExtApp.AcColorSettingsEx, ByRef settingsEx2 As OsnapzBG.ExtApp.AcColorSettingsEx2) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function


    ''' <summary>
    ''' Widest Get form; each managed structure must match the native field layout, since the native
    ''' code writes through the pointers it receives.
    ''' </summary>
    <DllImport("accore.dll", EntryPoint:="?acedGetCurrentColorsEx3@@YA_NPEAUAcColorSettings@@PEAUAcColorSettingsEx@@PEAUAcColorSettingsEx2@@PEAUAcColorSettingsEx3@@@Z", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetCurrentColorsEx3(ByRef settings As OsnapzBG.ExtApp.AcColorSettings, ByRef settingsEx As OsnapzBG.ExtApp.AcColorSettingsEx, ByRef settingsEx2 As OsnapzBG.ExtApp.AcColorSettingsEx2,
                 ByRef settingsEx3 As OsnapzBG.ExtApp.AcColorSettingsEx3) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function


    ''' <summary>
    ''' The structure still travels ByRef because the native parameter is a pointer, not a copied
    ''' value.
    ''' </summary>
    <DllImport("accore.dll", EntryPoint:="?acedSetCurrentColors@@YA_NPEAUAcColorSettings@@@Z", CallingConvention:=CallingConvention.Cdecl)>
    Public Function SetCurrentColors(ByRef settings As OsnapzBG.ExtApp.AcColorSettings) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function


    <DllImport("accore.dll", EntryPoint:="?acedSetCurrentColorsEx@@YA_NPEAUAcColorSettings@@PEAUAcColorSettingsEx@@@Z", CallingConvention:=CallingConvention.Cdecl)>
    Public Function SetCurrentColorsEx(ByRef settings As OsnapzBG.ExtApp.AcColorSettings, ByRef settingsEx As OsnapzBG.ExtApp.AcColorSettingsEx) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function


    <DllImport("accore.dll", EntryPoint:="?acedSetCurrentColorsEx2@@YA_NPEAUAcColorSettings@@PEAUAcColorSettingsEx@@PEAUAcColorSettingsEx2@@@Z", CallingConvention:=CallingConvention.Cdecl)>
    Public Function SetCurrentColorsEx2(ByRef settings As OsnapzBG.ExtApp.AcColorSettings, ByRef settingsEx As OsnapzBG.ExtApp.AcColorSettingsEx, ByRef settingsEx2 As OsnapzBG.ExtApp.AcColorSettingsEx2) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function


    <DllImport("accore.dll", EntryPoint:="?acedSetCurrentColorsEx3@@YA_NPEAUAcColorSettings@@PEAUAcColorSettingsEx@@PEAUAcColorSettingsEx2@@PEAUAcColorSettingsEx3@@@Z", CallingConvention:=CallingConvention.Cdecl)>
    Public Function SetCurrentColorsEx3(ByRef settings As OsnapzBG.ExtApp.AcColorSettings, ByRef settingsEx As OsnapzBG.ExtApp.AcColorSettingsEx, ByRef settingsEx2 As OsnapzBG.ExtApp.AcColorSettingsEx2,
                ByRef settingsEx3 As OsnapzBG.ExtApp.AcColorSettingsEx3) As <MarshalAs(UnmanagedType.U1)> Boolean
    End Function


End Module
End Namespace

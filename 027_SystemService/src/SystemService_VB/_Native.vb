' Collects the native Windows CE and Windows Mobile calls and constants that a service uses, plus
' the platform-specific details of a barcode emulator program. Each emulator value is picked by
' Utils.IsWinCE. The class, title and command ID values have the types that the FindWindow and
' SendMessage declarations and the WM_COMMAND constant take.
Imports System.Runtime.InteropServices

Namespace SystemService_VB
Public Class _Native
    ''' <summary>
    ''' Every property reads IsWinCE again on each access, so no value is cached and each one
    ''' follows the running OS.
    ''' </summary>
    Public Class BarcodeEmulatorInfo
        Public Shared ReadOnly Property FileName() As String
            Get
                If Utils.IsWinCE = True Then
                    Return "\Windows\DEMO_ScanEmulator.exe"
                Else
                    Return "\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe"
                End If
            End Get
        End Property
        Public Shared ReadOnly Property WindowClass() As String
            Get
                If Utils.IsWinCE = True Then
                    Return "ScanEmul"
                Else
                    Return "__DRADERIO__BARCODE__EMULATOR__"
                End If
            End Get
        End Property
        Public Shared ReadOnly Property WindowTitle() As String
            Get
                If Utils.IsWinCE = True Then
                    Return "ScanEmul"
                Else
                    Return "BarcodeEmulator"
                End If
            End Get
        End Property
        ''' <summary>
        ''' The ID is typed UInteger, so it can be passed directly as the wParam of SendMessage.
        ''' </summary>
        Public Shared ReadOnly Property CloseID() As UInteger
            Get
                If Utils.IsWinCE = True Then
                    Return 40011
                Else
                    Return 40001
                End If
            End Get
        End Property
    End Class
    Enum PlaySoundFlags
        ''' <summary>
        ''' These are bit masks combined with Or. SND_ALIAS_ID contains the SND_ALIAS bit, and
        ''' SND_RESOURCE contains the SND_MEMORY bit.
        ''' </summary>
        SND_SYNC = &H0           ' play synchronously (default) 
        SND_ASYNC = &H1          ' play asynchronously 
        SND_NODEFAULT = &H2      ' silence (!default) if sound not found 
        SND_MEMORY = &H4         ' pszSound points to a memory file 
        SND_LOOP = &H8           ' loop the sound until next sndPlaySound 
        SND_NOSTOP = &H10        ' don't stop any currently playing sound 
        SND_NOWAIT = &H2000      ' don't wait if the driver is busy 
        SND_ALIAS = &H10000      ' name is a registry alias 
        SND_ALIAS_ID = &H110000  ' alias is a predefined ID
        SND_FILENAME = &H20000   ' name is file name 
        SND_RESOURCE = &H40004   ' name is resource name or atom 
    End Enum

    Class Utils

        Public Const WM_DESTROY As UInteger = &H2
        Public Const WM_CLOSE As UInteger = &H10
        Public Const WM_QUIT As UInteger = &H12
        Public Const WM_COMMAND As UInteger = &H111
        Public Const NETCF_WND_CLASS_NAME As String = "#NETCF_AGL_BASE_"

        ''' <summary>
        ''' The three arguments select the native declaration below. The sound plays asynchronously
        ''' from a file path, so this returns before playback ends, and only a positive native
        ''' result counts as success.
        ''' </summary>
        Public Shared Function PlaySound(ByVal szSound As String) As Boolean
            Dim iReturn As Integer = PlaySound(szSound, System.IntPtr.Zero, _
            PlaySoundFlags.SND_ASYNC Or _
            PlaySoundFlags.SND_FILENAME)
            If iReturn > 0 Then Return True Else Return False
        End Function

        ''' <summary>
        ''' Only the minor version is checked. For example, 5.2 gives False, while 5.1 or 6.0 give
        ''' True, whatever the major version is.
        ''' </summary>
        Public Shared ReadOnly Property IsWinCE() As Boolean
            Get
                If System.Environment.OSVersion.Version.Minor = 2 Then
                    Return False
                End If
                Return True
            End Get
        End Property

        Declare Function SendMessage Lib "coredll.dll" ( _
        ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As UInteger, ByVal lParam As UInteger) As IntPtr

        ''' <summary>
        ''' The Unicode modifier and the FindWindowW alias marshal both names as UTF-16 strings.
        ''' When no matching window exists, the result is IntPtr.Zero.
        ''' </summary>
        Declare Unicode Function FindWindow Lib "coredll.dll" Alias "FindWindowW" ( _
        ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

        Declare Function SetForegroundWindow Lib "coredll.dll" ( _
        ByVal hWnd As System.IntPtr) As Boolean

        Declare Function ShowWindow Lib "coredll.dll" ( _
        ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean

        ''' <summary>
        ''' Flags are Integer, the enum's underlying type, so PlaySoundFlags values combined with Or
        ''' pass straight through.
        ''' </summary>
        Declare Function PlaySound Lib "coredll.dll" ( _
        ByVal szSound As String, ByVal hModule As IntPtr, ByVal flags As Integer) As Integer

    End Class 'Utils

End Class
End Namespace

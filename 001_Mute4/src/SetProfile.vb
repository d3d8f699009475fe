' Switches the device's sound profile between ringing, vibrate and silent. Each public method
' builds a fresh SNDFILEINFO with only its sound type set and passes it to SndSetSound for every
' sound event at once. It then calls AudioUpdateFromRegistry so the audio system takes up the new
' setting. The three methods share no state and may be called in any order.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Public Class SetProfile

    <DllImport("coredll.dll", EntryPoint:="AudioUpdateFromRegistry")> _
    Private Shared Sub AudioUpdateFromRegistry()
    End Sub

    ''' <summary>
    ''' No values are written, so these take 0 to 3 in declaration order and are marshalled as
    ''' Integer; reordering the members changes what the native call receives.
    ''' </summary>
    Private Enum SND_SOUNDTYPE As Integer
        [On]
        File
        Vibrate
        None
    End Enum

    Private Enum SND_EVENT As Integer
        All = 0
        RingLine1 = 1
        RingLine2 = 2
        KnownCallerLine1 = 3
        RoamingLine1 = 4
        RingVoip = 5
    End Enum
    ''' <summary>
    ''' ByValTStr with SizeConst 260 makes both strings fixed inline character buffers, so the
    ''' structure has a fixed size when passed by reference.
    ''' </summary>
    Private Structure SNDFILEINFO

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szPathName As String

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String

        Public sstType As SND_SOUNDTYPE
    End Structure

    <DllImport("aygshell.dll", EntryPoint:="SndSetSound", SetLastError:=True)> _
    Private Shared Function SndSetSound(ByVal seSoundEvent As SND_EVENT, ByRef pSoundFileInfo As SNDFILEINFO, ByVal fSuppressUI As Boolean) As UInt32
    End Function


    Public Shared Sub SetProfileNormal()
        Dim sfiFile As New SNDFILEINFO()
        sfiFile.sstType = SND_SOUNDTYPE.On
        SndSetSound(SND_EVENT.All, sfiFile, True)
        ' This runs after SndSetSound so that the change just made is the one reloaded.
        AudioUpdateFromRegistry()
    End Sub

    Public Shared Sub SetProfileVibrate()
        Dim sfiFile As New SNDFILEINFO()
        sfiFile.sstType = SND_SOUNDTYPE.Vibrate
        SndSetSound(SND_EVENT.All, sfiFile, True)
        AudioUpdateFromRegistry()
    End Sub

    Public Shared Sub SetProfileMuted()
        Dim sfiFile As New SNDFILEINFO()
        sfiFile.sstType = SND_SOUNDTYPE.None
        SndSetSound(SND_EVENT.All, sfiFile, True)
        AudioUpdateFromRegistry()
    End Sub

End Class

' Runs a polling loop that watches the primary screen height and reacts when it changes away from
' 240 or 320 by playing a configured sound and, optionally, launching a configured program. Main
' owns the loop. Each pass sleeps 250 ms, rereads the settings from the SlideSound registry key,
' and stops once that key's Running value reads false. Sound wraps the native PlaySound call that
' playIn and playOut use.
Imports System
Imports System.Data
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Module Module1
    Public running As Boolean
    Private Declare Sub sapiSleep Lib "coredll" Alias "Sleep" (ByVal dwMilliseconds As Integer)
    'Registry Paths for hardcoded setting values
    Public regKey As String = "HKEY_LOCAL_MACHINE\Software\SlideSound\"
    ''' <summary>
    ''' Registry.GetValue returns the given default when the value name is absent, so a fresh
    ''' install falls back to these paths and flags.
    ''' </summary>
    Public slideInSound As String = Registry.GetValue(regKey, "SlideIn", "\Windows\Alarm4.wav")
    Public slideOutSound As String = Registry.GetValue(regKey, "SlideOut", "\Windows\Alarm4.wav")
    Public slideInApp As String = Registry.GetValue(regKey, "SlideInApp", "\Windows\calc.exe")
    Public slideOutApp As String = Registry.GetValue(regKey, "SlideOutApp", "\Windows\calc.exe")
    Public playSounds = Registry.GetValue(regKey, "PlaySounds", True)
    Public RunApps = Registry.GetValue(regKey, "RunApps", False)
    ''' <summary>
    ''' Starting height. Events fire only if this is 240 or 320, because it is updated only inside
    ''' the two branches of Main.
    ''' </summary>
    Public old_height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
    Public isDebug As Boolean = False

    'Sleep Thread
    Sub sSleep(ByVal lngMilliSec As Long)
        ' Zero or negative durations skip the native call entirely.
        If lngMilliSec > 0 Then
            sapiSleep(lngMilliSec)
        End If
    End Sub

    Sub Main(ByVal cmdArgs() As String)
        running = True
        ' Resets Running first so that a false value left over from an earlier stop does not end
        ' the loop on its first pass.
        Registry.SetValue(regKey, "Running", True)

        While running = True
            ' A change from 240 to any other height is treated as slide-in. For example, 240 to
            ' 320 fires once, and old_height then becomes 320, which arms the slide-out branch.
            If System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height <> old_height And old_height = 240 Then
                If playSounds Then
                    playIn()
                End If
                If RunApps Then
                    launchapp(slideInApp)
                End If
                old_height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
            ElseIf System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height <> old_height And old_height = 320 Then
                If playSounds Then
                    playOut()
                End If
                If RunApps Then
                    launchapp(slideOutApp)
                End If
                old_height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
            End If
            sSleep(250)

            ' Another process can stop the service by setting Running to false. The check happens
            ' once per poll, so it takes effect within about 250 ms plus any sound playback.
            If Registry.GetValue(regKey, "Running", False) = False Then
                Exit Sub
            End If

            ' Settings are reread on every pass, so edits take effect without a restart. Sound
            ' paths are reread in playIn and playOut instead.
            slideInApp = Registry.GetValue(regKey, "SlideInApp", "\Windows\calc.exe")
            slideOutApp = Registry.GetValue(regKey, "SlideOutApp", "\Windows\calc.exe")
            playSounds = Registry.GetValue(regKey, "PlaySounds", True)
            RunApps = Registry.GetValue(regKey, "RunApps", False)
            Application.DoEvents()
        End While
    End Sub

    Sub playIn()
        slideInSound = Registry.GetValue(regKey, "SlideIn", "\Windows\Alarm4.wav")
        Dim s As New Sound(slideInSound)
        s.Play()
    End Sub

    Sub playOut()
        slideOutSound = Registry.GetValue(regKey, "SlideOut", "\Windows\Alarm4.wav")
        Dim s As New Sound(slideOutSound)
        s.Play()
    End Sub

    Sub launchapp(ByVal appPath As String)
        If Not appPath = "" Then
            Try
                Dim startInfo As New System.Diagnostics.ProcessStartInfo
                startInfo.FileName = appPath
                startInfo.UseShellExecute = True

                System.Diagnostics.Process.Start(startInfo)
            Catch
                ' MsgBox is modal, so polling pauses until the user dismisses it.
                MsgBox("SlideSound couldn't run your application.")
            End Try
        End If
    End Sub

End Module

Public Class Sound

    Public Declare Function WCE_PlaySound Lib "CoreDll.dll" Alias "PlaySound" (ByVal szSound As String, _
                      ByVal hMod As IntPtr, ByVal flags As Integer) As Integer

    'Flags for playing sounds
    Private Enum Flags
        SND_SYNC = &H0           'play synchronously, default
        SND_ASYNC = &H1         'play asynchronously
        SND_NODEFAULT = &H2     'no default sound event
        SND_MEMORY = &H4        'lpszSoundName points to memory
        SND_LOOP = &H8          'loop the sound until next call Call WCE_PlaySound
        SND_NOSTOP = &H10       'don't stop any currently playing sound
        SND_NOWAIT = &H2000     'don't wait if driver is busy
        SND_ALIAS = &H10000     'name is a registry alias
        SND_ALIAS_ID = &H110000  'alias is a predefined ID
        SND_FILENAME = &H20000  'name is file name
        SND_RESOURCE = &H40004  'name is resource name or atom
    End Enum


    Private m_fileName As String
    Public Sub New(ByVal fileName As String)
        m_fileName = fileName
    End Sub

    Public Sub Play()
        ' Without SND_ASYNC, playback is synchronous and blocks the polling loop until the sound
        ' ends.
        WCE_PlaySound(m_fileName, IntPtr.Zero, Flags.SND_FILENAME)
    End Sub

End Class

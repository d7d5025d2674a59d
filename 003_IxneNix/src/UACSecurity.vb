Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Diagnostics
Public Class UACSecurity

    <DllImport("user32")>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As UInt32, ByVal wParam As UInt32, ByVal lParam As UInt32) As UInt32
    End Function

    Friend Const BCM_FIRST As Int16 = &H1600
    Friend Const BCM_SETSHIELD As Int16 = BCM_FIRST + &HC

    Public Shared Function IsAdmin() As Boolean
        Dim id As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim p As WindowsPrincipal = New WindowsPrincipal(id)
        Return p.IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    Public Shared Sub AddShieldToButton(ByVal b As Button)
        b.FlatStyle = FlatStyle.System
        SendMessage(b.Handle, BCM_SETSHIELD, 0, &HFFFFFFFFUI)
    End Sub

    Public Shared Sub RestartElevated(Optional ByVal args As String = "")
        Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
        startInfo.UseShellExecute = True
        startInfo.WorkingDirectory = Environment.CurrentDirectory
        startInfo.FileName = Application.ExecutablePath
        ' Indicating that process should be started with administrator rights.
        startInfo.Verb = "runas"

        If args <> "" Then
            startInfo.Arguments = args
        End If

        Try
            Dim p As Process = Process.Start(startInfo)
        Catch ex As System.ComponentModel.Win32Exception
            ' Cancelled by user.
            Return
        End Try

        Application.Exit()
    End Sub

    Public Shared Sub Restart()
        Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
        startInfo.UseShellExecute = True
        startInfo.WorkingDirectory = Environment.CurrentDirectory
        startInfo.FileName = Application.ExecutablePath

        Try
            Dim p As Process = Process.Start(startInfo)
        Catch ex As System.ComponentModel.Win32Exception
            ' Cancelled by user.
            Return
        End Try

        Application.Exit()
    End Sub


    Public Shared Sub RestartWithoutQuit()
        Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
        startInfo.UseShellExecute = True
        startInfo.WorkingDirectory = Environment.CurrentDirectory
        startInfo.FileName = Application.ExecutablePath

        Try
            Dim p As Process = Process.Start(startInfo)
        Catch ex As System.ComponentModel.Win32Exception
            ' Cancelled by user.
            Return
        End Try

    End Sub


End Class

' Runs an external DHCP server as a child process. Initialize writes the server's ini from a base
' ini with ROOT= pointing at the working folder. StartServer runs Initialize first while that
' folder is still empty, and StopServer kills only a started, still running process.
Imports System.IO
Imports System.Diagnostics

Public Class DhcpServerLauncher

  Dim info As New ProcessStartInfo
  Dim proc As New Process
  Dim started As Boolean = False

  Dim dir As String = ""
  Dim exe As String = "dhcpsrv.exe"
  Dim ini As String = "dhcpsrv.ini"
  Dim ini_base As String = "dhcpsrv_base.ini"


  '#####################################################################################################################
  Public Sub Initialize()

    ' working dir for DHCPSRV
    dir = Path.Combine(My.Computer.FileSystem.CurrentDirectory, "Files", "DHCPSvr")

    ' creating ini file for dhcpserver from base ini-file
    Dim reader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(Path.Combine(dir, ini_base))
    ' Passing False overwrites any existing ini instead of appending to it.
    Dim writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Path.Combine(dir, ini), False)

    While reader.Peek > -1
      Dim zeile As String = reader.ReadLine

      ' set prefix folder path
      If zeile.Contains("ROOT=") Then
        ' A line containing ROOT= anywhere is replaced whole, so "ROOT=C:\old" becomes ROOT=
        ' followed by the working folder.
        writer.WriteLine("ROOT=" & dir)
      Else
        writer.WriteLine(zeile)
      End If

    End While

    info.FileName = Path.Combine(dir, exe)
    info.Arguments = "-runapp"
    proc.StartInfo = info

    reader.Close()
    writer.Close()

  End Sub

  '#####################################################################################################################
  Public Sub StartServer()

    ' An empty folder means Initialize has not run yet.
    If dir.Equals("") Then
      Initialize()
    End If

    Try
      ' Process.Start returns False when no new process resource is started, leaving started
      ' False.
      started = proc.Start()
    Catch ex As Exception
      ' On failure, started keeps its earlier value.
      MsgBox("The DHCP server could not be started: " & ex.Message)
    End Try

  End Sub

  '#####################################################################################################################
  Public Sub StopServer()
    ' Only a server that StartServer started has a process to check and kill.
    If started AndAlso proc.HasExited = False Then
      proc.Kill()
    End If
  End Sub

End Class

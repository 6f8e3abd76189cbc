Imports System.IO
Imports System.Windows.Forms
Imports TUtilCyrelin58Mesh
Imports Xunit

' One class, so the tests that set the process's current directory never run in parallel.
Public Class LauncherTests

  ''' <summary>
  ''' Makes a unique temp root with Files\DHCPSvr beneath it and sets it as the process's current
  ''' directory; the tests expect the launcher to read and write its ini files in that folder, which
  ''' is returned.
  ''' </summary>
  Private Shared Function NewDhcpDir() As String
    Dim root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Dim dir As String = Path.Combine(root, "Files", "DHCPSvr")
    Directory.CreateDirectory(dir)
    Directory.SetCurrentDirectory(root)
    Return dir
  End Function

  <Fact>
  Public Sub MainRunsTheServerWhileTheWindowIsOpen()
    Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
    Dim dir As String = NewDhcpDir()
    File.Copy(Path.Combine(bin, "Files", "DHCPSvr", "dhcpsrv_base.ini"), Path.Combine(dir, "dhcpsrv_base.ini"))
    File.Copy(Path.Combine(bin, "dhcpsrv.exe"), Path.Combine(dir, "dhcpsrv.exe"))
    Dim log As String = Path.Combine(dir, "dhcpsrv.log")
    Dim lines As String() = {}
    Dim window As Form = Nothing
    ' Runs once Main's message loop goes idle and blocks it, polling up to 20 s for the server's
    ' two log lines, then closes the window so Application.Run returns.
    Dim close As EventHandler =
      Sub()
        ' Setting window on the first pass turns every later Idle event into a no-op.
        If window IsNot Nothing OrElse Application.OpenForms.Count = 0 Then Return
        window = Application.OpenForms(0)
        Dim waited As Integer = 0
        While lines.Length < 2 AndAlso waited < 20000
          Threading.Thread.Sleep(100)
          waited += 100
          If File.Exists(log) Then lines = File.ReadAllLines(log)
        End While
        window.Close()
      End Sub
    AddHandler Application.Idle, close
    Try
      Program.Main()
    Finally
      RemoveHandler Application.Idle, close
    End Try

    Assert.Equal("Signal", window.Text)
    Assert.True(window.IsDisposed)
    Assert.Equal("ROOT=" & dir, lines(1))
    Dim stopped As Boolean
    ' GetProcessById throws ArgumentException once the process is gone, so that also counts as
    ' stopped.
    Try
      stopped = Process.GetProcessById(CInt(lines(0))).WaitForExit(5000)
    Catch ex As ArgumentException
      stopped = True
    End Try
    Assert.True(stopped)
  End Sub

  <Fact>
  Public Sub InitializeRewritesRootAndOverwritesTheIni()
    Dim dir As String = NewDhcpDir()
    ' Running Initialize twice checks that dhcpsrv.ini is overwritten, not appended to, and that
    ' only the ROOT line changes.
    File.WriteAllLines(Path.Combine(dir, "dhcpsrv_base.ini"), {"[SETTINGS]", "ROOT=C:\old", "IPPOOL_1=192.168.0.2-50"})
    Dim launcher As New DhcpServerLauncher
    launcher.Initialize()
    launcher.Initialize()

    Assert.Equal({"[SETTINGS]", "ROOT=" & dir, "IPPOOL_1=192.168.0.2-50"}, File.ReadAllLines(Path.Combine(dir, "dhcpsrv.ini")))
  End Sub

  <Fact>
  Public Sub StartServerReportsAMissingServerAndStopPassesOver()
    Dim dir As String = NewDhcpDir()
    ' No dhcpsrv.exe is copied here, so the start fails; the handler records and closes the form
    ' shown, letting StartServer return.
    File.WriteAllText(Path.Combine(dir, "dhcpsrv_base.ini"), "ROOT=" & vbLf)
    Dim shown As String = Nothing
    Dim close As EventHandler =
      Sub()
        If Application.OpenForms.Count = 0 Then Return
        shown = Application.OpenForms(0).Text
        Application.OpenForms(0).Close()
      End Sub

    Dim launcher As New DhcpServerLauncher
    AddHandler Application.Idle, close
    Try
      launcher.StartServer()
    Finally
      RemoveHandler Application.Idle, close
    End Try
    ' Stopping after a failed start must pass without throwing.
    launcher.StopServer()

    Assert.True(File.Exists(Path.Combine(dir, "dhcpsrv.ini")))
    Assert.Equal("TUtilCyrelin58Mesh", shown)
  End Sub

End Class

''' <summary>
''' Runs the launcher's server only while the Signal window's message loop stays open.
''' </summary>
Public Module Program

  <STAThread()>
  Public Sub Main()
    Dim launcher As New DhcpServerLauncher
    launcher.StartServer()
    Application.Run(New Signal)
    launcher.StopServer()
  End Sub

End Module

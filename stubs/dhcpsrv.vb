' Stand-in for dhcpsrv.exe, an outside DHCP server program for Windows that no registry serves.
' Started with -runapp, it reads the dhcpsrv.ini beside it, writes its process id and the ROOT line
' it read to dhcpsrv.log beside it, and runs until it is killed. It hands out no addresses and sends
' nothing on any network.
Imports System.IO

Module Server

  Sub Main(args As String())
    If Array.IndexOf(args, "-runapp") < 0 Then Return
    Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
    Dim root As String = Array.Find(File.ReadAllLines(Path.Combine(dir, "dhcpsrv.ini")), Function(l) l.StartsWith("ROOT="))
    File.WriteAllText(Path.Combine(dir, "dhcpsrv.log"), Process.GetCurrentProcess.Id & vbLf & root & vbLf)
    Threading.Thread.Sleep(Threading.Timeout.Infinite)
  End Sub

End Module

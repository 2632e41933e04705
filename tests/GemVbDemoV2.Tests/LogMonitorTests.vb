Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>The HSMS log monitor that formMain's HSMSﾛｸﾞﾓﾆﾀｰ起動 starts.</summary>
<Collection("engine")>
Public Class LogMonitorTests
    Private ReadOnly sim As Sim
    Public Sub New(s As Sim)
        sim = s
    End Sub

    ''' <summary>
    ''' The logmon2.exe processes this process has started, by id (Mono names a program it runs
    ''' after itself, so GetProcessesByName does not find them).
    ''' </summary>
    Private Shared Function LogMonitors() As List(Of Process)
        Dim [me] As String = Process.GetCurrentProcess().Id.ToString()
        Dim found As New List(Of Process)
        For Each p As Process In Process.GetProcesses()
            Try
                Dim stat As String = File.ReadAllText("/proc/" & p.Id & "/stat")
                If stat.Substring(stat.LastIndexOf(")"c) + 2).Split(" "c)(1) = [me] AndAlso
                    File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("logmon2.exe") Then found.Add(p)
            Catch ex As IOException
            End Try
        Next
        Return found
    End Function

    <Fact>
    Public Sub HsmsLogMonitorStartsWithTheLocalAddress()
        sim.Run(Sub()
                    sim.Side(1)
                    Try
                        Dim log As String = sim.LogOf(Sub() Click(sim.Main, "btnHSMSMon"))
                        Assert.Contains(" ! logmon2.exeを起動しました。", log)
                        Dim ip As String = log.Substring(log.IndexOf("    ip = ") + 9).Split({vbCr, vbLf}, StringSplitOptions.None)(0)
                        PumpUntil(Function() LogMonitors().Count > 0, 3000)
                        Dim p As Process = Assert.Single(LogMonitors())
                        Assert.EndsWith("logmon2.exe" & vbNullChar & ip & vbNullChar, File.ReadAllText("/proc/" & p.Id & "/cmdline"))
                    Finally
                        For Each p As Process In LogMonitors()
                            p.Kill()
                        Next
                    End Try
                End Sub)
    End Sub
End Class

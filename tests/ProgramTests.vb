''' <summary>
''' The program as a process: the in-use file and the ways it ends itself.
''' </summary>
Public Class ProgramTests
  <Fact>
  Public Sub StartIsRefusedWhileEveryoneOffExists()
    Dim strRoot As String = NewRoot()
    File.WriteAllText(Path.Combine(strRoot, "Everyone Off.txt"), "")

    Using prc As Process = StartExe(strRoot)
      Assert.True(prc.WaitForExit(15000))
    End Using
    Assert.False(File.Exists(InUseFile(strRoot)))
  End Sub

  <Theory>
  <InlineData("Everyone Off.txt")>
  <InlineData("EveryoneOff.txt")>
  Public Sub EveryoneOffEndsTheProgramAndRemovesTheInUseFile(ByVal strName As String)
    Dim strRoot As String = NewRoot()

    Using prc As Process = StartExe(strRoot)
      Assert.True(Pump(Function() File.Exists(InUseFile(strRoot)), 15))
      Assert.False(prc.HasExited)
      File.WriteAllText(Path.Combine(strRoot, strName), "")
      Assert.True(prc.WaitForExit(10000))
    End Using
    Assert.False(File.Exists(InUseFile(strRoot)))
  End Sub

  <Fact>
  Public Sub AbortErrorEndsTheProgram()
    Dim strRoot As String = NewRoot()
    Dim strLog As String = Path.Combine(strRoot, "LogFile- Line Status.txt")
    Dim strLink As String = Path.Combine(strRoot, "AB", "Shared Files", "Processor ABORT: 2.txt")
    ' A Processor file that cannot be read, whose name puts "ABORT:" in the error. The program
    ' ends once the banner has shown it and no newer error follows.
    Process.Start("ln", "-s missing """ & strLink & """").WaitForExit()

    Using prc As Process = StartExe(strRoot)
      Assert.True(Pump(Function() File.Exists(strLog), 15))
      File.Delete(strLink)
      Assert.True(prc.WaitForExit(15000))
    End Using
    Assert.Contains("ABORT:", File.ReadAllText(strLog))
    Assert.False(File.Exists(InUseFile(strRoot)))
  End Sub
End Class

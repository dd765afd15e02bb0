<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Data roots in temporary folders, and the form driven the way a user drives it.
''' </summary>
Friend Module Helpers
  Public ReadOnly strExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TrackerLineStatus.exe")

  ''' <summary>
  ''' A copy of the sample data root in a new temporary folder, without a trailing separator.
  ''' </summary>
  Public Function NewRoot() As String
    Dim strRoot As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Dim strSample As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    For Each strFile As String In Directory.GetFiles(strSample, "*", SearchOption.AllDirectories)
      Dim strCopy As String = strRoot & strFile.Substring(strSample.Length)
      Directory.CreateDirectory(Path.GetDirectoryName(strCopy))
      File.Copy(strFile, strCopy)
    Next
    Return strRoot
  End Function

  ''' <summary>
  ''' Writes a Processor file: lines, common names, cycles, status records and job records.
  ''' </summary>
  Public Sub WriteProcessor(ByVal strFile As String, ByVal strLines As String, ByVal strNames As String, _
                            ByVal strCycles As String, ByVal strStatus As String, ByVal strJobs As String)
    Directory.CreateDirectory(Path.GetDirectoryName(strFile))
    File.WriteAllText(strFile, strLines & vbCrLf & vbCrLf & strNames & vbCrLf & vbCrLf & strCycles & vbCrLf & vbCrLf & _
                      strStatus & "*****" & vbCrLf & strJobs)
  End Sub

  ''' <summary>
  ''' Opens the main form on a data root and waits for its first update.
  ''' </summary>
  Public Function OpenForm(ByVal strRoot As String) As frmMain
    strError = ""
    strCurrentDirectory = strRoot & "\"
    Dim frm As New frmMain
    frm.Show()
    Pump(Function() FormArray(frm, "lblJob").Length > 0, 5)
    Return frm
  End Function

  ''' <summary>
  ''' Stops the form's timers and disposes it; closing it would end the test process.
  ''' </summary>
  Public Sub Shut(ByVal frm As frmMain)
    For Each tmr As Timer In New Timer() {frm.tmrClock, frm.tmrError, frm.tmrInUse, frm.tmrScroll, frm.tmrUpdate}
      tmr.Enabled = False
    Next
    frm.Dispose()
  End Sub

  ''' <summary>
  ''' Runs the message loop until the condition holds or the seconds pass; returns the condition.
  ''' </summary>
  Public Function Pump(ByVal fncDone As Func(Of Boolean), ByVal dblSeconds As Double) As Boolean
    Dim dteEnd As Date = Now.AddSeconds(dblSeconds)
    Do
      Application.DoEvents()
      If fncDone() Then Return True
      Threading.Thread.Sleep(20)
    Loop While Now < dteEnd
    Return fncDone()
  End Function

  ''' <summary>
  ''' Sets the window state as a window manager reports it. Mono's WinForms here never reads a
  ''' maximised state back from the X server, so its cached copy of that state is set too.
  ''' </summary>
  Public Sub ReportWindowState(ByVal frm As Form, ByVal state As FormWindowState)
    frm.WindowState = state
    Dim hwnd As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.Hwnd").GetMethod("ObjectFromHandle").Invoke(Nothing, New Object() {frm.Handle})
    hwnd.GetType().GetField("cached_window_state", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(hwnd, state)
  End Sub

  ''' <summary>
  ''' One of the form's private arrays of element panels or labels.
  ''' </summary>
  Public Function FormArray(ByVal frm As frmMain, ByVal strName As String) As Control()
    Return GetType(frmMain).GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
  End Function

  ''' <summary>
  ''' The shown elements' texts of one label kind, in element order.
  ''' </summary>
  Public Function Shown(ByVal frm As frmMain, ByVal strName As String) As String()
    Dim pnlElements As Control() = FormArray(frm, "Elements")
    Return FormArray(frm, strName).Where(Function(lbl, idx) pnlElements(idx).Visible).Select(Function(lbl) lbl.Text).ToArray()
  End Function

  ''' <summary>
  ''' Raises a control's event as a user's action does, such as "OnClick".
  ''' </summary>
  Public Sub Raise(ByVal ctl As Control, ByVal strMethod As String, ByVal e As EventArgs)
    ctl.GetType().GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {e})
  End Sub

  ''' <summary>
  ''' Starts the program as a user does, in the data root.
  ''' </summary>
  Public Function StartExe(ByVal strRoot As String) As Process
    Dim psi As New ProcessStartInfo("mono", """" & strExe & """") With {.WorkingDirectory = strRoot, .UseShellExecute = False}
    Return Process.Start(psi)
  End Function

  Public Function InUseFile(ByVal strRoot As String) As String
    Return Path.Combine(strRoot, "In Use- Line Status " & Environment.MachineName & ".txt")
  End Function
End Module

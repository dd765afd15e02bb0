''' <summary>
''' The main form's jobs, on copies of the sample data root.
''' </summary>
Public Class FormTests
  ''' <summary>
  ''' Line names in element order, as the sample data root shows them; the fifth, AB-3 Spare, is the
  ''' one the tests below treat as having no job.
  ''' </summary>
  Private ReadOnly strLines As String() = {"AB-1 Paint Line", "AB-2 Press", "CD-1 Assembly", "CD-2 Pack Out", "AB-3 Spare"}

  <Fact>
  Public Sub StartTitlesTheWindowWithTheVersion()
    Dim frm As frmMain = OpenForm(NewRoot())
    Assert.Equal("Tracker Line Status v1.0.0", frm.Text)
    Shut(frm)
  End Sub

  <Fact>
  Public Sub LineStatusShowsTheNewestProcessorFileOfEachUnit()
    Dim strRoot As String = NewRoot()
    ' Processor 2 sits beside the sample's Processor 1 in the AB unit, so the form must choose it
    ' as the newer file.
    Dim strNewest As String = Path.Combine(strRoot, "AB", "Shared Files", "Processor 2.txt")
    ' The status records come out of order; a unit without States is left out.
    WriteProcessor(strNewest, "AB-1" & vbTab & "AB-2" & vbTab, "AB-1 Paint Line" & vbTab & "AB-2 Press" & vbTab & "AB-3 Spare" & vbTab, _
                   "AB-1 Cycles: 43." & vbTab & "AB-2 Cycles: 7." & vbTab, _
                   "AB-2\Job 1002 [Group B] Bracket" & vbTab & "AB-2" & vbTab & "COLOR_Yellow" & vbTab & "COLOR_Red" & vbCrLf & _
                   "AB-1\Job 1001 [Group A] Widget" & vbTab & "AB-1" & vbTab & "COLOR_Green" & vbTab & "COLOR_Lime" & vbCrLf, "")
    WriteProcessor(Path.Combine(strRoot, "EF", "Shared Files", "Processor 1.txt"), "EF-1" & vbTab, "EF-1 Oven" & vbTab, "", _
                   "EF-1\Job 3001 [Group A] Tray" & vbTab & "EF-1" & vbTab & "COLOR_Red" & vbTab & "COLOR_Red" & vbCrLf, "")
    Directory.CreateDirectory(Path.Combine(strRoot, "EF", "Cycles"))

    Dim frm As frmMain = OpenForm(strRoot)
    Dim lblJob As Control() = FormArray(frm, "lblJob")
    Assert.Equal(strLines, Shown(frm, "lblTrackerLine"))
    ' Cycles taken from "AB-1 Cycles: 43." appear with a leading space; AB-3 Spare has no cycles
    ' entry and shows an empty text.
    Assert.Equal({" 43", " 7", " 315", " 88", ""}, Shown(frm, "lblCycles"))
    ' The status records list AB-2 first, yet the first element gets AB-1's job, so records are
    ' matched by line, not by position; the text after the group bracket follows the common name.
    Assert.Equal("AB-1 Paint Line" & vbLf & "  Widget", lblJob(0).Text)
    Assert.Equal({Color.Green, Color.LightGray}, {lblJob(0).BackColor, lblJob(0).ForeColor})
    Assert.Equal({Color.Yellow, Color.Black}, {lblJob(1).BackColor, lblJob(1).ForeColor})
    Assert.Equal(" ", lblJob(4).Text)
    ' A line without a status record gets a single space and blends into its element panel's
    ' background.
    Assert.Equal(FormArray(frm, "Elements")(4).BackColor, lblJob(4).BackColor)

    File.WriteAllText(strNewest, File.ReadAllText(strNewest).Replace("AB-1 Cycles: 43.", "AB-1 Cycles: 44."))
    ' The file changes in place while the form runs, and the new count must appear within 3
    ' seconds without reopening the form.
    Assert.True(Pump(Function() Shown(frm, "lblCycles")(0) = " 44", 3))

    ' A line whose name starts with another line's name keeps its own common name and cycles.
    WriteProcessor(strNewest, "AB-1" & vbTab & "AB-10" & vbTab, "AB-1 Paint Line" & vbTab & "AB-10 Wash" & vbTab, _
                   "AB-1 Cycles: 43." & vbTab & "AB-10 Cycles: 9." & vbTab, _
                   "AB-10\Job 1010 [Group D] Tray" & vbTab & "AB-10" & vbTab & "COLOR_Red" & vbTab & "COLOR_Lime" & vbCrLf, "")
    Assert.True(Pump(Function() Shown(frm, "lblTrackerLine")(0) = "AB-10 Wash", 3))
    ' AB-10 must show its own 9, not AB-1's 43, even though "AB-1" is a prefix of its name.
    Assert.Equal(" 9", Shown(frm, "lblCycles")(0))
    Shut(frm)
  End Sub

  <Fact>
  Public Sub FilterAppliesOnEnterToTheLineAndTheJobColour()
    Dim frm As frmMain = OpenForm(NewRoot())

    frm.txtSearchKey.Text = "cd"
    ' OnKeyPress is invoked by reflection with Enter as the key, the same path a typed Enter
    ' takes.
    Raise(frm.txtSearchKey, "OnKeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
    ' Lowercase "cd" still matches the CD lines, so the match ignores case.
    Assert.True(Pump(Function() Shown(frm, "lblTrackerLine").SequenceEqual({"CD-1 Assembly", "CD-2 Pack Out"}), 3))

    frm.txtSearchKey.Text = "orange"
    Raise(frm.txtSearchKey, "OnKeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
    ' "orange" is in neither line name, so CD-2 Pack Out can only be matched through its job
    ' colour.
    Assert.True(Pump(Function() Shown(frm, "lblTrackerLine").SequenceEqual({"CD-2 Pack Out"}), 3))

    ' Typed text without Enter is not applied.
    frm.txtSearchKey.Text = "AB"
    Pump(Function() False, 1.5)
    Assert.Equal({"CD-2 Pack Out"}, Shown(frm, "lblTrackerLine"))
    Shut(frm)
  End Sub

  <Fact>
  Public Sub DemoFilePresetsTheGroupFilter()
    Dim strRoot As String = NewRoot()
    File.WriteAllText(Path.Combine(strRoot, "Demo.txt"), "")

    Dim frm As frmMain = OpenForm(strRoot)
    Assert.Equal("Group", frm.txtSearchKey.Text)
    Assert.Equal(strLines.Take(4), Shown(frm, "lblTrackerLine"))
    Shut(frm)
  End Sub

  <Fact>
  Public Sub FieldShowsNameAndValueOnEachJob()
    Dim strRoot As String = NewRoot()
    Dim frm As frmMain = OpenForm(strRoot)
    Dim lblField As Control() = FormArray(frm, "lblField")
    ' Only the first group's fields are offered.
    Assert.Equal({"", "Part", "Quantity"}, frm.cmbField.Items.Cast(Of String)())

    frm.cmbField.SelectedItem = "Quantity"
    ' WinForms raises SelectionChangeCommitted only for a user's choice, not when SelectedItem is
    ' set in code, so the test raises it itself.
    Raise(frm.cmbField, "OnSelectionChangeCommitted", EventArgs.Empty)
    Assert.True(Pump(Function() lblField(2).Visible, 3))
    ' Each of the four jobs shows the chosen field as "name = value", in element order.
    Assert.Equal({"Quantity = 500", "Quantity = 120", "Quantity = 80", "Quantity = 900"}, lblField.Take(4).Select(Function(lbl) lbl.Text))
    Assert.False(lblField(4).Visible)

    ' A record without the field shows none, though a later record has it.
    Dim strFile As String = Path.Combine(strRoot, "AB", "Shared Files", "Processor 1.txt")
    ' Removing "Quantity = 500" with its tab takes the field out of AB-1's record in the sample
    ' Processor 1.
    File.WriteAllText(strFile, File.ReadAllText(strFile).Replace("Quantity = 500" & vbTab, ""))
    Assert.True(Pump(Function() Not lblField(0).Visible, 3))
    Shut(frm)
  End Sub

  <Fact>
  Public Sub JobDetailsOpenOnTheJobAndCloseOnTheText()
    Dim frm As frmMain = OpenForm(NewRoot())
    Dim lblJob As Control() = FormArray(frm, "lblJob")

    Raise(lblJob(4), "OnClick", EventArgs.Empty)
    Assert.False(frm.pnlJobDetails.Visible)

    Raise(lblJob(1), "OnClick", EventArgs.Empty)
    Assert.True(frm.pnlJobDetails.Visible)
    ' The text starts with the indented common name and job, then every record line indented by
    ' two spaces, and must end in vbCr followed by vbCrLf.
    Assert.Equal("  AB-2 Press" & vbCrLf & "    Job 1002 [Group B] Bracket" & vbCrLf & "  [Job]" & vbCrLf & "  Part = Bracket" & vbCrLf & _
                 "  Quantity = 120" & vbCrLf & "  [Detail]" & vbCrLf & "  Operator = Lee" & vbCr & vbCrLf, frm.txtJobDetails.Text)
    Assert.Equal(Color.Yellow, frm.txtJobDetails.BackColor)

    Raise(frm.txtJobDetails, "OnClick", EventArgs.Empty)
    Assert.False(frm.pnlJobDetails.Visible)

    ' The last record of the last unit is shown whole.
    Raise(lblJob(3), "OnClick", EventArgs.Empty)
    Assert.EndsWith("  Operator = Ray" & vbCr & vbCrLf, frm.txtJobDetails.Text)
    Shut(frm)
  End Sub

  <Fact>
  Public Sub AutoScrollMovesOneElementAfterTheWaitAndReturnsAtTheEnd()
    Dim frm As frmMain = OpenForm(NewRoot())
    ' Two elements a column: three columns overflow a view 880 wide.
    frm.ClientSize = New Size(900, 360)
    ' Pump with a False condition just waits 1.5 seconds, so the resize is laid out before
    ' auto-scroll is chosen.
    Pump(Function() False, 1.5)
    Dim dteChosen As Date = Now
    frm.cmbAutoScroll.SelectedIndex = 1

    ' Left = -425 means one step moves the panel by 425 pixels; three such columns need 1275
    ' pixels, more than the 880 the view holds.
    Assert.True(Pump(Function() frm.pnlElements.Left = -425, 8))
    Assert.True((Now - dteChosen).TotalSeconds >= 4)
    ' After one step the last two columns, 850 pixels, fit in 880, so the next move takes the
    ' panel back to 0.
    Assert.True(Pump(Function() frm.pnlElements.Left = 0, 8))

    ' With elements hidden by a filter it goes on: three elements overflow a view 580 wide.
    frm.ClientSize = New Size(600, 360)
    ' The filter keeps the three AB lines; in columns of two they need two columns, 850 pixels at
    ' 425 each, which still overflow 580.
    frm.txtSearchKey.Text = "AB"
    Raise(frm.txtSearchKey, "OnKeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
    Assert.True(Pump(Function() frm.pnlElements.Left = -425, 8))
    Shut(frm)
  End Sub

  <Fact>
  Public Sub ScoreboardIsOfferedWhenMaximisedAndLeftOnRestore()
    Dim strRoot As String = NewRoot()
    Dim frm As frmMain = OpenForm(strRoot)
    Dim pnlScoreboard As Control() = FormArray(frm, "ScoreboardElements")
    Dim lblIndicator As Control() = FormArray(frm, "lblScoreboardIndicator")
    Assert.False(frm.btnView.Visible)

    ReportWindowState(frm, FormWindowState.Maximized)
    Assert.True(Pump(Function() frm.btnView.Visible, 3))
    frm.btnView.PerformClick()
    ' The switch is awaited rather than asserted at once, since it may show only after the message
    ' loop runs.
    Assert.True(Pump(Function() pnlScoreboard(0).Visible And Not FormArray(frm, "Elements")(0).Visible, 3))
    Assert.Equal("Switch to normal view", frm.btnView.Text)
    Dim lblLine As Control = FormArray(frm, "lblScoreboardTrackerLine")(0)
    Assert.Equal("Paint Line", lblLine.Text)
    Assert.Equal(Color.Lime, lblIndicator(0).BackColor)
    ' The text is drawn at the pixel size it was measured at.
    Assert.Equal(New Font(lblLine.Font.FontFamily, CSng((pnlScoreboard(0).Height * 0.6) \ 2), GraphicsUnit.Pixel).Height, lblLine.Font.Height)

    ' The line without a job hides its indicator; the element shows one again once its line has a job.
    Assert.False(lblIndicator(4).Visible)
    Dim strFile As String = Path.Combine(strRoot, "AB", "Shared Files", "Processor 1.txt")
    ' The new record goes just before "*****", the marker that WriteProcessor puts between the
    ' status records and the job records, so it is read as AB-3's status.
    File.WriteAllText(strFile, File.ReadAllText(strFile).Replace("*****", "AB-3\Job 1003 [Group D] Shelf" & vbTab & "AB-3" & vbTab & _
                                                                  "COLOR_Purple" & vbTab & "COLOR_Red" & vbCrLf & "*****"))
    Assert.True(Pump(Function() lblIndicator(4).Visible, 3))

    ReportWindowState(frm, FormWindowState.Normal)
    Assert.True(Pump(Function() FormArray(frm, "Elements")(0).Visible And Not pnlScoreboard(0).Visible, 5))
    Assert.Equal("Switch to scoreboard view", frm.btnView.Text)
    Shut(frm)
  End Sub

  <Fact>
  Public Sub ErrorShowsInTheBannerAndTheLogFile()
    Dim strRoot As String = NewRoot()
    ' Processor 2 is the newer file and holds none of the expected layout, so reading it must
    ' fail.
    File.WriteAllText(Path.Combine(strRoot, "AB", "Shared Files", "Processor 2.txt"), "not a processor file")

    Dim frm As frmMain = OpenForm(strRoot)
    Assert.True(Pump(Function() frm.lblError.Visible, 3))
    Assert.Contains("frmMain.ReadSharedFiles: ", frm.lblError.Text)
    Assert.Contains("frmMain.ReadSharedFiles: ", File.ReadAllText(Path.Combine(strRoot, "LogFile- Line Status.txt")))
    Shut(frm)
  End Sub

  <Fact>
  Public Sub SharingAndAccessErrorsAreDropped()
    Dim strRoot As String = NewRoot()
    Dim frm As frmMain = OpenForm(strRoot)

    ' The text is built as ReadFile would build it, carrying the message of a file held by another
    ' process.
    strError = "mdlCommon.ReadFile called from x: " & vbCrLf & "The process cannot access the file because it is being used by another process." & vbCrLf
    ' tmrError_Tick clears strError once it has handled it; up to 2 seconds are allowed for that.
    Pump(Function() strError = "", 2)
    strError = "mdlCommon.ReadFile called from x: " & vbCrLf & "Access to the path 'Processor 1.txt' is denied." & vbCrLf
    Pump(Function() strError = "", 2)
    Assert.False(frm.lblError.Visible)
    Assert.False(File.Exists(Path.Combine(strRoot, "LogFile- Line Status.txt")))
    Shut(frm)
  End Sub
End Class

' Reads the newest "Processor" file in each tracker unit's Shared Files folder and shows every
' line-status row as a tile, either in scrolling columns or, when the window is maximized, as a
' scaled scoreboard. ReadSharedFiles parses the files into tab- and CR-delimited strings held in
' the public fields. tmrUpdate_Tick reads them every second, filters rows by the committed search
' key, fills one element per matching row and then calls UpdateDisplay to lay the tiles out. Nine
' parallel control arrays share one index per row and are only grown by CreateElement. Other
' timers auto-scroll, show and log the errors collected in strError, show the clock and stop the
' program when an "Everyone Off" file appears.
Option Explicit On

Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix for the messages that every handler here prepends to strError; tmrError_Tick later
    ''' shows and logs them.
    ''' </summary>
    Private Const MODULENAME As String = "frmMain"

    ''' <summary>
    ''' Last data parsed by ReadSharedFiles. The per-unit sections are joined with tabs.
    ''' strLineStatus and strNoJobs hold CR-separated rows of tab-separated columns, and strJobs
    ''' holds CR-separated job records.
    ''' </summary>
    Public strTrackerLines As String = ""
    Public strCommonNames As String = ""
    Public strTrackerCycles As String = ""
    Public strTrackerStates As String = ""
    Public strLineStatus As String = ""
    Public strJobs As String = ""
    Public strNoJobs As String = ""

    ''' <summary>
    ''' Parallel arrays: index n in each of them belongs to the same row. CreateElement grows all
    ''' nine together, and tmrUpdate shows either the normal panel or the scoreboard panel for that
    ''' index, never both.
    ''' </summary>
    Private Elements As Panel() = New Panel() {}
    Private lblTrackerLine As Label() = New Label() {}
    Private lblCycles As Label() = New Label() {}
    Private lblField As Label() = New Label() {}
    Private lblJob As Label() = New Label() {}
    Private ScoreboardElements As Panel() = New Panel() {}
    Private lblScoreboardTrackerLine As Label() = New Label() {}
    Private lblScoreboardJob As Label() = New Label() {}
    Private lblScoreboardIndicator As Label() = New Label() {}

    ''' <summary>
    ''' Field name chosen in cmbField; empty means no field value is overlaid on the tiles.
    ''' </summary>
    Private strFieldSelected As String = ""
    Private bolScoreboardActive As Boolean = False
    ''' <summary>
    ''' Longest job and tracker-line texts seen so far. UpdateDisplay sizes the scoreboard fonts
    ''' from them; they only ever grow.
    ''' </summary>
    Private strLongestJob As String = ""
    Private strLongestLine As String = ""

    ''' <summary>
    ''' Time of the last auto-scroll step, or of the last change to the auto-scroll choice.
    ''' </summary>
    Private dteAutoScroll As DateTime

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' If the stop file already exists, the process ends before anything is shown.
            If IO.File.Exists(strCurrentDirectory & "Everyone Off.txt") Then
                Beep()
                End
            End If

            Me.Width = 460
            Me.Height = 700

            Me.Text = Me.Text & " v" & Application.ProductVersion

            ' lblError covers the whole form and is brought to the front; tmrError_Tick makes it
            ' visible only while there are errors.
            lblError.Dock = DockStyle.Fill
            lblError.BringToFront()
            lblError.Text = ""
            lblDateTime.Text = ""

            With pnlBearPawAndCompanyName
                .Left = (ClientSize.Width - .Width) / 2
                .Top = ClientSize.Height - .Height
            End With

            With pnlView
                .BackColor = Color.Gainsboro
                .Top = pnlLineStatus.Bottom
                .Left = 10
                .Width = ClientSize.Width - .Left * 2
                ' pnlView fills the space between pnlLineStatus and the bottom panel, leaving room
                ' for the scroll bar plus a 5-pixel gap.
                .Height = pnlBearPawAndCompanyName.Top - pnlLineStatus.Bottom - HScrollBar.Height - 5
            End With

            ' pnlElements starts at the view's origin. Scrolling moves its Left to negative
            ' values, so the tiles slide under pnlView.
            With pnlElements
                .BackColor = Color.Transparent
                .Left = 0
                .Top = 0
                .Width = pnlView.Width
                .Height = pnlView.Height
            End With

            With HScrollBar
                .Top = pnlView.Top + pnlView.Height
                .Left = pnlView.Left
                .Width = pnlView.Width
                .Minimum = 0
                ' A range of 0 to 0 keeps the bar inert until UpdateDisplay finds columns wider
                ' than the view.
                .Maximum = 0
                .SmallChange = 10
                .LargeChange = 100
            End With

            With btnView
                .Text = "Switch to scoreboard view"
                ' The view switch stays hidden here; UpdateDisplay shows it only while the window
                ' is maximized.
                .Visible = False
            End With

            If IO.File.Exists(strCurrentDirectory & "Demo.txt") Then txtSearchKey.Text = "Group"
            ' The Tag holds the search key that is actually applied. Text typed later takes effect
            ' only when Enter copies it into the Tag.
            txtSearchKey.Tag = txtSearchKey.Text

            ' Showing the form and processing pending messages lets it paint before the first file
            ' read.
            Show()

            Application.DoEvents()
            ReadSharedFiles()

            ' An interval of 1 ms makes the first update run almost at once; tmrUpdate_Tick then
            ' sets 1000 ms.
            tmrUpdate.Interval = 1
            tmrUpdate.Enabled = True

        Catch ex As Exception
            ' Errors are collected rather than shown here; tmrError_Tick displays and logs them.
            strError = MODULENAME & ".frmMain_Load: " & ex.Message & vbCrLf & strError
        End Try

    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The in-use marker is removed before the process is ended with End.
        InUseFileDelete(MODULENAME & ".frmMain_FormClosing")

        Dispose()
        Close()

        End
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Both resize events only relayout. The Static busy flag in UpdateDisplay stops the nested
        ' calls caused by its own size changes.
        UpdateDisplay(MODULENAME & ".frmMain_Resize")
    End Sub

    Private Sub frmMain_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        UpdateDisplay(MODULENAME & ".frmMain_ResizeEnd")
    End Sub

    Private Sub cmbField_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbField.SelectionChangeCommitted
        ' Only stored here; the field is applied on the next tmrUpdate tick.
        strFieldSelected = cmbField.SelectedItem
    End Sub

    Private Sub txtSearchKey_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchKey.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
            ' Enter commits the typed text as the active filter, and e.Handled stops the key from
            ' reaching the text box. UpdateDisplay only relayouts, so the new filter takes effect
            ' on the next update tick.
            txtSearchKey.Tag = txtSearchKey.Text
            e.Handled = True

            UpdateDisplay(MODULENAME & ".txtSearchKey_KeyPress")
        End If
    End Sub

    Private Sub cmbAutoScroll_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAutoScroll.SelectedValueChanged
        ' Restarts the auto-scroll countdown and returns the view to the first column.
        dteAutoScroll = Now

        HScrollBar.Value = 0
        pnlElements.Left = 0
    End Sub

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        ' The button's text records the mode: ViewScoreboard and ViewNormal swap "scoreboard" and
        ' "normal" in it.
        If btnView.Text.Contains("scoreboard") Then
            ViewScoreboard()
        Else
            ViewNormal()
        End If
    End Sub

    Private Sub txtJobDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJobDetails.Click
        pnlJobDetails.Visible = False
    End Sub

    ''' <summary>
    ''' Handler that CreateElement attaches to every job label; it opens the details panel for that
    ''' row.
    ''' </summary>
    Friend Sub lblJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim intElement As Integer

        Try
            ' The index is the text after the first space of the label's Name. CreateElement names
            ' the labels with the bare index, so InStr gives 0 and the whole Name is used. For
            ' example, "3" gives Substring(0, 1) = "3".
            intElement = sender.name.Substring(InStr(sender.name, " "), sender.name.Length - InStr(sender.name, " "))
            ' A job Tag that is empty or a single space marks a row without a job; the placeholder
            ' rows from ReadSharedFiles use " ".
            If lblJob(intElement).Tag <> "" And lblJob(intElement).Tag <> " " Then
                With txtJobDetails
                    .Top = 0
                    ' The job key stored in this Tag is how JobDetails finds the record, and how
                    ' tmrUpdate_Tick knows which row's details are open.
                    .Tag = lblJob(intElement).Tag

                    JobDetails(intElement)

                    ' The height is the panel height or the text's character count, whichever is
                    ' larger. For example, 300 characters in a 200-pixel panel give a height of
                    ' 300.
                    txtJobDetails.Height = IIf(pnlJobDetails2.Height > .TextLength, pnlJobDetails2.Height, .TextLength)

                    With VScrollBar
                        .Minimum = 0
                        ' The scroll range is the height that overflows the panel: 100 in the
                        ' example above. VScrollBar_Scroll moves the text up by Value.
                        .Maximum = txtJobDetails.Height - pnlJobDetails2.Height
                        .Value = 0
                    End With
                End With
            End If

            ' The details panel stays visible only for rows that have a job.
            pnlJobDetails.Visible = IIf((lblJob(intElement).Tag = "" Or lblJob(intElement).Tag = " "), False, True)

        Catch ex As Exception
            strError = MODULENAME & ".lblJob_Click: " & ex.Message & vbCrLf & strError
        End Try

    End Sub

    Private Sub VScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar.Scroll
        ' Moving the text box up by the scroll value shows its lower part inside pnlJobDetails2.
        txtJobDetails.Top = 0 - VScrollBar.Value
    End Sub

    Private Sub tmrError_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrError.Tick
        Try
            ' File-in-use and access-denied messages are dropped without being shown or logged.
            If strError.Contains("because it is being used by another process.") Then strError = ""
            If strError.Contains("Access to the path") And strError.Contains(" is denied") Then strError = ""

            ' New errors are put on top with a timestamp, and the text is cut to 2000 characters,
            ' so the oldest lines go first. They are also appended to the log file, and the
            ' 5-second interval keeps them on screen at least that long.
            If strError <> "" Then
                With lblError
                    .Text = Now & vbCrLf & strError & vbCrLf & .Text
                    If .Text.Length > 2000 Then .Text = .Text.Substring(0, 2000)
                    .Visible = True

                End With

                IO.File.AppendAllText(strCurrentDirectory & "\LogFile- Line Status.txt", Now & vbCrLf & strError & vbCrLf)
                strError = ""

                tmrError.Interval = 5000
            Else
                ' With no new errors, a visible error label is cleared and polling returns to
                ' every 100 ms. Text containing "ABORT:" removes the in-use marker and disposes
                ' the form first.
                If lblError.Visible = True Then
                    If lblError.Text.Contains("ABORT:") Then
                        InUseFileDelete(MODULENAME & ".tmrError_Tick")

                        Dispose()
                        Close()
                    End If

                    With lblError
                        .Text = ""
                        .Visible = False
                    End With

                    tmrError.Interval = 100
                End If
            End If

        Catch ex As Exception
            strError = MODULENAME & ".tmrError_Tick: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    Private Sub tmrClock_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClock.Tick
        Dim strDateTime As String = ""

        Try
            ' The date and time are split onto two lines by turning the space into a line break.
            strDateTime = Format(Now, "yyyy/MM/dd HH:mm:ss")
            lblDateTime.Text = strDateTime.Replace(" ", vbCrLf)

            ' The stop file, checked every clock tick, removes the in-use marker and ends the
            ' process.
            If IO.File.Exists(strCurrentDirectory & "Everyone Off.txt") Then
                InUseFileDelete(MODULENAME & ".tmrClock_Tick")

                Dispose()
                Close()

                Beep()
                End
            End If

        Catch ex As Exception
            strError = MODULENAME & ".tmrClock_Tick: " & ex.Message & vbCrLf & strError
        End Try

    End Sub

    Private Sub tmrInUse_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrInUse.Tick
        ' The in-use marker is created again on each tick. A file named "EveryoneOff.txt", spelled
        ' without a space, closes the form.
        InUseFileCreate(MODULENAME & ".tmrInUse_Tick")

        If IO.File.Exists(strCurrentDirectory & "EveryoneOff.txt") Then Close()
    End Sub

    Private Sub tmrScroll_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScroll.Tick
        Dim i As Integer

        Dim strSeconds As String = ""

        Try
            ' With no auto-scroll chosen, the tiles simply follow the manual scroll bar.
            If cmbAutoScroll.Text = "" Then
                pnlElements.Left = 0 - HScrollBar.Value
                Exit Sub
            Else
                ' The choice reads like "10 secs"; the number left after removing " secs" is the
                ' step interval. Text that is not a number throws, and the error is collected.
                strSeconds = Trim(cmbAutoScroll.Text.Replace(" secs", ""))

                If DateDiff(DateInterval.Second, dteAutoScroll, Now) >= CInt(strSeconds) Then
                    ' The visible elements run from index 0, so i stops at the first hidden one, or
                    ' at Count, and is stepped back to the last visible element. With none visible
                    ' there is nothing to scroll.
                    For i = 0 To Elements.Count - 1
                        If Elements(i).Visible = False Then Exit For
                    Next

                    If i = 0 Then Exit Sub
                    i -= 1

                    ' Steps one column left until the last visible tile's right edge is inside the
                    ' view, then wraps to the start. Example: a 440-wide view with the last tile
                    ' at Left 850 (right edge 1275) gives Left 0, -425 and -850. At -850, 850 +
                    ' 440 = 1290 is not less than 1275, so Left goes back to 0.
                    If Math.Abs(pnlElements.Left) + pnlView.Width < Elements(i).Left + Elements(i).Width Then
                        pnlElements.Left = pnlElements.Left - Elements(i).Width
                    Else
                        pnlElements.Left = 0
                    End If

                    dteAutoScroll = Now
                End If
            End If

        Catch ex As Exception
            strError = MODULENAME & ".tmrScroll_Tick: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the field list, then walks the line-status rows. Each row that matches the search
    ''' key is assigned the next element index, and its labels, colours, cycles and optional field
    ''' value are updated. Leftover elements are hidden.
    ''' </summary>
    Private Sub tmrUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        Dim strTrackerLine As String = "", strJob As String = "", strJobs As String = "", strTrackerLines As String = "", strFields As String = ""
        Dim strLine As String = ""
        Dim strTracker As String = ""
        Dim strTempFile As String = ""
        Dim strState As String = ""
        Dim bolGroup As Boolean
        Dim intPosition As Integer
        Dim intElement As Integer = -1

        Try
            ' The timer is stopped while the work runs so ticks cannot overlap; Finally turns it
            ' back on.
            tmrUpdate.Enabled = False
            ReadSharedFiles()
            ' A local copy of the jobs string, which shadows the field for the rest of the method.
            strJobs = Me.strJobs

            For Each strTempFile In strJobs.Split(vbCr)
                If strTempFile <> "" Then
                    ' The tracker-line key is the text up to and including the first backslash:
                    ' "L1\[Grp]..." gives "L1\".
                    strTrackerLine = strTempFile.Substring(0, InStr(strTempFile, "\"))
                    If strTrackerLine <> "" Then
                        ' Only the first job record of each tracker line contributes field names.
                        If Not strTrackerLines.Contains(strTrackerLine) Then
                            strTrackerLines = strTrackerLines & strTrackerLine & vbTab
                            bolGroup = False

                            ' Fields are tab-separated. A "[...]" item marks a group header, and
                            ' scanning stops at the second header, so only fields before it are
                            ' collected.
                            For Each strLine In strTempFile.Split(vbTab)
                                If strLine.StartsWith("[") And strLine.EndsWith("]") Then
                                    If bolGroup Then Exit For
                                    bolGroup = True
                                Else
                                    If strLine.Contains("=") Then
                                        ' The field name is the trimmed text before the first "=".
                                        strLine = Trim(strLine.Substring(0, InStr(strLine, "=") - 1))
                                        If Not strFields.Contains(strLine) Then strFields = strFields & strLine & vbTab
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            With cmbField
                ' The combo box is rebuilt only when the field list differs from the one saved in
                ' its Tag. The previous selection is kept if that name is still present.
                If .Tag <> strFields Then
                    .Tag = strFields

                    strTrackerLine = .SelectedItem
                    .Items.Clear()
                    ' The empty first item lets the user turn the field overlay off.
                    .Items.Add("")

                    For Each strField As String In strFields.Split(vbTab)
                        If strField <> "" And Not strField.StartsWith(" ") Then
                            .Items.Add(strField)
                        End If
                    Next

                    If strTrackerLine <> Nothing Then
                        intPosition = .Items.IndexOf(strTrackerLine)
                        If intPosition <> -1 Then .SelectedItem = strTrackerLine
                    End If
                End If
            End With

            ' Real status rows come first, then the placeholder rows for names that have no job.
            strTempFile = Me.strLineStatus & strNoJobs

            If strTempFile = "" Then Exit Sub

            intElement = -1

            For Each strLine In strTempFile.Split(vbCr)
                If strLine <> "" Then
                    ' A row may start with a tab left from the section joins; it is dropped so
                    ' that column 1 starts at index 0.
                    If strLine.StartsWith(vbTab) Then strLine = strLine.Substring(1, strLine.Length - 1)

                    intPosition = InStr(strLine, vbTab)
                    ' intPosition becomes the 1-based position of the second tab. The Substring
                    ' below then holds columns 1 and 2 plus that tab, or nothing when the row has
                    ' fewer than two tabs.
                    intPosition = InStr(intPosition + 1, strLine, vbTab)

                    strTracker = strLine.Substring(0, intPosition)

                    ' The match is case-insensitive and succeeds on the first two columns, or on a
                    ' "COLOR_" value equal to the key anywhere in the row. An empty key matches
                    ' every row.
                    If strTracker.ToUpper.Contains(txtSearchKey.Tag.ToUpper) Or strLine.ToUpper.Contains("COLOR_" & txtSearchKey.Tag.ToUpper) Then
                        intElement = intElement + 1

                        ' Elements are created on demand the first time a tick needs more rows
                        ' than exist; they are never removed.
                        If intElement > Elements.Count - 1 Then CreateElement()

                        If bolScoreboardActive = False Then
                            If Elements(intElement).Visible = False Then Elements(intElement).Visible = True
                            ScoreboardElements(intElement).Visible = False
                        Else
                            If ScoreboardElements(intElement).Visible = False Then ScoreboardElements(intElement).Visible = True
                            Elements(intElement).Visible = False
                        End If

                        ' Column 1 is the job key. It is cut off the row so that the next column
                        ' comes first.
                        strTempFile = strLine.Substring(0, InStr(strLine, vbTab) - 1)
                        strLine = strLine.Replace(strTempFile & vbTab, "")

                        ' The job labels are rewritten only when the key for this index changes.
                        If lblJob(intElement).Tag <> strTempFile Then
                            lblJob(intElement).Text = strTempFile
                            lblJob(intElement).Tag = strTempFile

                            If strTempFile.Length > strLongestJob.Length Then strLongestJob = strTempFile

                            strTempFile = lblJob(intElement).Tag

                            If strTempFile <> "" And strTempFile <> " " Then
                                ' The shown text keeps the part up to and including the first
                                ' backslash, then skips everything through "]" plus one more
                                ' character. "L1\[Grp] Part 7" becomes "L1\Part 7".
                                strTempFile = strTempFile.Substring(0, InStr(strTempFile, "\")) & strTempFile.Substring(InStr(strTempFile, "]") + 1, strTempFile.Length - (InStr(strTempFile, "]") + 1))
                                lblJob(intElement).Text = strTempFile
                            End If

                            ' In the normal view each backslash becomes a line break with a
                            ' two-space indent: "L1" above "  Part 7".
                            lblJob(intElement).Text = lblJob(intElement).Text.Replace("\", vbLf & "  ")

                            strTempFile = lblJob(intElement).Tag

                            If strTempFile <> "" And strTempFile <> " " Then
                                strTempFile = strTempFile.Substring(0, InStr(strTempFile, "\")) & strTempFile.Substring(InStr(strTempFile, "]") + 1, strTempFile.Length - (InStr(strTempFile, "]") + 1))
                            End If

                            lblScoreboardJob(intElement).Text = strTempFile
                            ' The Tag keeps the plain job text so that each tick can restore it
                            ' after a field value has been shown in its place.
                            lblScoreboardJob(intElement).Tag = strTempFile
                        End If

                        ' Column 2 is the tracker line's full text.
                        strTempFile = strLine.Substring(0, InStr(strLine, vbTab) - 1)
                        strLine = strLine.Replace(strTempFile & vbTab, "")

                        If lblTrackerLine(intElement).Text <> Trim(strTempFile) Then
                            lblTrackerLine(intElement).Text = Trim(strTempFile)
                            ' The Tag is the first word of the line text. With no space InStr is
                            ' 0, the Tag would be empty, and the whole text is used instead. "L1
                            ' Press Line" gives Tag "L1".
                            lblTrackerLine(intElement).Tag = Trim(strTempFile.Substring(0, InStr(strTempFile, " ")))
                            If lblTrackerLine(intElement).Tag = "" Then lblTrackerLine(intElement).Tag = lblTrackerLine(intElement).Text

                            If lblTrackerLine(intElement).Text.Length > strLongestLine.Length Then strLongestLine = lblTrackerLine(intElement).Text

                            ' The scoreboard shows the line text without that first word ("Press
                            ' Line"), or the whole text when it has only one word.
                            If strTempFile <> lblTrackerLine(intElement).Tag Then strTempFile = Trim(strTempFile.Replace(lblTrackerLine(intElement).Tag, ""))
                            lblScoreboardTrackerLine(intElement).Text = strTempFile
                        End If

                        ' Column 3 is the text that picks the job colours. Whatever remains, with
                        ' tabs removed, is the state text that picks the indicator colour.
                        strTempFile = strLine.Substring(0, InStr(strLine, vbTab) - 1)
                        strLine = strLine.Substring(InStr(strLine, vbTab), strLine.Length - InStr(strLine, vbTab))
                        strJob = Trim(strTempFile)
                        strState = strLine.Replace(vbTab, "")
                        ' A tab is added so that the last cycles entry also ends in one.
                        strTempFile = strTrackerCycles & vbTab

                        If strTempFile <> "" And strTempFile <> " " Then
                            ' The 0-based start of this line's Tag in the cycles text.
                            ' ReadSharedFiles puts a tab before each unit's section, so real
                            ' entries start after index 0.
                            intPosition = InStr(strTempFile, lblTrackerLine(intElement).Tag) - 1

                            If intPosition > 0 Then
                                ' The entry runs to the next tab. The Tag is removed, then the
                                ' first remaining word and the last character are dropped. "A
                                ' 1234;" becomes " 1234".
                                strTempFile = strTempFile.Substring(intPosition, strTempFile.Length - intPosition)
                                strTempFile = strTempFile.Substring(0, InStr(strTempFile, vbTab) - 1)
                                strTempFile = Trim(strTempFile.Replace(lblTrackerLine(intElement).Tag.ToString, ""))
                                strTempFile = " " & strTempFile.Substring(InStr(strTempFile, " "), strTempFile.Length - InStr(strTempFile, " ") - 1)
                                If lblCycles(intElement).Text <> strTempFile Then lblCycles(intElement).Text = strTempFile

                                ' Rows without a job show no cycle count.
                                If lblJob(intElement).Text = " " Then lblCycles(intElement).Text = ""
                            Else
                                lblCycles(intElement).Text = ""
                            End If
                        End If

                        ' The plain job text is restored first, so a field value is shown only
                        ' while a field is still selected and present.
                        lblScoreboardJob(intElement).Text = lblScoreboardJob(intElement).Tag
                        lblField(intElement).Visible = False
                        If strFieldSelected <> "" Then
                            If lblJob(intElement).Text <> "" And lblJob(intElement).Text <> " " Then
                                strTempFile = strJobs
                                ' The job key is searched for in the raw jobs string to find this
                                ' job's record.
                                If InStr(strTempFile, lblJob(intElement).Tag) Then
                                    strTempFile = strTempFile.Substring(InStr(strTempFile, lblJob(intElement).Tag) - 1)
                                    ' The job's record ends at the first CR after the key.
                                    strTempFile = strTempFile.Substring(0, InStr(strTempFile & vbCr, vbCr) - 1) & vbTab

                                    ' Looks for "<field> =" right after a tab in the record. The
                                    ' text starting after that tab is cut at the next tab, for
                                    ' example "Color = COLOR_Red".
                                    If InStr(strTempFile, vbTab & strFieldSelected & " =") Then
                                        strTempFile = strTempFile.Substring(InStr(strTempFile, vbTab & strFieldSelected & " ="), strTempFile.Length - InStr(strTempFile, vbTab & strFieldSelected & " ="))
                                        strTempFile = strTempFile.Substring(0, InStr(strTempFile, vbTab) - 1)
                                        ' An empty value leaves "Color = ", ending in a space, so
                                        ' nothing is shown. Otherwise the normal tile shows it
                                        ' without "COLOR_" and the scoreboard shows it as found.
                                        If Not strTempFile.EndsWith(" ") Then
                                            lblField(intElement).Text = strTempFile.Replace("COLOR_", "")
                                            lblField(intElement).Visible = True
                                            lblScoreboardJob(intElement).Text = strTempFile
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Both colours come from the job text. A white foreground is replaced by
                        ' light gray. The scoreboard labels copy these colours, and the indicator
                        ' is coloured from the state text.
                        lblJob(intElement).ForeColor = ForegroundColor("frmMain.tmrUpdate_Tick", strJob)
                        lblJob(intElement).BackColor = ConvertTextToColor("frmMain.tmrUpdate_Tick", strJob)
                        If lblJob(intElement).ForeColor = Color.White Then lblJob(intElement).ForeColor = Color.LightGray
                        lblScoreboardTrackerLine(intElement).ForeColor = lblJob(intElement).ForeColor
                        lblScoreboardTrackerLine(intElement).BackColor = lblJob(intElement).BackColor
                        lblScoreboardJob(intElement).ForeColor = lblJob(intElement).ForeColor
                        lblScoreboardJob(intElement).BackColor = lblJob(intElement).BackColor
                        lblScoreboardIndicator(intElement).BackColor = ConvertTextToColor("frmMain.tmrUpdate_Tick", strState)

                        ' Open details that belong to this row are refreshed with the new data and
                        ' colours.
                        If pnlJobDetails.Visible And txtJobDetails.Tag = lblJob(intElement).Tag And lblJob(intElement).Tag <> "" Then JobDetails(intElement)
                    End If
                End If
            Next

            ' Elements beyond the rows used on this tick are hidden in both views.
            For intPosition = intElement + 1 To Elements.Count - 1
                Elements(intPosition).Visible = False
                ScoreboardElements(intPosition).Visible = False
            Next

            UpdateDisplay(MODULENAME & ".tmrUpdate_Tick")

        Catch ex As Exception
            strError = MODULENAME & ".tmrUpdate_Tick: " & ex.Message & vbCrLf & strError
        Finally
            ' Whatever happens, the timer runs again every 1000 ms.
            tmrUpdate.Interval = 1000
            tmrUpdate.Enabled = True
        End Try
    End Sub

#Region "Private Display Support Subs"
    ''' <summary>
    ''' Positions the fixed controls, then lays out the visible elements of the active view. The
    ''' normal view uses fixed 425 x 80 tiles in columns; the scoreboard sizes its tiles and fonts
    ''' to fill pnlView.
    ''' </summary>
    Private Sub UpdateDisplay(ByVal strCalledFrom As String)
        ' These statics outlive calls. bolBusy blocks re-entry from the Resize events that this
        ' method's own size changes raise. intWidth and intHeight remember the last normal window
        ' size, and strWindowState the state seen last time.
        Static bolBusy As Boolean = False
        Static intWidth As Integer = Me.Width
        Static intHeight As Integer = Me.Height
        Static strWindowState As FormWindowState
        Dim intFontSizeJob As Integer, intFontSizeTrackerLine As Integer, intGapPixels As Integer
        Dim intRemainingPixels As Integer, intElementWidth As Integer = 425, intElementHeight As Integer = 80
        Dim intColumns As Integer, intRows As Integer
        Dim intElementTop As Integer
        Dim intScoreboardElementLeft As Integer, intScoreboardElementTop As Integer
        Dim intTrackerLineWidth As Integer, intJobWidth As Integer
        Dim intPosition As Integer
        Dim intElement As Integer

        Try
            If bolBusy Then Exit Sub
            bolBusy = True

            With pnlBearPawAndCompanyName
                .Left = (ClientSize.Width - .Width) / 2
                .Top = ClientSize.Height - .Height
            End With

            With lblError
                .Top = 0
                .Left = 0
                ' The error label is sized to the whole form so it covers everything when shown.
                .Width = Me.Width
                .Height = Me.Height
            End With

            With pnlView
                .Width = ClientSize.Width - .Left * 2
                .Height = pnlBearPawAndCompanyName.Top - pnlLineStatus.Bottom - HScrollBar.Height - 5
                pnlElements.Height = .Height
            End With

            With HScrollBar
                .Top = pnlView.Top + pnlView.Height
                .Width = pnlView.Width
            End With

            With cmbField
                ' The field list may drop down to 10 pixels above the bottom of the client area.
                .DropDownHeight = ClientSize.Height - (.Bottom + 10)
            End With

            With pnlJobDetails
                .Left = (Me.Width - .Width) / 2
                .Top = (Me.Height - .Height) / 2
            End With

            ' The filter controls show in the normal view, and always in a normal window.
            lblSearchKey.Visible = IIf((btnView.Text.Contains("scoreboard") Or WindowState = FormWindowState.Normal), True, False)
            txtSearchKey.Visible = IIf((btnView.Text.Contains("scoreboard") Or WindowState = FormWindowState.Normal), True, False)
            cmbField.Visible = IIf((btnView.Text.Contains("scoreboard") Or WindowState = FormWindowState.Normal), True, False)

            ' Only a maximized window offers the view switch, so the scoreboard can only be
            ' entered while maximized.
            If WindowState = FormWindowState.Normal Then
                intWidth = Width
                intHeight = Height

                btnView.Visible = False
            ElseIf WindowState = FormWindowState.Maximized Then
                btnView.Visible = True
            ElseIf WindowState = FormWindowState.Minimized Then
                ' While minimized, the size is set back to the last normal size kept in the
                ' statics.
                Width = intWidth
                Height = intHeight

                btnView.Visible = False
            End If

            ' Any change of window state scrolls back to the first column.
            If Not WindowState = strWindowState Then
                pnlElements.Left = 0
                HScrollBar.Value = 0
            End If

            strWindowState = WindowState

            ' Returning to a normal window leaves the scoreboard.
            If bolScoreboardActive And WindowState = FormWindowState.Normal Then ViewNormal()

            If bolScoreboardActive = False Then
                ' Starting one column left of 0 and at the bottom of the view forces the first
                ' visible tile to open a column at Left 0, Top 0.
                intPosition = -intElementWidth
                intElementTop = pnlView.Height

                For intElement = 0 To Elements.Count - 1
                    With Elements(intElement)
                        .Width = intElementWidth
                        .Height = intElementHeight

                        If .Visible Then
                            ' A new column starts when the tile below would pass the bottom. With
                            ' a 300-high view and 80-high tiles the tops are 0, 80 and 160; then
                            ' 160 + 80 + 80 = 320 > 300 starts the next column. Hidden tiles do
                            ' not advance the position.
                            If intElementTop + .Height + .Height > pnlView.Height Then
                                intPosition = intPosition + .Width
                                intElementTop = 0
                            Else
                                intElementTop = intElementTop + .Height
                            End If

                            If .Left <> intPosition Then .Left = intPosition
                            If .Top <> intElementTop Then .Top = intElementTop
                        End If
                    End With
                Next

                With HScrollBar
                    ' When all columns fit, scrolling is switched off and reset. Otherwise the
                    ' range is the overflow plus 100: three columns end at 850 + 425 = 1275, which
                    ' in a 430-wide view gives Maximum 945.
                    If pnlView.Width > intPosition + intElementWidth Then
                        .Minimum = 0
                        .Maximum = 0
                        .Value = 0
                        pnlElements.Left = 0
                    Else
                        .Maximum = intPosition + intElementWidth - pnlView.Width + 100
                    End If
                End With
            Else
                ' intElement ends as the number of visible scoreboard elements, since they are
                ' visible from index 0 on.
                For intElement = 0 To ScoreboardElements.Count - 1
                    If ScoreboardElements(intElement).Visible = False Then Exit For
                Next

                ' Tries stacking 1, 2, ... elements per column (intRows) with intColumns side by
                ' side. It keeps the first layout in which both the longest line and the longest
                ' job fit the width, else the last try, which is one column. Example: 6 elements
                ' in a 600 x 400 pnlView give 100 x 400 for one per column and 200 x 200 for two.
                ' With no visible elements the loop does not run and the 425 x 80 default stays.
                For intRows = 1 To intElement
                    intColumns = intElement \ intRows
                    ' intColumns is the ceiling of elements over intRows. Example: 5 elements with
                    ' 2 per column give 3.
                    If ((intRows * intColumns) Mod intElement) > 0 Then intColumns = intColumns + 1
                    ' A zero client height ends the layout early; the busy flag has to be cleared
                    ' by hand on this exit.
                    If ClientSize.Height = 0 Then
                        bolBusy = False
                        Exit Sub
                    End If

                    ' Integer division; the remainder is kept for the one-pixel gaps below.
                    intElementHeight = pnlView.Height \ intRows
                    intElementWidth = pnlView.Width \ intColumns

                    intRemainingPixels = pnlView.Height Mod intRows

                    ' lblFontSizing measures the two texts. The tracker-line band is 60% of the
                    ' tile height and the job band 40%, each with a font of half its band in
                    ' pixels. AutoSize then reports the width the longest text needs. A 200-high
                    ' tile gives 60- and 40-pixel fonts.
                    With lblFontSizing
                        .AutoSize = False
                        .Height = intElementHeight * 0.6
                        .Text = strLongestLine
                        .Font = New System.Drawing.Font(.Font.FontFamily, (intElementHeight * 0.6) \ 2, .Font.Style, GraphicsUnit.Pixel)

                        intFontSizeTrackerLine = .Font.Size
                        .AutoSize = True

                        intTrackerLineWidth = .Width

                        .AutoSize = False
                        .Height = intElementHeight * 0.4
                        .Text = strLongestJob
                        .Font = New Font(.Font.FontFamily, (intElementHeight * 0.4) \ 2, .Font.Style, GraphicsUnit.Pixel)

                        intFontSizeJob = .Font.Size
                        .AutoSize = True

                        intJobWidth = .Width

                    End With

                    If intElementWidth >= intTrackerLineWidth And intElementWidth >= intJobWidth Then Exit For
                Next

                ' Uses the same start trick as the normal view, so the first visible tile opens
                ' column 0 at the top.
                intScoreboardElementLeft = -intElementWidth
                intScoreboardElementTop = pnlView.Height
                ' The remainder pixels of pnlView.Height \ intRows become one-pixel gaps
                ' between elements, counted again for each column. Example: 403 high with 4 per
                ' column gives height 100 and tops 0, 101, 202 and 303.
                intGapPixels = intRemainingPixels

                For intElement = 0 To ScoreboardElements.Count - 1
                    With ScoreboardElements(intElement)
                        .Width = intElementWidth
                        .Height = intElementHeight

                        If .Visible Then
                            If Not intGapPixels = 0 Then
                                intScoreboardElementTop = intScoreboardElementTop + 1
                                intGapPixels = intGapPixels - 1
                            End If

                            If intScoreboardElementTop + .Height + .Height > pnlView.Height Then
                                intScoreboardElementLeft = intScoreboardElementLeft + .Width
                                intScoreboardElementTop = 0
                                intGapPixels = intRemainingPixels
                            Else
                                intScoreboardElementTop = intScoreboardElementTop + .Height
                            End If

                            If .Left <> intScoreboardElementLeft Then .Left = intScoreboardElementLeft
                            If .Top <> intScoreboardElementTop Then .Top = intScoreboardElementTop

                            With lblScoreboardTrackerLine(intElement)
                                ' The tracker line fills the top 60% and the job text the rest,
                                ' both 3 pixels narrower than the tile. The indicator is a strip
                                ' at the left, 2% of the width (4 pixels for a 200-wide tile),
                                ' kept in front of the labels.
                                .Height = intElementHeight * 0.6 - 3
                                .Width = intElementWidth - 3
                                .Font = New Font(.Font.FontFamily, intFontSizeTrackerLine, FontStyle.Regular, GraphicsUnit.Pixel)
                            End With

                            With lblScoreboardJob(intElement)
                                .Top = intElementHeight * 0.6 - 3
                                .Height = intElementHeight * 0.4
                                .Width = intElementWidth - 3
                                .Font = New Font(.Font.FontFamily, intFontSizeJob, FontStyle.Regular, GraphicsUnit.Pixel)
                            End With

                            With lblScoreboardIndicator(intElement)
                                .Top = 4
                                .Left = 3
                                .Height = intElementHeight - 10
                                .Width = intElementWidth * 0.02
                                .BringToFront()
                                ' Lines without a job (job text a single space) hide their
                                ' indicator; the others show it.
                                .Visible = lblScoreboardJob(intElement).Text <> " "
                            End With
                        End If
                    End With
                Next
            End If

            ' The busy flag is cleared on both the normal and the error path, so later calls are
            ' not blocked.
            bolBusy = False

        Catch ex As Exception
            strError = "frmMain.UpdateDisplay called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
            bolBusy = False
        End Try
    End Sub
#End Region

#Region "Private File Drawing Support Subs"
    ''' <summary>
    ''' For each tracker unit, reads the first of the sorted "Processor *" files in its Shared Files
    ''' folder and splits it into sections. Tracker line names are swapped for their common names,
    ''' and placeholder rows are added for names with no job. The fields are set only at the end.
    ''' </summary>
    Private Sub ReadSharedFiles()
        Dim intPosition As Integer
        Dim strDirectory As String = ""
        Dim strFile As String
        Dim strTrackerLines As String = ""
        Dim strLineStatus As String = ""
        Dim strTrackerCycles As String = ""
        Dim strJobs As String = ""
        Dim strCommonNames As String = ""
        Dim strNoJobs As String = ""
        Dim strTrackerStates As String = ""
        Dim strFilePart As String = ""

        Try
            ' GetAllTrackerUnits fills strAllUnits with tab-separated unit names used as
            ' subfolders of strCurrentDirectory.
            If GetAllTrackerUnits("frmMain.ReadSharedFiles", strCurrentDirectory) = True Then
                For Each strTrackerUnit As String In strAllUnits.Split(vbTab)
                    If strTrackerUnit <> "" Then
                        strDirectory = strCurrentDirectory & strTrackerUnit & "\Shared Files\"

                        If IO.Directory.Exists(strDirectory) Then
                            ' strDirectory is reused in turn for the folder, the file list, the
                            ' chosen file name and the file's text. A failed search ends the whole
                            ' read and leaves the public fields as they were.
                            If Not GetFilesWithSearch("frmMain.ReadSharedFiles", strDirectory, "Processor *", strDirectory) Then
                                Exit Sub
                            End If

                            SortFiles("frmMain.ReadSharedFiles", strDirectory, True, strDirectory)

                            If strDirectory <> "" Then
                                ' Only the first name in the sorted tab-separated list is read.
                                strDirectory = strDirectory.Substring(0, InStr(strDirectory, vbTab) - 1)

                                If ReadFile("frmMain.ReadSharedFiles", strCurrentDirectory & strTrackerUnit & "\Shared Files\" & strDirectory, strDirectory) Then
                                    ' The first three sections each end at a CRLF, and the section
                                    ' plus four characters is skipped each time. Each section is
                                    ' appended after a tab, with LFs removed.
                                    strFilePart = strDirectory.Substring(0, strDirectory.IndexOf(vbCrLf))
                                    strDirectory = strDirectory.Substring(strFilePart.Length + 4, strDirectory.Length - strFilePart.Length - 4)
                                    strTrackerLines = strTrackerLines & vbTab & strFilePart.Replace(vbLf, "")

                                    strFilePart = strDirectory.Substring(0, strDirectory.IndexOf(vbCrLf))
                                    strDirectory = strDirectory.Substring(strFilePart.Length + 4, strDirectory.Length - strFilePart.Length - 4)
                                    strCommonNames = strCommonNames & vbTab & strFilePart.Replace(vbLf, "")

                                    strFilePart = strDirectory.Substring(0, strDirectory.IndexOf(vbCrLf))
                                    strDirectory = strDirectory.Substring(strFilePart.Length + 4, strDirectory.Length - strFilePart.Length - 4)
                                    strTrackerCycles = strTrackerCycles & vbTab & strFilePart.Replace(vbLf, "")

                                    ' The status section runs to the first "*****".
                                    strFilePart = strDirectory.Substring(0, strDirectory.IndexOf("*****"))
                                    strDirectory = strDirectory.Substring(strFilePart.Length + 4, strDirectory.Length - strFilePart.Length - 4)
                                    strLineStatus = strLineStatus & vbTab & strFilePart.Replace(vbLf, "")

                                    ' Jobs are cut from the remaining text at its first "*****"
                                    ' CRLF marker; every such marker and every LF is then removed.
                                    ' Job text is appended with no tab between units.
                                    strFilePart = strDirectory.Substring(InStr(strDirectory, "*****" & vbCrLf), strDirectory.Length - InStr(strDirectory, "*****" & vbCrLf))
                                    strFilePart = strFilePart.Replace("*****" & vbCrLf, "")
                                    strJobs = strJobs & strFilePart.Replace(vbLf, "")

                                    ' The combined status so far is reordered after each unit's
                                    ' section is added.
                                    ResortLineStatus(strLineStatus)
                                End If
                            End If
                        End If

                        GetFiles("frmMain.ReadSharedFiles", strCurrentDirectory & strTrackerUnit & "\States\", strTrackerStates)
                        ' The "Tracker States " prefix is removed from the state listing.
                        strTrackerStates = strTrackerStates.Replace("Tracker States ", "")
                    End If
                Next
            End If

            ' Replaces each tracker line name with its common names entry in the status, jobs and
            ' states. That entry starts with the name and runs to the next tab. Only whole names
            ' are replaced, so "AB-1" is not replaced inside "AB-10".
            For Each strFile In strTrackerLines.Split(vbTab)
                If strFile <> "" Then
                    intPosition = InStr(strCommonNames, strFile)

                    If intPosition Then
                        ' The common-names entry runs from the match to the next tab after it.
                        strDirectory = strCommonNames.Substring(intPosition - 1, InStr(intPosition + 1, strCommonNames, vbTab) - intPosition)

                        strFilePart = "(?<!\w)" & Regex.Escape(strFile) & "(?!\w)"
                        ' Doubling "$" keeps Regex.Replace from reading the name as a group
                        ' reference.
                        strDirectory = strDirectory.Replace("$", "$$")

                        strLineStatus = Regex.Replace(strLineStatus, strFilePart, strDirectory)
                        strJobs = Regex.Replace(strJobs, strFilePart, strDirectory)
                        strTrackerStates = Regex.Replace(strTrackerStates, strFilePart, strDirectory)
                    End If
                End If
            Next

            ' Each common name that appears in neither the jobs nor the status gets a row whose
            ' job key is " " and whose job and state columns are empty, matching the columns
            ' tmrUpdate_Tick reads.
            For Each strFile In strCommonNames.Split(vbTab)
                If strFile <> "" Then
                    intPosition = InStr(strJobs, strFile)

                    If intPosition = 0 AndAlso Not strLineStatus.Contains(strFile) Then
                        strNoJobs = strNoJobs & " " & vbTab & strFile & vbTab & vbTab & vbTab & vbCr
                    End If
                End If
            Next

            ' All seven fields are set together only after parsing succeeds, so an exception keeps
            ' the previous data.
            Me.strTrackerLines = strTrackerLines
            Me.strCommonNames = strCommonNames
            Me.strTrackerCycles = strTrackerCycles
            Me.strLineStatus = strLineStatus
            Me.strJobs = strJobs
            Me.strNoJobs = strNoJobs
            Me.strTrackerStates = strTrackerStates

        Catch ex As Exception
            strError = MODULENAME & ".ReadSharedFiles: " & vbCrLf & ex.Message & vbCrLf & strError
        End Try
    End Sub

#End Region

#Region "Private View Control Support Subs"
    ''' <summary>
    ''' Adds one slot to each of the nine parallel arrays. It builds a normal tile (tracker line,
    ''' cycles, field value and job label) and a scoreboard tile (tracker line, job text and
    ''' indicator), both hidden until tmrUpdate_Tick picks a view.
    ''' </summary>
    Private Sub CreateElement()
        Dim intElement As Integer

        Try
            intElement = Elements.Count
            ReDim Preserve Elements(intElement)

            Elements(intElement) = New Panel
            With Elements(intElement)
                .BorderStyle = Windows.Forms.BorderStyle.Fixed3D
                .BackColor = Color.Gainsboro

                .Width = 425
                .Height = 40

                .Visible = False
            End With

            ReDim Preserve lblTrackerLine(intElement)

            lblTrackerLine(intElement) = New Label
            With lblTrackerLine(intElement)
                .BorderStyle = BorderStyle.None

                .Font = New Font("microsoft sans serif", 10.0!, FontStyle.Regular)

                .Width = Elements(intElement).Width - 8
                .Height = 40
                .Left = 2
                .Top = 2

                ' Each Name is the element index as text; lblJob_Click turns the job label's Name
                ' back into the index.
                .Name = intElement.ToString
                .Visible = True
            End With

            Elements(intElement).Controls.Add(lblTrackerLine(intElement))

            ReDim Preserve lblCycles(intElement)

            lblCycles(intElement) = New Label
            With lblCycles(intElement)
                .BorderStyle = BorderStyle.None

                .Font = New Font("microsoft sans serif", 10.0!, FontStyle.Regular)
                .TextAlign = ContentAlignment.MiddleLeft

                ' The cycles and field labels share the lower half of the tracker-line area, with
                ' the field label on top.
                .Height = lblTrackerLine(intElement).Height / 2
                .Width = lblTrackerLine(intElement).Width
                .Left = lblTrackerLine(intElement).Left
                .Top = .Height

                .Name = intElement.ToString
                .Visible = True
            End With

            Elements(intElement).Controls.Add(lblCycles(intElement))
            lblCycles(intElement).BringToFront()

            ReDim Preserve lblField(intElement)

            lblField(intElement) = New Label
            With lblField(intElement)
                .BackColor = Color.White
                .BorderStyle = BorderStyle.None

                .Font = New Font("microsoft sans serif", 10.0!, FontStyle.Bold)
                .TextAlign = ContentAlignment.MiddleRight

                .Height = lblTrackerLine(intElement).Height / 2
                .Width = lblTrackerLine(intElement).Width
                .Left = lblTrackerLine(intElement).Left
                .Top = .Height

                .Name = intElement.ToString
                .Visible = False

                .BringToFront()
            End With

            Elements(intElement).Controls.Add(lblField(intElement))
            lblField(intElement).BringToFront()

            ReDim Preserve lblJob(intElement)

            lblJob(intElement) = New System.Windows.Forms.Label
            With lblJob(intElement)
                .BorderStyle = Windows.Forms.BorderStyle.Fixed3D

                .Font = New System.Drawing.Font("microsoft sans serif", 10.0!, FontStyle.Regular)

                .Height = lblTrackerLine(intElement).Height
                .Width = lblTrackerLine(intElement).Width
                .Left = lblTrackerLine(intElement).Left
                .Top = lblTrackerLine(intElement).Bottom

                .Name = intElement.ToString
                .Visible = True
            End With
            ' Each new job label opens the details panel on click.
            AddHandler lblJob(intElement).Click, AddressOf lblJob_Click

            Elements(intElement).Controls.Add(lblJob(intElement))

            pnlElements.Controls.Add(Elements(intElement))
            ' The container grows by one 425-pixel tile width per element.
            pnlElements.Width = Elements.Count * 425

            ReDim Preserve ScoreboardElements(intElement)

            ScoreboardElements(intElement) = New Panel
            With ScoreboardElements(intElement)
                .BorderStyle = Windows.Forms.BorderStyle.Fixed3D
                .BackColor = Color.Gainsboro

                .Visible = False
            End With

            ' The scoreboard labels get only their alignment and position here; UpdateDisplay sets
            ' their sizes and fonts.
            ReDim Preserve lblScoreboardTrackerLine(intElement)

            lblScoreboardTrackerLine(intElement) = New Label
            With lblScoreboardTrackerLine(intElement)
                .BorderStyle = BorderStyle.None

                .TextAlign = ContentAlignment.MiddleCenter

                .Top = 0
                .Left = 0

                .Name = intElement.ToString
                .Visible = True
            End With

            ScoreboardElements(intElement).Controls.Add(lblScoreboardTrackerLine(intElement))

            ReDim Preserve lblScoreboardJob(intElement)

            lblScoreboardJob(intElement) = New Label
            With lblScoreboardJob(intElement)
                .BorderStyle = BorderStyle.None

                .TextAlign = ContentAlignment.MiddleCenter

                .Left = 0

                .Name = intElement.ToString
                .Visible = True
            End With

            ScoreboardElements(intElement).Controls.Add(lblScoreboardJob(intElement))

            ReDim Preserve lblScoreboardIndicator(intElement)

            lblScoreboardIndicator(intElement) = New Label
            With lblScoreboardIndicator(intElement)
                .BorderStyle = BorderStyle.FixedSingle
                .Name = intElement.ToString
                .Visible = True
            End With

            ScoreboardElements(intElement).Controls.Add(lblScoreboardIndicator(intElement))

            pnlElements.Controls.Add(ScoreboardElements(intElement))

        Catch ex As Exception
            strError = MODULENAME & ".CreateElement: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    ''' <summary>
    ''' Enters the scoreboard. The button text is switched, scrolling is reset and disabled, and the
    ''' filter controls and details are hidden. The auto-scroll choice is cleared so tmrScroll_Tick
    ''' falls back to the scroll bar.
    ''' </summary>
    Private Sub ViewScoreboard()
        btnView.Text = btnView.Text.Replace("scoreboard", "normal")

        HScrollBar.Enabled = False
        pnlElements.Left = 0

        lblSearchKey.Visible = False
        txtSearchKey.Visible = False
        cmbField.Visible = False
        lblAutoScroll.Visible = False

        cmbAutoScroll.Text = ""
        cmbAutoScroll.Visible = False

        pnlJobDetails.Visible = False

        bolScoreboardActive = True
        UpdateDisplay(MODULENAME & ".ViewScoreboard")
    End Sub

    Private Sub ViewNormal()
        ' Returns to the normal view and shows the filter and auto-scroll controls again; the
        ' details panel stays hidden.
        btnView.Text = btnView.Text.Replace("normal", "scoreboard")

        HScrollBar.Enabled = True

        lblSearchKey.Visible = True
        txtSearchKey.Visible = True
        cmbField.Visible = True
        lblAutoScroll.Visible = True

        cmbAutoScroll.Text = ""
        cmbAutoScroll.Visible = True

        bolScoreboardActive = False
        UpdateDisplay(MODULENAME & ".ViewNormal")
    End Sub

    ''' <summary>
    ''' Fills the details box from the job record whose key is in txtJobDetails.Tag and colours it
    ''' like that row's job label. When the key is not found, the old text stays.
    ''' </summary>
    Private Sub JobDetails(ByVal intElement As Integer)
        Dim intPosition As Integer
        Dim strText As String = ""
        Dim strLines() As String
        Dim strLine As String

        With txtJobDetails
            strText = strJobs
            intPosition = InStr(strText, txtJobDetails.Tag)

            If intPosition Then
                ' The record runs from the key to the first CR, including that CR. A CR is added
                ' first so the last record also ends in one.
                strText = strText.Substring(intPosition - 1)
                strText = strText & vbCr
                strText = strText.Substring(0, InStr(strText, vbCr))
                strLines = strText.Split(vbTab)

                strText = ""

                ' Each tab-separated field goes on its own line with a two-space indent.
                ' Backslashes then become a line break plus four spaces, so "L1\[G]" shows as "L1"
                ' above "    [G]".
                For Each strLine In strLines
                    strText = strText & "  " & strLine & vbCrLf
                Next

                strText = strText.Replace("\", vbCrLf & "    ")

                txtJobDetails.Text = strText
            End If

            .ForeColor = lblJob(intElement).ForeColor
            .BackColor = lblJob(intElement).BackColor

        End With
    End Sub

    ''' <summary>
    ''' Sorts the status rows by their second column. Column 2 is moved to the front, "@#$%" stands
    ''' in for the column tabs so the rows can pass through SortFiles as tab-separated entries, and
    ''' then column 2 is moved back.
    ''' </summary>
    Private Sub ResortLineStatus(ByRef strLineStatus As String)
        Dim intPosition As Integer
        Dim strTempFile As String = ""
        Dim strTempDirectory As String = ""
        Dim strLine As String
        Dim strColumn As String

        Try
            For Each strLine In strLineStatus.Split(vbCr)
                If strLine <> "" Then
                    intPosition = 1
                    strTempFile = ""

                    For Each strColumn In strLine.Split(vbTab)
                        ' Empty columns are skipped, so a row comes back without them.
                        If strColumn <> "" Then
                            ' "A\tB\tC" becomes "B@#$%A@#$%C@#$%".
                            If intPosition = 2 Then
                                strTempFile = strColumn & "@#$%" & strTempFile
                            Else
                                strTempFile = strTempFile & strColumn & "@#$%"
                            End If

                            intPosition = intPosition + 1
                        End If
                    Next

                    strTempDirectory = strTempDirectory & strTempFile & vbTab
                End If
            Next

            ' The rows go to SortFiles as one tab-separated list and come back in strTempFile in
            ' the same form.
            SortFiles("", strTempDirectory, False, strTempFile)

            strTempFile = strTempFile.Replace(vbTab, vbCr)
            strTempFile = strTempFile.Replace("@#$%", vbTab)

            strTempDirectory = ""

            For Each strLine In strTempFile.Split(vbCr)
                If strLine <> "" Then
                    intPosition = 1
                    strTempFile = ""

                    For Each strColumn In strLine.Split(vbTab)
                        If strColumn <> "" Then
                            ' Moving column 2 to the front again restores the original order:
                            ' "B\tA\tC\t" gives "A\tB\tC\t".
                            If intPosition = 2 Then
                                strTempFile = strColumn & vbTab & strTempFile
                            Else
                                strTempFile = strTempFile & strColumn & vbTab
                            End If

                            intPosition = intPosition + 1
                        End If
                    Next

                    strTempDirectory = strTempDirectory & strTempFile & vbCr
                End If
            Next

            ' The caller's string is replaced with the reordered rows, each ending in a CR.
            strLineStatus = strTempDirectory
        Catch ex As Exception
            strError = MODULENAME & ".ReSortLineStatus: " & vbCrLf & ex.Message & vbCrLf & strError
        End Try
    End Sub
#End Region
End Class

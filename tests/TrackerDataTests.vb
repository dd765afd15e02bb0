''' <summary>
''' mdlTrackerData on data roots made for each test.
''' </summary>
Public Class TrackerDataTests
  ''' <summary>
  ''' Splits a tab list, drops the empty entry after the trailing tab and sorts, so the order in
  ''' which folders come back does not matter.
  ''' </summary>
  Private Function Sorted(ByVal strList As String) As String()
    Return strList.Split(vbTab).Where(Function(str) str <> "").OrderBy(Function(str) str).ToArray()
  End Function

  <Fact>
  Public Sub UnitsLinesAndCommonNames()
    Dim strRoot As String = NewRoot()
    Directory.CreateDirectory(Path.Combine(strRoot, "EF", "Cycles"))
    For Each strFile As String In {"AB/Cycles/Tracker Cycles AB-2 20261214.txt", "AB/Cycles/Tracker Cycles AB-1 20261214.txt", _
                                   "AB/Temp.txt", "AB/DEBOUNCE Temp.txt", "CD/HVPS.txt", "EF/Cycles/Tracker Cycles EF-1 20261214.txt", "EF/CFD.txt"}
      ' Cycles files name the lines; AB-2's file is written first, yet the lines come out in
      ' order.
      File.WriteAllText(Path.Combine(strRoot, strFile), "")
    Next
    ' Every failing call puts its text before strError, so it is emptied first to check that
    ' nothing was added.
    strError = ""

    Assert.True(GetAllTrackerUnits("t", strRoot & "\"))
    Assert.Equal({"AB", "CD"}, Sorted(strAllUnits))
    Assert.True(GetAllTrackerLines("t", strRoot & "\", strAllUnits))
    Assert.Equal("AB-1" & vbTab & "AB-2" & vbTab & "CD-1" & vbTab, strAllLines)
    Assert.True(GetAllTrackerCommonNames("t", strRoot & "\", strAllUnits))
    ' "DEBOUNCE Temp.txt" adds no entry of its own, since Sorted keeps duplicates and Temp appears
    ' once; EF's CFD gives none because EF is not among the units.
    Assert.Equal({"HVPS", "Temp"}, Sorted(strAllCommonNames))
    Assert.Equal("", strError)
  End Sub

  <Fact>
  Public Sub LinesFailOnACyclesFileWithoutADate()
    Dim strRoot As String = NewRoot()
    File.WriteAllText(Path.Combine(strRoot, "AB", "Cycles", "Tracker Cycles AB-9.txt"), "")
    strError = ""

    Assert.True(GetAllTrackerUnits("t", strRoot & "\"))
    Assert.False(GetAllTrackerLines("t", strRoot & "\", strAllUnits))
    Assert.Null(strAllLines)
    Assert.StartsWith("mdlTrackerData.GetAllTrackerLines called from t: ", strError)
  End Sub

  <Fact>
  Public Sub DataFilenameIsTheDaysPathUnderTheUnit()
    Dim strFilename As String = ""
    Assert.True(DataFilename("t", "AB-2", New Date(2026, 3, 5), strFilename))
    ' The part before the dash gives the unit folder, then come year, year and month, and the full
    ' date: 2026-03-05 gives 2026, 202603 and 20260305.
    Assert.Equal("AB\2026\202603\20260305\Tracker Data AB-2 20260305.txt", strFilename)

    strError = ""
    ' A line id without a dash is refused, and the name comes back Nothing.
    Assert.False(DataFilename("t", "AB2", New Date(2026, 3, 5), strFilename))
    Assert.Null(strFilename)
    Assert.StartsWith("mdlTrackerData.DataFilename called from t: ", strError)
  End Sub

  <Fact>
  Public Sub ReadBlockReadsFromTheOffsetUpToTheEndOfTheFile()
    Dim strFile As String = Path.GetTempFileName()
    ' 500 chunks of ten characters, 5000 in all, each starting with its digit so a wrong offset
    ' shows.
    Dim strText As String = String.Concat(Enumerable.Range(0, 500).Select(Function(idx) (idx Mod 10).ToString & "abcdefghi"))
    File.WriteAllText(strFile, strText)
    Dim strBlock As String = ""

    Assert.True(ReadBlock("t", strFile, 10, strBlock))
    ' From offset 10 exactly 3000 characters are read, though 4990 remain.
    Assert.Equal(strText.Substring(10, 3000), strBlock)
    Assert.True(ReadBlock("t", strFile, 4000, strBlock))
    ' From offset 4000 only 1000 remain, and all of them come back.
    Assert.Equal(strText.Substring(4000), strBlock)

    strError = ""
    Assert.False(ReadBlock("t", strFile & ".missing", 0, strBlock))
    Assert.Null(strBlock)
    Assert.StartsWith("mdlTrackerData.ReadBlock called from t: ", strError)
  End Sub

  <Fact>
  Public Sub RecordToFieldsParsesRecordsAndGaps()
    Dim Fields As New structTrackerData
    ' The record's time is taken as UTC and converted to the local clock.
    Dim dteLocal As Date = New Date(2026, 12, 15, 13, 0, 0).ToLocalTime

    ' The fields are the record number after "#", a second field, the time, the cycle in seconds,
    ' the daylight saving flag and the note, whose trailing carriage return is kept.
    Assert.True(RecordToFields("t", "#12" & vbTab & "x" & vbTab & "2026-12-15 13:00:00" & vbTab & "30" & vbTab & "true" & vbTab & "Start" & vbCr, Fields))
    Assert.Equal(12, Fields.lngRecord)
    Assert.Equal(dteLocal, Fields.dteLocal)
    Assert.Equal((dteLocal - New Date(1970, 1, 1)).TotalSeconds, Fields.dblLocal)
    Assert.Equal(dteLocal.ToString("yyyy-MM-dd HH:mm:ss"), Fields.strLocal)
    Assert.Equal(30, Fields.dblCycleInSecs)
    Assert.True(Fields.bolDaylightSavingsTime)
    Assert.Equal("Start" & vbCr, Fields.strNote)

    ' A "#GAP" record has no number and gets 0; five fields without a note are also accepted.
    Assert.True(RecordToFields("t", "#GAP" & vbTab & "x" & vbTab & "2026-12-15 13:00:00" & vbTab & "0" & vbTab & "False" & vbCr, Fields))
    Assert.Equal(0, Fields.lngRecord)
    Assert.False(Fields.bolDaylightSavingsTime)
  End Sub

  ''' <summary>
  ''' Refused are seven fields, three fields, and a record whose number is neither numeric nor GAP.
  ''' </summary>
  <Theory>
  <InlineData("#12" & vbTab & "x" & vbTab & "2026-12-15 13:00:00" & vbTab & "30" & vbTab & "False" & vbTab & "Start" & vbTab & "More" & vbCr)>
  <InlineData("#12" & vbTab & "x" & vbTab & "2026-12-15 13:00:00")>
  <InlineData("#X" & vbTab & "x" & vbCr)>
  Public Sub RecordToFieldsRefusesOtherRecords(ByVal strRecord As String)
    Dim Fields As New structTrackerData
    Assert.False(RecordToFields("t", strRecord, Fields))
  End Sub

  <Fact>
  Public Sub RecordToFieldsReportsABadDate()
    ' lngRecord starts at 5, so the 0 below shows that a bad record resets it.
    Dim Fields As New structTrackerData With {.lngRecord = 5}
    strError = ""
    Assert.False(RecordToFields("t", "#1" & vbTab & "x" & vbTab & "not a date" & vbCr, Fields))
    Assert.Equal(0, Fields.lngRecord)
    Assert.StartsWith("mdlTrackerData.RecordToFields called from t: ", strError)
  End Sub
End Class

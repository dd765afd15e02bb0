Option Explicit On

Imports System.IO

Module mdlTrackerData
  Private Const MODULENAME As String = "mdlTrackerData"

' Tracker data line is tab delimited with fields in order:
'    lngRecord         As Long      ' The record index - will be 0 for a Gap
'    dteLocal          As Date      ' Date - yyyy-mm-dd hh:mm:ss in local time
'    dblLocal          As Double    ' Seconds in local time
'    strLocal          As String    ' Timestamp in local time
'    dteUTCTimestamp   As Date      ' Date - yyyy-mm-dd hh:mm:ss in UTC
'    dblCycleInSecs    As Double    ' The time in seconds between line cycles
'    bolDaylightSavingsTime As Boolean
'    strNotes          As String    ' The human readable notes for this line/cycle

  Public Structure structTrackerData
    Public lngRecord As Long            ' The record index - will be 0 for a Gap
    Public dteLocal As Date             ' Date - yyyy-mm-dd hh:mm:ss in local time
    Public dblLocal As Double           ' Seconds in local time
    Public strLocal As String           ' Timestamp in local time
    Public dteUTCTimestamp As Date      ' Date - yyyy-mm-dd hh:mm:ss in UTC
    Public dblCycleInSecs As Double
    Public bolDaylightSavingsTime As Boolean
    Public strNote As String
    Public strTrackerLine As String
  End Structure

  ''' <summary>
  ''' Number of chars ReadBlock asks for in one call.
  ''' </summary>
  Public TRACKER_READ_BLOCK_SIZE = 3000

  ''' <summary>
  ''' Each list holds names ended by a tab, including the last, and is set to Nothing when its
  ''' builder fails.
  ''' </summary>
  Public strAllUnits As String = ""
  Public strAllLines As String = ""
  Public strAllCommonNames As String = ""

  Public Function GetAllTrackerUnits(ByRef strCalledFrom As String, _
                                     ByVal strDirectory As String) As Boolean
    ' ====================================================================
    ' Description   : Get all the tracker units found in the specified 
    '                 directory.  The crucial difference between this
    '                 this function and 'GetAllTrackerLines' is that
    '                 this only returns a list of tracker units that
    '                 have both 'Cycles' and 'States' subfolders,
    '                 whereas GetAllTrackerLines will return a list
    '                 of tracker lines that fall under a given tracker
    '                 regardless of completeness of the subfolders of
    '                 the tracker.
    ' Parameters    : strCalledFrom = the calling function
    '                 strDirectory from which to get the folder objects
    ' Returns       : True = success, else False
    ' ====================================================================
    Dim strDirectories As String = ""
    Dim strFolders() As String
    Dim strFolder As String = ""

    Try
      strAllUnits = ""
      If Not GetDirectories("mdlTrackerData.GetAllTrackerUnits", strDirectory, strDirectories) Then
        Return False
      End If

      strFolders = strDirectories.Split(ControlChars.Tab)
      For Each strFolder In strFolders
        If strFolder <> "" Then
          ' strDirectory must end with "\" because the folder name is appended directly. Units
          ' missing either subfolder are left out.
          If Directory.Exists(strDirectory & strFolder & "\Cycles") And _
             Directory.Exists(strDirectory & strFolder & "\States") Then
            strAllUnits &= strFolder & ControlChars.Tab
          End If
        End If
      Next

      Return True
    Catch ex As Exception
      ' The new message goes in front, so earlier errors remain below it in strError.
      strError = "mdlTrackerData.GetAllTrackerUnits called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      strAllUnits = Nothing
      Return False
    End Try
  End Function
  Public Function GetAllTrackerLines(ByRef strCalledFrom As String, _
                                     ByVal strDirectory As String, _
                                     ByVal strAllUnits As String) As Boolean
    ' ====================================================================
    ' Description   : Get all the tracker lines found in the '*\Cycles'
    '                 directories. 
    ' Parameters    : strCalledFrom = the calling function
    '                 strDirectory from which to get the data files
    ' Returns       : True = success, else False
    ' ====================================================================
    Dim strDataFiles As String = ""
    Dim strFiles() As String
    Dim strTrackerUnits() As String
    Dim strTrackerUnit As String
    Dim strFile As String
    Dim idx As Integer

    Try
      strAllLines = ""
      ' Reads the module list built by GetAllTrackerUnits, so that must run first.
      strTrackerUnits = mdlTrackerData.strAllUnits.Split(ControlChars.Tab)        ' Process them one cabinet at a time

      ' Each pass rescans every unit. The duplicate check below keeps a line from being listed
      ' twice across passes.
      For idx = 1 To 3                                             ' Handle the trackers in a roundrobin fashion
        For Each strTrackerUnit In strTrackerUnits
          If strTrackerUnit <> "" Then
            If GetFiles("mdlTrackerData.GetAllTrackerLines", strDirectory & strTrackerUnit & "\Cycles\", strDataFiles) Then
              strFiles = strDataFiles.Split(ControlChars.Tab)
              For Each strFile In strFiles
                If strFile <> "" Then
                  ' InStr is 1-based and Substring 0-based, so this takes the text from index 15
                  ' up to the first space at or after it. A space at position 20 gives a length of
                  ' 4. With no space, the length is negative, Substring throws and the whole call
                  ' returns False.
                  strDataFiles = strFile.Substring(15, InStr(16, strFile, " ") - 16)
                  ' The leading tab lets the first entry match too, and the tabs on both sides
                  ' keep a line name from matching inside a longer one.
                  If Not (ControlChars.Tab & strAllLines).Contains(ControlChars.Tab & strDataFiles & ControlChars.Tab) Then
                    strAllLines &= strDataFiles & ControlChars.Tab
                  End If
                End If
              Next
            End If
          End If
        Next
      Next

      Call SortFiles("mdlTrackerData.GetAllTrackerLines", strAllLines, False, strAllLines)

      Return True
    Catch ex As Exception
      strError = "mdlTrackerData.GetAllTrackerLines called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      strAllLines = Nothing
      Return False
    End Try
  End Function
  Public Function GetAllTrackerCommonNames(ByRef strCalledFrom As String, _
                                           ByVal strDirectory As String, _
                                           ByVal strAllUnits As String) As Boolean
    ' ====================================================================
    ' Description   : Get all the tracker common names found in the 
    '                 '*\*.txt' directories. For example, for the PMT,
    '                 the PMT\*.txt files have the common names of:
    '                 HVPS, Temp, and CFD.
    ' Parameters    : strCalledFrom = the calling function
    '                 strDirectory from which to get the data files
    ' Returns       : True = success, else False
    ' ====================================================================
    Dim strDataFiles As String = ""
    Dim strFiles() As String
    Dim strTrackerUnits() As String
    Dim strTrackerUnit As String
    Dim strFile As String

    Try
      strAllCommonNames = ""
      strTrackerUnits = mdlTrackerData.strAllUnits.Split(ControlChars.Tab)        ' Process them file at a time

      For Each strTrackerUnit In strTrackerUnits
        If strTrackerUnit <> "" Then
          ' Unlike GetAllTrackerLines, a failed unit stops the scan and returns False.
          If Not GetFilesWithSearch("mdlTrackerData.GetAllTrackerCommonNames", strDirectory & strTrackerUnit & "\", "*.txt", strDataFiles) Then
            Return False
          End If

          strFiles = strDataFiles.Split(ControlChars.Tab)
          For Each strFile In strFiles
            If strFile <> "" Then
              ' The prefix test is not case-sensitive.
              If Not strFile.ToUpper.StartsWith("DEBOUNCE") Then                    ' Debounce files are an integral part of Averaging
                ' Replace is case-sensitive, so "Temp.txt" becomes "Temp" but a ".TXT" extension
                ' is kept.
                strAllCommonNames &= strFile.Replace(".txt", "") & ControlChars.Tab ' do not process them directly
              End If
            End If
          Next
        End If
      Next

      Return True
    Catch ex As Exception
      strError = "mdlTrackerData.GetAllTrackerCommonNames called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      strAllCommonNames = Nothing
      Return False
    End Try
  End Function
  Public Function DataFilename(ByRef strCalledFrom As String, _
                               ByVal strTrackerLine As String, _
                               ByVal dteDate As Date, _
                               ByRef strDataFilename As String) As Boolean
    ' ====================================================================
    ' Description   : Given the Tracker line and a date, return the 
    '                 relative path of the data file for that day
    ' Parameters    : strCalledFrom = the calling function
    '                 strTrackerLine = the tracker line identifier
    '                 dteDate = the cabinet Data file of interest
    '                 strDataFilename = the resulting data filename
    ' Returns       : True = success, else False
    ' ====================================================================
    Try
      ' The unit folder is the part of the line name before its first "-", so a line name with no
      ' "-" makes Substring throw and the call return False. For line "AB-2" the result is
      ' "AB\yyyy\yyyyMM\yyyyMMdd\Tracker Data AB-2 yyyyMMdd.txt", relative to the data root.
      strDataFilename = strTrackerLine.Substring(0, strTrackerLine.IndexOf("-")) & "\" & _
                        dteDate.Year.ToString & "\" & dteDate.Year.ToString & _
                        Format(dteDate.Month, "00") & "\" & dteDate.Year.ToString & Format(dteDate.Month, "00") & _
                        Format(dteDate.Day, "00") & "\Tracker Data " & strTrackerLine & " " & dteDate.Year.ToString & _
                        Format(dteDate.Month, "00") & Format(dteDate.Day, "00") & ".txt"
      Return True
    Catch ex As Exception
      strError = "mdlTrackerData.DataFilename called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      strDataFilename = Nothing
      Return False
    End Try
  End Function
  Public Function ReadBlock(ByRef strCalledFrom As String, _
                            ByVal strFilename As String, _
                            ByVal lngStart As Long, _
                            ByRef strBlock As String) As Boolean
    ' ====================================================================
    ' Description   : Given a filename, read the specified number of 
    '                 characters into the string.  If an error occured,
    '                 retry at least two additional times. 
    ' Parameters    : strCalledFrom = the calling function
    '                 strFilename = the file to read
    '                 lngStart = starting location to read
    '                 strBlock = the contents of the file
    ' Returns       : True = success, else False
    ' ====================================================================
    Dim intRetry As Integer = 0
    Dim tsr As System.IO.StreamReader = Nothing
    Dim strTempBlock As String
    Dim lngLength As Long
    Dim rChars() As Char

    Do
      Try
        strBlock = ""
        tsr = New StreamReader(strFilename)
        With tsr
          ' read rChars from file
          lngLength = TRACKER_READ_BLOCK_SIZE
          ' Near the end of the file the read is cut to what remains: with a 10000-byte file and
          ' lngStart 9000, only 1000 chars are requested.
          If lngStart + lngLength > .BaseStream.Length Then
            ' the start plus length is longer than the file
            ' change the length to be the rest of the file
            lngLength = .BaseStream.Length - lngStart
          End If
          ReDim rChars(lngLength)
          ' Position is a byte offset into the file and is set before any read, so the reader has
          ' nothing buffered from an earlier position.
          .BaseStream.Position = lngStart
          .ReadBlock(rChars, 0, lngLength)
          .Close()
          .Dispose()

          strTempBlock = New String(rChars)
          strBlock = strTempBlock.Substring(0, strTempBlock.Length - 1)

          Return True
        End With

      Catch ex As Exception
        ' Any exception closes the reader and restarts the whole read from a new StreamReader; the
        ' third failure ends the loop, so there are at most three attempts.
        If tsr IsNot Nothing Then tsr.Close()
        intRetry += 1
        If intRetry = 3 Then
          strError = "mdlTrackerData.ReadBlock called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
          strBlock = Nothing
          Return False
        End If
      End Try
    Loop
  End Function
  Public Function RecordToFields(ByRef strCalledFrom As String, _
                                 ByVal strRecord As String, _
                                 ByRef Fields As structTrackerData) As Boolean
    ' ====================================================================
    ' Description   : Parse 
    ' Parameters    : strCalledFrom = the calling function
    '                 strRecord = the string to parse
    '                 Fields = the resultant structure
    ' Returns       : True = success, else False
    ' ====================================================================
    Dim intField As Integer = 0
    Dim strElements As String()
    Dim strElement As String

    Try
      ' Make sure the record matches what should be in the file
      '
      If strRecord.StartsWith("#") And strRecord.EndsWith(vbCr) Then
        strElements = strRecord.Split(ControlChars.Tab)
        For Each strElement In strElements
          intField += 1
          ' More than six fields fails the record. With fewer, the fields not reached keep
          ' whatever the caller's structure already held.
          Select Case intField
            Case 1  ' Index/record number
              If strElement = "#GAP" Then
                Fields.lngRecord = 0
              ElseIf IsNumeric(strElement.Substring(1, strElement.Length - 1)) Then
                Fields.lngRecord = strElement.Substring(1, strElement.Length - 1)
              Else
                Return False
              End If
            ' The second field is not read; the local values are derived from the UTC field
            ' instead.
            Case 2  'Skip
            Case 3  ' Date/Time - yyyy-mm-dd hh:mm:ss (UTC)
              ' The implicit String-to-Date conversion follows the current culture. The result has
              ' an unspecified Kind, which ToLocalTime treats as UTC.
              Fields.dteUTCTimestamp = strElement
              Fields.dteLocal = Fields.dteUTCTimestamp.ToLocalTime
              If Not ConvertDateToSeconds("mdlTrackerData.RecordToFields", Fields.dteLocal, Fields.dblLocal) Then
                Return False
              End If
              If Not ConvertDateToTimestamp("mdlTrackerData.RecordToFields", Fields.dteLocal, Fields.strLocal) Then
                Return False
              End If
            Case 4  ' Time in seconds between line cycles
              Fields.dblCycleInSecs = strElement
            Case 5  ' Daylight Savings Time
              ' Only "true" in any letter case gives True; anything else is False.
              Fields.bolDaylightSavingsTime = IIf(strElement.ToUpper = "TRUE", True, False)
            Case 6  ' Note
              Fields.strNote = strElement
            Case Else
              Return False
          End Select
       Next
        Return True
      End If
      Return False
    Catch ex As Exception
      strError = "mdlTrackerData.RecordToFields called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      ' Resets every field of the structure to its default value.
      Fields = Nothing
      Return False
    End Try
  End Function
End Module

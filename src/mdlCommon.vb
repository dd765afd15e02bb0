Option Explicit On

Module mdlCommon
  Private Const MODULENAME As String = "mdlCommon"

  ''' <summary>
  ''' The error text, newest first. frmMain.tmrError_Tick shows it, logs it and clears it.
  ''' </summary>
  Public strError As String = ""

  ''' <summary>
  ''' The data root, the folder the program is started in, ending in "\".
  ''' </summary>
  Public strCurrentDirectory As String = CurDir() & "\"

  Public Function GetDirectories(ByRef strCalledFrom As String, _
                                 ByVal strDirectory As String, _
                                 ByRef strDirectories As String) As Boolean
    ' ====================================================================
    ' Description   : Get the names of the subfolders of a folder
    ' Parameters    : strCalledFrom = the calling function
    '                 strDirectory = the folder to look in
    '                 strDirectories = the names, each followed by a tab
    ' Returns       : True = success, else False
    ' ====================================================================
    Try
      strDirectories = ""
      For Each dirInfo As DirectoryInfo In New DirectoryInfo(strDirectory).GetDirectories()
        strDirectories &= dirInfo.Name & ControlChars.Tab
      Next
      Return True
    Catch ex As Exception
      strError = MODULENAME & ".GetDirectories called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      strDirectories = Nothing
      Return False
    End Try
  End Function
  Public Function GetFiles(ByRef strCalledFrom As String, _
                           ByVal strDirectory As String, _
                           ByRef strFiles As String) As Boolean
    ' ====================================================================
    ' Description   : Get the names of the files in a folder
    ' Parameters    : strCalledFrom = the calling function
    '                 strDirectory = the folder to look in
    '                 strFiles = the names, each followed by a tab
    ' Returns       : True = success, else False
    ' ====================================================================
    Return GetFilesWithSearch(MODULENAME & ".GetFiles called from " & strCalledFrom, strDirectory, "*", strFiles)
  End Function
  Public Function GetFilesWithSearch(ByRef strCalledFrom As String, _
                                     ByVal strDirectory As String, _
                                     ByVal strSearch As String, _
                                     ByRef strFiles As String) As Boolean
    ' ====================================================================
    ' Description   : Get the names of the files in a folder that match
    '                 a wildcard pattern
    ' Parameters    : strCalledFrom = the calling function
    '                 strDirectory = the folder to look in
    '                 strSearch = the pattern, such as "*.txt"
    '                 strFiles = the names, each followed by a tab
    ' Returns       : True = success, else False
    ' ====================================================================
    Try
      strFiles = ""
      For Each filInfo As FileInfo In New DirectoryInfo(strDirectory).GetFiles(strSearch)
        strFiles &= filInfo.Name & ControlChars.Tab
      Next
      Return True
    Catch ex As Exception
      strError = MODULENAME & ".GetFilesWithSearch called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      strFiles = Nothing
      Return False
    End Try
  End Function
  Public Function SortFiles(ByRef strCalledFrom As String, _
                            ByVal strList As String, _
                            ByVal bolDescending As Boolean, _
                            ByRef strSorted As String) As Boolean
    ' ====================================================================
    ' Description   : Sort a tab separated list, dropping empty entries
    ' Parameters    : strCalledFrom = the calling function
    '                 strList = the list to sort
    '                 bolDescending = True sorts highest first
    '                 strSorted = the sorted list, each entry followed by a tab
    ' Returns       : True = success, else False
    ' ====================================================================
    Dim strEntries() As String

    Try
      strEntries = strList.Split(New Char() {ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
      Array.Sort(strEntries, StringComparer.Ordinal)
      If bolDescending Then Array.Reverse(strEntries)

      strSorted = ""
      For Each strEntry As String In strEntries
        strSorted &= strEntry & ControlChars.Tab
      Next
      Return True
    Catch ex As Exception
      strError = MODULENAME & ".SortFiles called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      strSorted = Nothing
      Return False
    End Try
  End Function
  Public Function ReadFile(ByRef strCalledFrom As String, _
                           ByVal strFilename As String, _
                           ByRef strContents As String) As Boolean
    ' ====================================================================
    ' Description   : Read the whole text of a file
    ' Parameters    : strCalledFrom = the calling function
    '                 strFilename = the file to read
    '                 strContents = the text of the file
    ' Returns       : True = success, else False
    ' ====================================================================
    Try
      strContents = File.ReadAllText(strFilename)
      Return True
    Catch ex As Exception
      strError = MODULENAME & ".ReadFile called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      strContents = Nothing
      Return False
    End Try
  End Function
  Public Function ConvertDateToSeconds(ByRef strCalledFrom As String, _
                                       ByVal dteDate As Date, _
                                       ByRef dblSeconds As Double) As Boolean
    ' ====================================================================
    ' Description   : Seconds from 1970-01-01 00:00:00 to the date, on
    '                 the date's own clock
    ' Parameters    : strCalledFrom = the calling function
    '                 dteDate = the date to convert
    '                 dblSeconds = the resulting seconds
    ' Returns       : True = success, else False
    ' ====================================================================
    Try
      dblSeconds = (dteDate - New Date(1970, 1, 1)).TotalSeconds
      Return True
    Catch ex As Exception
      strError = MODULENAME & ".ConvertDateToSeconds called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      dblSeconds = Nothing
      Return False
    End Try
  End Function
  Public Function ConvertDateToTimestamp(ByRef strCalledFrom As String, _
                                         ByVal dteDate As Date, _
                                         ByRef strTimestamp As String) As Boolean
    ' ====================================================================
    ' Description   : The date as "yyyy-MM-dd HH:mm:ss"
    ' Parameters    : strCalledFrom = the calling function
    '                 dteDate = the date to convert
    '                 strTimestamp = the resulting timestamp
    ' Returns       : True = success, else False
    ' ====================================================================
    Try
      strTimestamp = Format(dteDate, "yyyy-MM-dd HH:mm:ss")
      Return True
    Catch ex As Exception
      strError = MODULENAME & ".ConvertDateToTimestamp called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      strTimestamp = Nothing
      Return False
    End Try
  End Function
  Public Function InUseFileCreate(ByRef strCalledFrom As String) As Boolean
    ' ====================================================================
    ' Description   : Write the current time to this computer's in-use
    '                 file in the data root
    ' Parameters    : strCalledFrom = the calling function
    ' Returns       : True = success, else False
    ' ====================================================================
    Try
      File.WriteAllText(strCurrentDirectory & "In Use- Line Status " & My.Computer.Name & ".txt", Now.ToString)
      Return True
    Catch ex As Exception
      strError = MODULENAME & ".InUseFileCreate called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      Return False
    End Try
  End Function
  Public Function InUseFileDelete(ByRef strCalledFrom As String) As Boolean
    ' ====================================================================
    ' Description   : Delete this computer's in-use file
    ' Parameters    : strCalledFrom = the calling function
    ' Returns       : True = success, else False
    ' ====================================================================
    Try
      File.Delete(strCurrentDirectory & "In Use- Line Status " & My.Computer.Name & ".txt")
      Return True
    Catch ex As Exception
      strError = MODULENAME & ".InUseFileDelete called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      Return False
    End Try
  End Function
  Public Function ConvertTextToColor(ByRef strCalledFrom As String, _
                                     ByVal strText As String) As Color
    ' ====================================================================
    ' Description   : The colour that the text names, with or without a
    '                 "COLOR_" prefix; Color.Empty when it names none
    ' Parameters    : strCalledFrom = the calling function
    '                 strText = the colour name, such as "COLOR_Green"
    ' Returns       : the colour
    ' ====================================================================
    Dim clrColor As Color

    Try
      clrColor = Color.FromName(Trim(strText).Replace("COLOR_", ""))
      If clrColor.IsKnownColor Then Return clrColor
      Return Color.Empty
    Catch ex As Exception
      strError = MODULENAME & ".ConvertTextToColor called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
      Return Color.Empty
    End Try
  End Function
  Public Function ForegroundColor(ByRef strCalledFrom As String, _
                                  ByVal strText As String) As Color
    ' ====================================================================
    ' Description   : A readable text colour on the colour the text names:
    '                 White on a dark colour, else Black
    ' Parameters    : strCalledFrom = the calling function
    '                 strText = the colour name, such as "COLOR_Green"
    ' Returns       : the text colour
    ' ====================================================================
    Dim clrBack As Color = ConvertTextToColor(MODULENAME & ".ForegroundColor called from " & strCalledFrom, strText)

    If clrBack = Color.Empty Then Return Color.Black
    ' Perceived brightness on a 0 - 255 scale.
    If clrBack.R * 0.299 + clrBack.G * 0.587 + clrBack.B * 0.114 < 128 Then Return Color.White
    Return Color.Black
  End Function
End Module

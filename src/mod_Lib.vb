' Collects helpers that the other routines here build on. ParseString splits text for
' CompareVersions, CreateDir and ResolveRelativePaths, while JoinPath and ValidPath drive
' CreateDir, DeleteDir, GetFolders and GetUniqueTempDir. Arrays filled or searched here are
' treated as 1-based with element 0 left unused, so an index result of 0 can mean "not found". INI
' settings are read either straight from disk through the Win32 profile API, or from an in-memory
' copy kept in two module variables: OpenINIFile fills that copy, FastReadINIValue reads it, and
' CloseINIFile drops it. Native calls use the ANSI entry points, and the functions here pre-size
' string buffers for the API to write into.
Imports Microsoft.VisualBasic.Compatibility

Module mod_Lib
' General utility library.
'
'  Public Procedures:
'   CompareVersions(sVer1, sVer2) - Accepts two version numbers in
'     "Major.Minor.Release.Revision" format.  Returns:
'     1 - Version1 < Version2
'     0 - Version 1 = Version2
'     2 - Version1 > Version2
'   AddToList(lListArray, lID) - Looks for lID in lListArray, adds if not found.
'   ParseString(sString, sDelimiter, sReturnArray) - Returns sReturnArray where
'     each item is sString broken up at sDelimeter.
'   ReplaceString(sString, sSearchString, sReplaceString) - Returns sString with
'     all occurances of sSearchString replaced with sReplaceString.
'   LongInArray(lSearch, lArray) - Returns TRUE if lSearch is an element of lArray.
'   StringInArray(sSearch, sArray) - Returns TRUE if sSearch is an element of sArray.
'   StringIndexInArray(sSearch, sArray) - Returns index where sSearch has a partial match
'     in sArray.
'   JoinPath(sPath1, sPath2) - Strips trailing backslashes from sPath1 and leading
'     backslashes from sPath2 before returning the joined path.
'   JoinUnixPath(sPath1, sPath2) - Same as JoinPath but uses unix-style forward slashes ("/")
'     instead of backslashes.
'   DeleteDir(sDir) - Deletes sDir, returning false if failure.
'   ValidPath(sDir) - Returns TRUE if sDir exists, FALSE otherwise.
'   ValidFile(sFile) - Returns TRUE if sFile exists, FALSE otherwise.
'   OpenINIFile(sINIFile) - Reads and caches sINIFile for future access.
'   CloseINIFile - Closes currently open INI file.
'   FastReadINIValue - Reads a value from the currently open INI file.  If the INI file isn't open,
'     it will be.
'   ResolveRelativePaths(sDir) - Returns sDir with all relative paths resolved.
'   LogEntry(sLogFile, sEntry) - Adds sEntry to sLogFile.  The file will be created if it
'     doesn't exist.
'   WriteArrayToFile(sArray, sFileName) - Writes elements of sArray to sFileName.
'   CreateDir(sDir) - Creates entire directory path sDir
'   GetTempDir - Returns location of temporary directory
'   GetUniqueTempDir - Returns unique directory in system temp directory.
'   GetShortName(sLongFileName) - Returns short path name for sLongFileName
'   ResolveRelativePaths(sDir) - Returns sDir with all relative portions of the path
'     resolved.
'   OpenFolderDialog(lFormHwnd, sTitle) - Opens a folder select dialog
'   OpenFileDialog(lFormHwnd, lAppInstance, sInitDir, sFileFilter, sTitle) - Opens a file
'     select dialog
'   GetXMLTagValue(sLine, sTag) - Returns text within XML tag sTag
'   GetXMLValue(sLine, sValueName) - Returns value for attribute sValueName
'   GetFolders(sDir, sFolders) - Returns an array of all folders that exist directly in sDir
'   GetName(sFile) - Returns name only from file path sFile
'   GetPath(sFile) - Returns path only from file path sFile
'   StripFileExt(sFile) - Returns sFile with extension removed
'
'  Public Functions:
'   GetRegistryValue(lRoot, sKey, sName) - Returns a string registry value located
'     at lRoot\sKey with name sName.

'   GetINIFileValue(sSection, sKeyName, sDefaultVal, sINIFileName) - Returns value
'     at sSection\sKeyName in sINIFileName.  Returns sDefaultValue if no such
'     value is found.
'   SetINIFileValue(sSection, sKeyName, sValue, sINIFileName) - Sets the value at
'     sSection\sKeyName in sINIFileName equal to sValue.  Returns TRUE if successful,
'     FALSE otherwise.

'  Win32 Function Calls
Private Declare Function GetTempPath Lib "KERNEL32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
''' <summary>
''' GetPrivateProfileStringA copies into the ByVal string passed as lpReturnedString and returns the
''' number of characters written, not counting the terminating null; GetINIFileValue uses that count
''' to trim the buffer.
''' </summary>
Private Declare Function GetPrivateProfileStringA Lib "KERNEL32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
Private Declare Function WritePrivateProfileStringA Lib "KERNEL32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Boolean
''' <summary>
''' Returns the length of the short path written, or 0 on failure; GetShortName uses this directly
''' as the trim length.
''' </summary>
Private Declare Function GetShortPathNameA Lib "KERNEL32" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer
''' <summary>
''' The structure is passed ByRef so the dialog can write the chosen file back into its sFile
''' buffer.
''' </summary>
Private Declare Function GetOpenFileName Lib "comdlg32.dll" Alias "GetOpenFileNameA" (ByRef ofnOpenFileName As OpenFileName) As Integer
Private Declare Function SHBrowseForFolder Lib "SHELL32.DLL" Alias "SHBrowseForFolderA" (ByRef biBrowseInfo As BrowseInfo) As Integer
Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
Private Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
''' <summary>
''' Two declarations alias the same RegQueryValueExA entry so lpData can be passed either as a null
''' pointer, to ask only for the size, or as a string buffer; GetRegistryValue calls them in that
''' order.
''' </summary>
Private Declare Function RegQueryValueExNULL Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer
Private Declare Function RegQueryValueExString Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer

'  Version comparison results
Public Const VER_GREATER_THAN As Short = 2
''' <summary>
''' These codes are the values CompareVersions returns.
''' </summary>
Public Const VER_LESS_THAN As Short = 1
Public Const VER_EQUALS As Short = 0

'  Registry root directories
Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
''' <summary>
''' Predefined Win32 root key handles, passed as lRoot to GetRegistryValue.
''' </summary>
Public Const HKEY_CURRENT_USER As Integer = &H80000001
Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
Public Const HKEY_USERS As Integer = &H80000003

'  Registry key security and access rights
Private Const KEY_QUERY_VALUE As Short = &H1
Private Const KEY_QUERY_VALUE_64 As Short = &H101

'  Registry key type
Private Const REG_SZ As Integer = 1

'  OpenFileName flags from commdlg.h
Private Const OFN_READONLY As Short = &H1
''' <summary>
''' Of these flags, OpenFileDialog combines only OFN_HIDEREADONLY and OFN_FILEMUSTEXIST.
''' </summary>
Private Const OFN_OVERWRITEPROMPT As Short = &H2
Private Const OFN_HIDEREADONLY As Short = &H4
Private Const OFN_NOCHANGEDIR As Short = &H8
Private Const OFN_SHOWHELP As Short = &H10
Private Const OFN_ENABLEHOOK As Short = &H20
Private Const OFN_ENABLETEMPLATE As Short = &H40
Private Const OFN_ENABLETEMPLATEHANDLE As Short = &H80
Private Const OFN_NOVALIDATE As Short = &H100
Private Const OFN_ALLOWMULTISELECT As Short = &H200
Private Const OFN_EXTENSIONDIFFERENT As Short = &H400
Private Const OFN_PATHMUSTEXIST As Short = &H800
Private Const OFN_FILEMUSTEXIST As Short = &H1000
Private Const OFN_CREATEPROMPT As Short = &H2000
Private Const OFN_SHAREAWARE As Short = &H4000
Private Const OFN_NOREADONLYRETURN As Short = &H8000S
Private Const OFN_NOTESTFILECREATE As Integer = &H10000
Private Const OFN_NONETWORKBUTTON As Integer = &H20000
Private Const OFN_NOLONGNAMES As Integer = &H40000

' Folder Selection Flags from WinUser.h
Private Const BIF_STATUSTEXT As Short = &H4
''' <summary>
''' OpenFolderDialog combines BIF_EDITBOX, BIF_VALIDATE and BIF_USENEWUI.
''' </summary>
Private Const BIF_RETURNFSANCESTORS As Short = &H8
Private Const BIF_EDITBOX As Short = &H10
Private Const BIF_VALIDATE As Short = &H20
Private Const BIF_USENEWUI As Short = &H40

' Type structures used in Win32 calls
Private Structure OpenFileName
  ''' <summary>
  ''' Fields follow the Win32 OPENFILENAME layout in order, because the structure is marshaled
  ''' sequentially; reordering or retyping a field would shift every later one.
  ''' </summary>
  Public lStructSize As Integer
  Public lOwner As Integer
  Public lInstance As Integer
  Public sFilter As String
  Public sCustomFilter As String
  Public lMaxCustFilter As Integer
  Public lFilterIndex As Integer
  Public sFile As String
  Public lMaxFile As Integer
  Public sFileTitle As String
  Public lMaxFileTitle As Integer
  Public sInitialDir As String
  Public sTitle As String
  Public lFlags As Integer
  Public iFileOffset As Short
  Public iFileExtension As Short
  Public sDefExt As String
  Public lCustData As Integer
  Public lHook As Integer
  Public sTemplateName As String
End Structure

Private Structure BrowseInfo
  ''' <summary>
  ''' Fields follow the Win32 BROWSEINFO order; sDisplayName must be a preallocated buffer because
  ''' the shell writes the selected folder's display name into it.
  ''' </summary>
  Public lOwner As Integer
  Public lRoot As Integer
  Public sDisplayName As String
  Public sTitle As String
  Public lFlags As Integer
  Public lCallBack As Integer
  Public lParam As Integer
  Public iImage As Short
End Structure


'  Private module variables
Dim msActiveINIFile As String
''' <summary>
''' Holds the parsed INI data keyed by lower-case "section-key", paired with msActiveINIFile naming
''' the file it came from; it is Nothing until OpenINIFile loads a file, and again after
''' CloseINIFile.
''' </summary>
Dim mcolINIFileData As Collection

''' <summary>
''' Appends lID at UBound+1 only when no element from index 1 up already equals it, which keeps the
''' list free of duplicates. For {_, 4, 7}, adding 7 leaves it unchanged and adding 9 grows it to
''' {_, 4, 7, 9}. Element 0 is never searched or written.
''' </summary>
Public Sub AddToList(ByRef lListArray() As Integer, ByRef lID As Integer)

Dim bTestVal As Boolean
Dim lTemp As Integer
Dim lSize As Integer
    
'  Tests lID for existence in lListArray.  If it's not present,
'  it's added to the list.

  bTestVal = False
  lSize = UBound(lListArray)
  For lTemp = 1 To lSize
    If lID = lListArray(lTemp) Then
      bTestVal = True
      Exit For
    End If
  Next lTemp

  ' ReDim Preserve keeps the existing elements while extending the bound by one.
  If Not bTestVal Then
    lSize = lSize + 1
    ReDim Preserve lListArray(lSize)
    lListArray(lSize) = lID
  End If

End Sub

''' <summary>
''' Clearing the file name forces the next OpenINIFile or FastReadINIValue to reread from disk,
''' which is how a caller picks up changes made with SetINIFileValue.
''' </summary>
Public Sub CloseINIFile()
'  Clean up the active INI File.

    msActiveINIFile = ""
    mcolINIFileData = Nothing
    
End Sub

Public Function CompareVersions(ByRef sVer1 As String, ByRef sVer2 As String) As Integer

' Compares two version numbers in "Major.Minor.Release.Revision" format.  Returns:
'    1 - Version 1 < Version 2
'    0 - Version 1 = Version 2
'    2 - Version 1 > Version 2

Dim sVerArray1(-1) As String
Dim sVerArray2(-1) As String
Dim lTemp As Integer

  ParseString(sVer1, ".", sVerArray1)
  ParseString(sVer2, ".", sVerArray2)

  CompareVersions = VER_EQUALS
  lTemp = 1

  ' Parts of sVer1 beyond the end of sVer2 matter only if nonzero, so "1.2.0" equals "1.2".
  While lTemp <= UBound(sVerArray1) And CompareVersions = VER_EQUALS
    If lTemp > UBound(sVerArray2) Then
      If Val(sVerArray1(lTemp)) > 0 Then
        CompareVersions = VER_GREATER_THAN
      End If
    Else
      If Val(sVerArray1(lTemp)) < Val(sVerArray2(lTemp)) Then
        CompareVersions = VER_LESS_THAN
      ElseIf Val(sVerArray1(lTemp)) > Val(sVerArray2(lTemp)) Then
        CompareVersions = VER_GREATER_THAN
      End If
    End If
    lTemp = lTemp + 1
  End While

  ' Continues with the parts only sVer2 has, starting just past sVer1's last index.
  lTemp = UBound(sVerArray1) + 1
  While lTemp <= UBound(sVerArray2) And CompareVersions = VER_EQUALS
    If Val(sVerArray2(lTemp)) > 0 Then
      CompareVersions = VER_LESS_THAN
    End If
    lTemp = lTemp + 1
  End While

End Function

''' <summary>
''' Creates each missing folder along sDir, one level at a time, after dropping a trailing
''' backslash. Only a path starting "\\", a drive form "X:\" or a path rooted at "/" is accepted,
''' the last keeping its part before the first backslash as the fixed start, as a drive does; any
''' other form returns False without touching the disk. Any runtime error, such as MkDir being
''' refused, also returns False.
''' </summary>
Public Function CreateDir(ByRef sDir As String) As Boolean

    Dim lParseChar As Integer
    Dim sHost As String
    Dim sHostDrive As String
    Dim sTemp As String
    Dim sDirArray(-1) As String
    Dim lTemp As Integer

  On Error GoTo CreateDirError

    CreateDir = False
    sTemp = sDir
    If Mid(sTemp, Len(sTemp), 1) = "\" Then sTemp = Mid(sTemp, 1, Len(sTemp) - 1)
    If Mid(sTemp, 1, 2) = "\\" Then
        CreateDir = True
        ' lParseChar marks the separator after the leading prefix. Everything before it is kept as
        ' the fixed start of the path, and only the segments after it are created when missing.
        lParseChar = InStr(3, sTemp, "\")
    Else
        If Mid(sTemp, 2, 2) = ":\" Then
            CreateDir = True
            lParseChar = InStr(4, sTemp, "\")
        ElseIf Mid(sTemp, 1, 1) = "/" Then
            CreateDir = True
            lParseChar = InStr(sTemp, "\")
        End If
    End If
    If CreateDir Then
        sHost = Mid(sTemp, 1, lParseChar - 1)
        sTemp = Mid(sTemp, lParseChar + 1, Len(sTemp))
        ParseString(sTemp, "\", sDirArray)
        sHostDrive = sHost
        ' Each segment is joined onto the growing path and created only if absent, so parents
        ' always exist before their children.
        For lTemp = 1 To UBound(sDirArray)
            sHostDrive = JoinPath(sHostDrive, sDirArray(lTemp))
            If Not ValidPath(sHostDrive) Then MkDir(sHostDrive)
        Next lTemp
    End If
    Exit Function

CreateDirError:
    CreateDir = False
    Exit Function

End Function

''' <summary>
''' Removes every file and subfolder under sDir, then sDir itself. Returns True only when everything
''' was deleted; any runtime error returns False.
''' </summary>
Public Function DeleteDir(ByRef sDir As String) As Boolean

Dim lTemp As Integer
Dim colFiles As Collection
Dim sFile As String
Dim sFullFile As String

  On Error GoTo DeleteDirError

    DeleteDir = True
    ' All names are collected before anything is deleted because Dir keeps a single enumeration
    ' state, and the recursive call below starts a new Dir listing that would abandon this one.
    colFiles = New Collection
    sFile = Dir(JoinPath(sDir, "*.*"), _
        FileAttribute.ReadOnly Or _
        FileAttribute.Hidden Or _
        FileAttribute.System Or _
        FileAttribute.Directory)
    While Len(sFile) > 0
        If sFile <> "." And sFile <> ".." Then colFiles.Add(JoinPath(sDir, sFile))
        sFile = Dir
    End While
    For lTemp = 1 To colFiles.Count
        ' After the first failure the remaining entries are skipped and sDir is left in place.
        If DeleteDir Then
            sFile = colFiles(lTemp)
            If (GetAttr(sFile) And FileAttribute.Directory) = FileAttribute.Directory Then
                DeleteDir = DeleteDir(sFile)
            Else
                ' Clearing the attributes first lets Kill remove read-only, hidden and system
                ' files.
                SetAttr(sFile, FileAttribute.Normal)
                Kill(sFile)
            End If
        End If
    Next lTemp
    If DeleteDir Then RmDir(sDir)
    Exit Function

DeleteDirError:
    DeleteDir = False
    Exit Function

End Function

''' <summary>
''' Serves values from the cached copy of sINIFile, loading it first when another file or no file is
''' active. Lookup ignores case because section and key are lower-cased the same way OpenINIFile
''' built its keys; for example, [Main] Path=x is found as "main-path". sDefaultVal comes back when
''' the key is absent.
''' </summary>
Public Function FastReadINIValue(ByRef sSection As String, ByRef sKeyName As String, ByRef sDefaultVal As String, ByRef sINIFile As String) As String

' Returns value at sSection\sKeyName in sINIFile.  Returns sDefaultVal
' if the file cannot be opened, or if the requested value is not found.
' If the INI file is not open, OpenINIFile will be called.

Dim sIndex As String

    FastReadINIValue = sDefaultVal
    If OpenINIFile(sINIFile) Then
        sIndex = LCase(sSection) & "-" & LCase(sKeyName)
        If KeyInCollection(sIndex, mcolINIFileData) Then
            FastReadINIValue = mcolINIFileData(sIndex)
        End If
    End If
End Function

''' <summary>
''' Reads straight from disk through the profile API on every call, so it sees SetINIFileValue
''' writes at once, unlike FastReadINIValue. The 256-character buffer caps the value length, and the
''' API's returned count trims off the unused part.
''' </summary>
Public Function GetINIFileValue(ByRef sSection As String, ByRef sKeyName As String, ByRef sDefaultVal As String, ByRef sINIFile As String) As String

' Returns value at sSection\sKeyname in sINIFile.  Returns sDefaultVal if
' sKeyName is not found.

Dim lStringSize As Integer
Dim lString As Integer
Dim sString As String

  sString = Space(256)
  lStringSize = Len(sString)
  lString = GetPrivateProfileStringA(sSection, sKeyName, sDefaultVal, sString, lStringSize, sINIFile)
  sString = Left(sString, lString)
  GetINIFileValue = sString
End Function

''' <summary>
''' Scans from the end for the last "\" or "/" and returns what follows it, so "C:\dir\file.txt"
''' gives "file.txt"; a string with no separator returns "".
''' </summary>
Public Function GetName(ByRef sFile As String) As String

' Returns filename only, path component of sFile removed.

Dim lTemp As Integer

  GetName = ""
  For lTemp = Len(sFile) To 1 Step -1
    If Mid(sFile, lTemp, 1) = "\" Or Mid(sFile, lTemp, 1) = "/" Then
      GetName = Mid(sFile, lTemp + 1, Len(sFile))
      Exit Function
    End If
  Next lTemp

End Function

''' <summary>
''' Mirrors GetName: "C:\dir\file.txt" gives "C:\dir" with no trailing separator, and a string with
''' no separator returns "".
''' </summary>
Public Function GetPath(ByRef sFile As String) As String

' Returns path component of sFile with filename removed.

Dim lTemp As Integer

  GetPath = ""
  For lTemp = Len(sFile) To 1 Step -1
    If Mid(sFile, lTemp, 1) = "\" Or Mid(sFile, lTemp, 1) = "/" Then
      GetPath = Left(sFile, lTemp - 1)
      Exit Function
    End If
  Next lTemp

End Function

''' <summary>
''' Opens the key with query rights, asks once for the value's size, then reads the value into a
''' buffer of that size. Any failed step, or a runtime error, returns "".
''' </summary>
Public Function GetRegistryValue(ByRef lRoot As Integer, ByRef sKey As String, ByRef sName As String) As String

' Returns string value located in lRoot under sKey under sName.

Dim lTemp As Integer
Dim sTemp As String
Dim lDataSize As Integer
Dim lType As Integer
Dim hRegKey As Integer

  On Error GoTo GetRegistryValueError

  GetRegistryValue = ""
  lTemp = RegOpenKeyEx(lRoot, sKey, 0, KEY_QUERY_VALUE, hRegKey)
  If lTemp = 0 Then

    ' Passing 0 as the data pointer makes the API report the needed byte count in lDataSize
    ' without copying anything.
    lTemp = RegQueryValueExNULL(hRegKey, sName, 0, lType, 0, lDataSize)
    If lTemp = 0 Then
      sTemp = New String(Chr(0), lDataSize)
      lTemp = RegQueryValueExString(hRegKey, sName, 0, REG_SZ, sTemp, lDataSize)
      If lTemp = 0 Then
        ' The reported size includes the terminating null, so one character is dropped.
        GetRegistryValue = Left(sTemp, lDataSize - 1)
      Else
        GetRegistryValue = ""
      End If
    End If

    ' The key is closed only here, inside the branch where it was successfully opened.
    lTemp = RegCloseKey(hRegKey)

  End If

  Exit Function

GetRegistryValueError:
    GetRegistryValue = ""
    Exit Function

End Function

''' <summary>
''' Fills sFolders from index 1 with full paths of the entries Dir returns under sDir, skipping "."
''' and "..". When nothing is found, sFolders is left as it was passed.
''' </summary>
Public Sub GetFolders(ByRef sDir As String, ByRef sFolders() As String)

' Returns in sFolders array of folders that exist directly under sDir.

Dim lTemp As Integer
Dim sTemp As String

  lTemp = 0
  sTemp = Dir(JoinPath(sDir, "*.*"), FileAttribute.Directory)
  While Len(sTemp) > 0
    If sTemp <> "." And sTemp <> ".." Then
      lTemp = lTemp + 1
      ReDim Preserve sFolders(lTemp)
      sFolders(lTemp) = JoinPath(sDir, sTemp)
    End If
    sTemp = Dir
  End While

End Sub

''' <summary>
''' Uses a buffer of 255 characters; the API's returned length trims it, and a failed call returns
''' 0, giving "".
''' </summary>
Public Function GetShortName(ByVal sLongFileName As String) As String

' Converts the long filename to a short filename

Dim lLen As Integer
Dim lRet As Integer
Dim sShortFileName As String

    sShortFileName = Space$(255)
    lLen = Len(sShortFileName)

' Convert to short name
    lRet = GetShortPathNameA(sLongFileName, sShortFileName, lLen)

' Return the short name
    GetShortName = Left$(sShortFileName, lRet)
End Function

''' <summary>
''' GetTempPath returns the number of characters written, not counting the null, so Mid keeps just
''' the path; a failed call returns 0 and gives "".
''' </summary>
Public Function GetTempDir() As String

' Retrieves the system temporary directory for the current user

Dim lRetVal As Integer
Dim sTempPath As String

  On Error GoTo GetTempDirError

' Prepare the buffer
  sTempPath = New String(Chr(0), 256)

' Store the temp path in the buffer
  lRetVal = GetTempPath(256, sTempPath)

'  Trim away the unneeded characters
  sTempPath = Mid(sTempPath, 1, lRetVal)

'  Return the path
  GetTempDir = sTempPath

  Exit Function

GetTempDirError:
  GetTempDir = ""
  Exit Function

End Function

''' <summary>
''' Probes Temp1, Temp2 and so on inside the system temporary folder and creates the first name that
''' does not exist yet, returning its full path. If GetTempDir gives "", no free name is found in
''' 9999 tries, the folder cannot be created or an error occurs, "" is returned.
''' </summary>
Public Function GetUniqueTempDir() As String

Dim sTempDir As String
Dim sTestDir As String
Dim bDone As Boolean
Dim lTemp As Integer

  On Error GoTo GetUniqueTempDirError

  sTestDir = ""

  sTempDir = GetTempDir
  If Len(sTempDir) > 0 Then
    bDone = False
    lTemp = 0
    While Not bDone And lTemp < 9999
      lTemp = lTemp + 1
      sTestDir = JoinPath(sTempDir, "Temp" & VB6.Format(lTemp))
      ' A ValidPath failure means the name is free, which ends the search.
      bDone = Not ValidPath(sTestDir)
    End While
    If bDone Then
      bDone = CreateDir(sTestDir)
    End If
  End If
  If Not bDone Then sTestDir = ""

  GetUniqueTempDir = sTestDir

  Exit Function

GetUniqueTempDirError:
  GetUniqueTempDir = ""
  Exit Function

End Function

''' <summary>
''' Finds the first "&lt;sTag&gt;" and returns the text up to the next "&lt;/". For
''' "&lt;Name&gt;abc&lt;/Name&gt;" with sTag "Name", the tag starts at 1 and the text at 1 + 4 + 2 =
''' 7; the next "&lt;/" is at 10, so the 3 characters "abc" are returned. A tag written with
''' attributes is not matched.
''' </summary>
Public Function GetXMLTagValue(ByRef sLine As String, ByRef sTag As String) As String

' Returns text component of sTag in XML file.

Dim lTemp As Integer

  GetXMLTagValue = ""
  lTemp = InStr(sLine, "<" & sTag & ">")
  If lTemp > 0 Then
    lTemp = lTemp + Len(sTag) + 2
    GetXMLTagValue = Mid(sLine, lTemp, InStr(lTemp, sLine, "</") - lTemp)
  End If

End Function

''' <summary>
''' Finds sValueName followed by "=" and returns the text between the quote that must come right
''' after "=" and the next double quote. For version="1.2", the start skips the name plus the two
''' characters = and ", giving 1.2.
''' </summary>
Public Function GetXMLValue(ByRef sLine As String, ByRef sValueName As String) As String

' Returns value of sValueName in XML file.

Dim lTemp As Integer

  GetXMLValue = ""
  lTemp = InStr(sLine, sValueName & "=")
  If lTemp > 0 Then
    lTemp = lTemp + Len(sValueName) + 2
    GetXMLValue = Mid(sLine, lTemp, InStr(lTemp, sLine, Chr(34)) - lTemp)
  End If

End Function

''' <summary>
''' Any number of backslashes at the join collapse to one: "C:\a\\" and "\b" give "C:\a\b". An empty
''' sPath2 leaves a trailing backslash.
''' </summary>
Public Function JoinPath(ByRef sPath1 As String, ByRef sPath2 As String) As String

' Strips off trailing backslashes from sPath1 and leading backslashes from sPath2,
' joining them with one backshash.

Dim sPathTemp1 As String
Dim sPathTemp2 As String

  sPathTemp1 = sPath1
  While Right(sPathTemp1, 1) = "\"
    sPathTemp1 = Left(sPathTemp1, Len(sPathTemp1) - 1)
  End While
  sPathTemp2 = sPath2
  While Left(sPathTemp2, 1) = "\"
    sPathTemp2 = Mid(sPathTemp2, 2, Len(sPathTemp2))
  End While
  JoinPath = sPathTemp1 & "\" & sPathTemp2

End Function

''' <summary>
''' Strips both kinds of slash at the join, so "dir\" and "/x" give "dir/x"; slashes inside either
''' part are left as they are.
''' </summary>
Public Function JoinUnixPath(ByRef sPath1 As String, ByRef sPath2 As String) As String

' The Unix version joins with a forward slash.

Dim sPathTemp1 As String
Dim sPathTemp2 As String

  sPathTemp1 = sPath1
  While Right(sPathTemp1, 1) = "\" Or Right(sPathTemp1, 1) = "/"
    sPathTemp1 = Left(sPathTemp1, Len(sPathTemp1) - 1)
  End While
  sPathTemp2 = sPath2
  While Left(sPathTemp2, 1) = "\" Or Left(sPathTemp2, 1) = "/"
    sPathTemp2 = Mid(sPathTemp2, 2, Len(sPathTemp2))
  End While
  JoinUnixPath = sPathTemp1 & "/" & sPathTemp2

End Function

''' <summary>
''' Reading a missing key from a Collection raises an error, which the handler turns into False; a
''' Nothing collection also ends up there. FastReadINIValue relies on this, since the cache may be
''' Nothing.
''' </summary>
Public Function KeyInCollection(ByRef sKey As String, ByRef colCollection As Collection) As Boolean

  On Error GoTo KeyInCollectionError

Dim vTemp As Object

  vTemp = colCollection(sKey)
  KeyInCollection = True
  Exit Function

KeyInCollectionError:
  KeyInCollection = False
  Exit Function

End Function

''' <summary>
''' Searches from index 1, so element 0 is never compared.
''' </summary>
Public Function LongInArray(ByRef lSearch As Integer, ByRef lArray() As Integer) As Boolean

' Returns TRUE if lSearch appears in lArray, FALSE otherwise.

Dim lTemp As Integer

  LongInArray = False
  For lTemp = 1 To UBound(lArray)
    If lArray(lTemp) = lSearch Then
      LongInArray = True
      Exit Function
    End If
  Next lTemp

End Function

''' <summary>
''' Writes one line, "&lt;current date and time&gt; - sEntry", appending when the file exists and
''' creating it otherwise; an empty sLogFile writes nothing. The file is opened and closed on every
''' call.
''' </summary>
Public Sub LogEntry(ByRef sLogFile As String, ByRef sEntry As String)

' Adds line sEntry with a date-time stamp to sLogFile.

Dim lFileNum As Integer

  If Len(sLogFile) > 0 Then
    lFileNum = FreeFile
    If ValidFile(sLogFile) Then
      FileOpen(lFileNum, sLogFile, OpenMode.Append)
    Else
      FileOpen(lFileNum, sLogFile, OpenMode.Output)
    End If
    PrintLine(lFileNum, Now & " - " & sEntry)
    FileClose(lFileNum)
  End If

End Sub

''' <summary>
''' Fills an OPENFILENAME structure and shows the system open dialog. It returns the file buffer the
''' dialog filled, passed through Trim, or "" when GetOpenFileName returns 0, as on cancel.
''' sFileFilter is passed as given, so it must already use the Win32 layout of description and
''' pattern pairs separated by null characters.
''' </summary>
Public Function OpenFileDialog(ByRef lFormHwnd As Integer, _
                               ByRef lAppInstance As Integer, _
                               ByRef sInitDir As String, _
                               ByRef sFileFilter As String, _
                               ByRef sTitle As String) As String

' Opens a file open dialog with the specified settings.

Dim lTemp As Integer
Dim tOFN As OpenFileName

  tOFN.lStructSize = Len(tOFN)
  tOFN.lOwner = lFormHwnd
  tOFN.lInstance = lAppInstance
  tOFN.sFilter = sFileFilter
  tOFN.lFilterIndex = 1
  ' The dialog writes the selected path into this null-filled buffer, and lMaxFile tells it the
  ' usable length, which is one less than the buffer.
  tOFN.sFile = New String(Chr(0), 257)
  tOFN.lMaxFile = Len(tOFN.sFile) - 1
  tOFN.sFileTitle = tOFN.sFile
  tOFN.lMaxFileTitle = tOFN.lMaxFile
  tOFN.sInitialDir = sInitDir
  tOFN.sTitle = sTitle
  tOFN.lFlags = OFN_HIDEREADONLY Or OFN_FILEMUSTEXIST

  lTemp = GetOpenFileName(tOFN)
  If lTemp = 0 Then
    OpenFileDialog = ""
  Else
    OpenFileDialog = Trim(tOFN.sFile)
  End If

End Function

''' <summary>
''' Shows the shell folder browser. A positive result means a folder was picked, and the display
''' name the shell wrote into sDisplayName is returned; otherwise it returns "".
''' </summary>
Public Function OpenFolderDialog(ByRef lFormHwnd As Integer, ByRef sTitle As String) As String

Dim result As Integer
Dim tBI As BrowseInfo

  tBI.lOwner = lFormHwnd
  tBI.sDisplayName = New String(Chr(0), MAX_PATH)
  tBI.sTitle = sTitle
  tBI.lFlags = BIF_VALIDATE Or _
               BIF_USENEWUI Or _
               BIF_EDITBOX
  result = SHBrowseForFolder(tBI)
  If (result > 0) Then
    OpenFolderDialog = Trim(tBI.sDisplayName)
  Else
    OpenFolderDialog = ""
  End If

End Function

''' <summary>
''' Reads sINIFile line by line into mcolINIFileData, skipping the work when the same file, ignoring
''' case, is already active. A "[Name]" header sets the current section. Other lines are split at
''' their first "=", with key and value trimmed, and stored under the lower-cased "section-key".
''' Lines without "=" are ignored, and a key before any header gets an empty section, such as
''' "-key".
''' </summary>
Public Function OpenINIFile(ByRef sINIFile As String) As Boolean

' Opens and caches sINIFile.

Dim sSection As String
Dim sKeyName As String
Dim sLine As String
Dim sData As String
Dim sIndex As String
Dim lFileNum As Integer
Dim lParse As Integer

  sSection = ""
  OpenINIFile = True
  If LCase(sINIFile) <> LCase(msActiveINIFile) Then
    If ValidFile(sINIFile) Then
      ' A fresh collection replaces any previous file's data before loading.
      mcolINIFileData = New Collection
      lFileNum = FreeFile
      FileOpen(lFileNum, sINIFile, OpenMode.Input)
      While Not EOF(lFileNum)
        sLine = LineInput(lFileNum)
        sLine = Trim(sLine)
        If Mid(sLine, 1, 1) = "[" Then
          ' Drops the first and last characters, so a header must end with "]" right after the
          ' name.
          sSection = Mid(sLine, 2, Len(sLine) - 2)
        Else
          lParse = InStr(sLine, "=")
          If lParse > 0 Then
            sKeyName = Trim(Mid(sLine, 1, lParse - 1))
            sData = Trim(Mid(sLine, lParse + 1, Len(sLine)))
            sIndex = LCase(sSection) & "-" & LCase(sKeyName)
            mcolINIFileData.Add(sData, sIndex)
          End If
        End If
      End While
      FileClose(lFileNum)
      ' The name is recorded only after a complete read, so a later call for the same file uses
      ' the cache.
      msActiveINIFile = sINIFile
    End If
  End If

End Function

''' <summary>
''' Splits sString at each binary match of sDelimiter into sReturnArray(1..n), leaving element 0
''' unused. A string without the delimiter, including an empty one, yields one element holding the
''' whole string. Adjacent delimiters produce empty elements.
''' </summary>
Public Sub ParseString(ByRef sString As String, ByRef sDelimiter As String, ByRef sReturnArray() As String)

' Parses string sString at sDelimeter and returns each piece in sReturnArray.

Dim lTemp As Integer
Dim lFirstParse As Integer
Dim lParse As Integer
Dim lCount As Integer
Dim lPos As Integer

  lParse = InStr(sString, sDelimiter, CompareMethod.Binary)
  If lParse = 0 Then
    ReDim sReturnArray(1)
    sReturnArray(1) = sString
  Else
    ' The first pass only counts the pieces, so the array can be sized once before it is filled.
    lTemp = Len(sDelimiter)
    lFirstParse = lParse
    lCount = 1
    While lParse > 0
      lCount = lCount + 1
      lParse = InStr(lParse + lTemp, sString, sDelimiter, CompareMethod.Binary)
    End While
    ReDim sReturnArray(lCount)
    lParse = lFirstParse
    ' Starting lFirstParse at 1 minus the delimiter length makes the first piece begin at position
    ' 1. For "1.2.3" the pieces are Mid(1,1)="1" and Mid(3,1)="2", and after the last delimiter at
    ' 4, Mid(5)="3".
    lFirstParse = 1 - lTemp
    While lParse > 0
      lPos = lPos + 1
      sReturnArray(lPos) = Mid(sString, lFirstParse + lTemp, lParse - lFirstParse - lTemp)
      lFirstParse = lParse
      lParse = InStr(lParse + lTemp, sString, sDelimiter, CompareMethod.Binary)
      If lParse = 0 Then
        ' The text after the final delimiter is stored once no further match exists.
        sReturnArray(lPos + 1) = Mid(sString, lFirstParse + lTemp)
      End If
    End While
  End If

End Sub

''' <summary>
''' Replaces each case-sensitive match by rebuilding the string around it, so "a.b.c" with "." and
''' "\" gives "a\b\c".
''' </summary>
Public Function ReplaceString(ByRef sString As String, ByRef sSearchString As String, ByRef sReplaceString As String) As String

' Returns sString with all occurances of sSearchString replaced with sReplaceString.

Dim lTemp As Integer
Dim sReturnString As String

  sReturnString = sString
  lTemp = InStr(sReturnString, sSearchString, CompareMethod.Binary)
  While lTemp > 0
    sReturnString = Mid(sReturnString, 1, lTemp - 1) & sReplaceString & _
                    Mid(sReturnString, lTemp + Len(sSearchString))
    lTemp = InStr(lTemp + Len(sSearchString), sReturnString, sSearchString, CompareMethod.Binary)
  End While
  ReplaceString = sReturnString

End Function

''' <summary>
''' Splits at "\" and walks the segments from the end, counting each ".." and skipping that many
''' segments before it. For c:, temp, .., dir: "dir" is kept, ".." sets the count to 1, "temp" is
''' skipped and "c:" is kept, giving "c:\dir". A "." segment is kept as written.
''' </summary>
Public Function ResolveRelativePaths(ByRef sDir As String) As String

' Returns sDir with relative paths resolved.  For example,
' "c:\temp\..\dir" returns "c:\dir".

Dim lTemp As Integer
Dim sDirArray(-1) As String
Dim lRelative As Integer
Dim sTestPath As String

  ParseString(sDir, "\", sDirArray)
  lRelative = 0
  sTestPath = ""

  For lTemp = UBound(sDirArray) To 1 Step -1
    If sDirArray(lTemp) <> ".." Then
      If lRelative > 0 Then
        lRelative = lRelative - 1
      Else
        If Len(sTestPath) = 0 Then
          sTestPath = sDirArray(lTemp)
        Else
          sTestPath = sDirArray(lTemp) & "\" & sTestPath
        End If
      End If
    Else
      lRelative = lRelative + 1
    End If
  Next lTemp

  ResolveRelativePaths = sTestPath

End Function

''' <summary>
''' Writes through the profile API directly to disk and returns the API's success flag. The
''' FastReadINIValue cache is not updated, so call CloseINIFile to see the change there.
''' </summary>
Public Function SetINIFileValue(ByRef sSection As String, ByRef sKeyName As String, ByRef sValue As String, ByRef sINIFile As String) As Boolean

' Sets the value of sKeyName in sSection of sINIFile with sValue.

  SetINIFileValue = WritePrivateProfileStringA(sSection, sKeyName, sValue, sINIFile)
End Function

''' <summary>
''' Compares whole elements from index 1 with "=", so element 0 is never checked.
''' </summary>
Public Function StringInArray(ByRef sSearch As String, ByRef sArray() As String) As Boolean

' Returns TRUE if sSearch appears in sArray, FALSE otherwise.

Dim lTemp As Integer

  StringInArray = False
  For lTemp = 1 To UBound(sArray)
    If sArray(lTemp) = sSearch Then
      StringInArray = True
      Exit Function
    End If
  Next lTemp

End Function

''' <summary>
''' Returns the first index from 1 up whose element contains sSearch anywhere; 0 means no match and
''' cannot be a real result, since element 0 is not searched. For {_, "alpha", "beta"}, searching
''' for "et" returns 2.
''' </summary>
Public Function StringIndexInArray(ByRef sSearch As String, ByRef sArray() As String) As Integer

' Returns first index in sArray where sSearch has a partial match.

Dim lTemp As Integer
Dim bFound As Boolean

  bFound = False
  For lTemp = 1 To UBound(sArray)
    If InStr(sArray(lTemp), sSearch) > 0 Then
      bFound = True
      Exit For
    End If
  Next lTemp

  If Not bFound Then
    StringIndexInArray = 0
  Else
    StringIndexInArray = lTemp
  End If

End Function

''' <summary>
''' Cuts at the last ".", so "report.txt.bak" gives "report.txt"; a name with no dot returns "".
''' </summary>
Public Function StripFileExt(ByRef sFile As String) As String

' Returns sFile with extension removed.

Dim lTemp As Integer

  StripFileExt = ""
  For lTemp = Len(sFile) To 1 Step -1
    If Mid(sFile, lTemp, 1) = "." Then
      StripFileExt = Mid(sFile, 1, lTemp - 1)
      Exit Function
    End If
  Next lTemp

End Function

''' <summary>
''' GetAttr raises an error for a missing path, which the handler turns into False. GetAttr succeeds
''' for folders as well as files, so any existing entry gives True.
''' </summary>
Public Function ValidFile(ByRef sFile As String) As Boolean

' Returns TRUE if sFile exists, FALSE otherwise.

Dim lTemp As Integer

  On Error GoTo ValidFileError
  lTemp = GetAttr(sFile)
  ValidFile = True
  Exit Function

ValidFileError:
  ValidFile = False
  Exit Function

End Function

''' <summary>
''' Uses the same GetAttr test as ValidFile; CreateDir and GetUniqueTempDir call it to decide
''' whether a folder name is already taken.
''' </summary>
Public Function ValidPath(ByRef sDir As String) As Boolean

' Returns TRUE if sDir exists, FALSE otherwise.

Dim lTemp As Integer

  On Error GoTo ValidPathError
  lTemp = GetAttr(sDir)
  ValidPath = True
  Exit Function

ValidPathError:
  ValidPath = False
  Exit Function

End Function

''' <summary>
''' Output mode replaces any existing file. Elements 1 to UBound each become one line, and element 0
''' is skipped.
''' </summary>
Public Sub WriteArrayToFile(ByRef sArray() As String, ByRef sFileName As String)

Dim lFileNum As Integer
Dim lTemp As Integer

  lFileNum = FreeFile
  FileOpen(lFileNum, sFileName, OpenMode.Output)
  For lTemp = 1 To UBound(sArray)
    PrintLine(lFileNum, sArray(lTemp))
  Next lTemp
  FileClose(lFileNum)

End Sub

End Module

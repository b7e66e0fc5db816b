' Renews the installed package's licence, either silently from the command line or through the
' main form. Main picks a language file from the user's locale and creates a unique temporary
' folder. The silent path then pulls the data-file path from the arguments. ProcessSID unpacks
' that file's embedded files into the temporary folder and fills the site, expiry, warning and
' grace globals. GetGARRETRADir finds the installation root in the registry, and ApplySetinit copies in
' the new setinit, runs the package's executable and checks its log. gsLangFile and
' gsUniqueTempDir must be set before the later steps, and CleanUpTempDir removes the folder
' afterwards.
Imports SelbeFen.mod_Lib

Module mod_Main

    ''' <summary>
    ''' Gives the user's default locale identifier, which GetLocale maps to a two-letter language
    ''' code.
    ''' </summary>
    Private Declare Function GetUserDefaultLCID Lib "KERNEL32" () As Integer
    ''' <summary>
    ''' Runs a program with the given arguments and returns an integer; ApplySetinit counts any
    ''' nonzero result as a successful run.
    ''' </summary>
    Private Declare Function LaunchAppAndWait Lib "CLib.dll" (ByVal ApplicationName As String, ByVal Parameters As String) As Integer

    ''' <summary>
    ''' GetLangFile stores the Chinese Simplified, Hangul and Shift-JIS values in gsCharset as their
    ''' decimal text.
    ''' </summary>
    Const CHINESEBIG5_CHARSET As Short = 136
    Const CHINESESIMPLIFIED_CHARSET As Short = 134
    Const HANGUL_CHARSET As Short = 129
    Const SHIFTJIS_CHARSET As Short = 128
    ''' <summary>
    ''' Full path of the language INI that GetLangFile chose; every FastReadINIValue message lookup
    ''' in this module reads from it.
    ''' </summary>
    Public gsLangFile As String
	''' <summary>
	''' Set from GetLocale, then rewritten to "en" by GetLangFile when no INI exists for the locale,
	''' because that argument is passed ByRef.
	''' </summary>
	Public gsLangCode As String
	Public gsCharset As String
	''' <summary>
	''' 8 for most languages and 9 for Chinese, Japanese and Korean, as set in GetLangFile.
	''' </summary>
	Public glFontSize As Integer
    Public gsDefaultFont As String
	Public gbSuperMode As Boolean
	''' <summary>
	''' These licence fields are filled by ProcessSID from the lowercased stream lines, so they hold
	''' lowercase text, and the last matching line wins.
	''' </summary>
	Public gsSiteNum As String
	Public gsCoName As String
	Public gsBirthday As String
	Public gsExpireDate As String
	Public gsWarnDays As String
	Public gsGraceDays As String
	''' <summary>
	''' True when the command line contains the allowexpiredlicense switch in either dash or slash
	''' form.
	''' </summary>
	Public gbAllowBadSetinit As Boolean
    ''' <summary>
    ''' Empty when the folder could not be created, and Main then shows an error instead of running;
    ''' ProcessSID unpacks under it and CleanUpTempDir deletes it.
    ''' </summary>
    Public gsUniqueTempDir As String
    ''' <summary>
    ''' Cleared at the start of each ApplySetinit call and set only in its error handler, so it is
    ''' meaningful after a False return.
    ''' </summary>
    Public bReadOnlyError As Boolean 'Has there been a ReadOnlyException thrown?
    Public bNoCoreCatalogError As Boolean  'Can not find the core.garretra7bcat file

    ''' <summary>
    ''' Pairs a language code with a display name of the kind GetLangName returns.
    ''' </summary>
    Public Structure LangInfo
		Public sLangCode As String
		Public sLangName As String
	End Structure


	''' <summary>
	''' Any runtime error in here jumps to Fail, which only removes the temporary folder and shows
	''' no message.
	''' </summary>
	Sub Main()
		Dim sTmpDir As String

		On Error GoTo Fail

		gbSuperMode = False

		' Lowercasing makes every switch test below case-insensitive, and the data-file path that
		' RunSilent extracts is lowercased as well.
		sTmpDir = LCase(Command())

		If InStr(sTmpDir, "-allowexpiredlicense") > 0 _
		  Or InStr(sTmpDir, "/allowexpiredlicense") Then
			gbAllowBadSetinit = True
		End If

		gsLangCode = GetLocale()

		' May change gsLangCode to "en" when the locale's INI is missing.
		gsLangFile = GetLangFile(gsLangCode)

		gsUniqueTempDir = GetUniqueTempDir()

		If Len(gsUniqueTempDir) > 0 Then
			' if we're allowed to run in silent mode ... go do it. 
			If InStr(sTmpDir, "/s") > 0 Or InStr(sTmpDir, "-s") > 0 Then
				Call RunSilent(sTmpDir)
				' The temporary folder is removed here only after a silent run; the windowed
				' branch does not call CleanUpTempDir here.
				Call CleanUpTempDir()
			Else
				frm_Main.ShowDialog()
                ' Drops the form's default instance once the modal dialog has closed.
                frm_Main = Nothing
            End If
		Else
			Dim sMsg As String
			Dim sTitle As String


			' Both strings come from the language INI, with the English text used as the fallback.
			sMsg = FastReadINIValue("Strings", "ERROR_MSG_TEMP_DIR", "The temporary working directory could not be created.", gsLangFile)
			sTitle = FastReadINIValue("Strings", "MAIN_CAPTION", "Renew GARRETRA Software", gsLangFile)
			MsgBox(sMsg, MsgBoxStyle.Exclamation, sTitle)
		End If
        Exit Sub

Fail:

		' cleanup whatever's left over in the temp folder.
		Call CleanUpTempDir()

	End Sub

	
	''' <summary>
	''' Reads the licence data file line by line. "version=" and "revision=" lines fill the ByRef
	''' outputs, and a "[_filedata_]" section lists embedded files. Each file needs a $_filename, a
	''' $_path of "source|dest" and a $_stream that is either inline between begin and end markers
	''' or a "file" copy from beside the data file. Each finished entry is written under sRootPath.
	''' The method returns False on out-of-order markers, a destination outside the root or any
	''' runtime error.
	''' </summary>
	Public Function ProcessSID(ByRef sSIDFileName As String, ByRef sRootPath As String, ByRef sSIDVer As String, ByRef sSIDRev As String) As Boolean
		Dim bSIDOK As Boolean
		Dim bEOFFound As Boolean
		Dim bStreamFound As Boolean
		Dim bStreamOpen As Boolean
		Dim bEntryWritten As Boolean
		Dim bCopyStream As Boolean
		Dim iStreamCount As Integer
		Dim iFileHandle As Integer
		Dim iOffset As Integer
		Dim sFileName As String
		Dim sLine As String
		Dim sLCaseLine As String
		Dim sSIDPath As String
		Dim sSIDDate As String
		Dim sSIDTime As String
		Dim sSIDStream As String
		Dim sSourcePath As String
		Dim sSourceSubDir As String
		Dim sDestSubDir As String
		Dim sPath As String
		Dim sDestPath As String
		Dim aStream() As String

		On Error GoTo Fail

		sFileName = ""
		sSIDPath = ""
		sSourceSubDir = ""
		sDestSubDir = ""
		sSIDDate = ""
		sSIDTime = ""
		sSIDStream = ""
		' Starts with an empty array until a begin marker sizes it.
		ReDim aStream(-1)

		' Cleared so the caller gets empty values when the file has no version or revision lines.
		sSIDVer = ""
		sSIDRev = ""

		bSIDOK = True
		bEOFFound = False
		bStreamFound = False
		bEntryWritten = True

		' A missing file skips all parsing, and the method still returns True because bSIDOK
		' starts True.
		If ValidFile(sSIDFileName) Then
			iFileHandle = FreeFile()
			FileOpen(iFileHandle, sSIDFileName, OpenMode.Input)

			' Parsing stops at the first structural error, because every failing branch clears
			' bSIDOK.
			Do While bSIDOK And Not EOF(iFileHandle)
				sLine = LineInput(iFileHandle)
				sLCaseLine = LCase(sLine)
				' Keys must start the line (InStr = 1) and are matched case-insensitively. The
				' value is cut from the original line so its case is kept.
				If InStr(sLCaseLine, "version=") = 1 Then
					sSIDVer = Trim(GetSIDValue(sLine))
				ElseIf InStr(sLCaseLine, "revision=") = 1 Then
					sSIDRev = Trim(GetSIDValue(sLine))
				ElseIf InStr(sLCaseLine, "[_filedata_]") = 1 Then
					' A second "[_filedata_]" before "[_eof_]" counts as malformed.
					If bStreamFound Then
						bSIDOK = False
					End If
					bStreamFound = True
				ElseIf InStr(sLCaseLine, "[_eof_]") = 1 Then
					If bStreamOpen Then
						bSIDOK = False
					End If
					' Leaving the section stops the per-entry parsing below until another
					' "[_filedata_]" appears.
					bStreamFound = False
					bEOFFound = True
				End If

				If bSIDOK And bStreamFound Then
					' A new filename is accepted only when no stream is open and the previous
					' entry has been written, because bEntryWritten is True again only after a
					' write. It also resets all per-entry state.
					If InStr(sLCaseLine, "$_filename") = 1 Then
						If bStreamOpen Then
							bSIDOK = False
						ElseIf Not bEntryWritten Then
							bSIDOK = False
						Else
							sFileName = GetSIDValue(sLine)
							sSIDPath = ""
							sSIDDate = ""
							sSIDTime = ""
							sSIDStream = ""
							bStreamOpen = False
							bCopyStream = False
							bEntryWritten = False
						End If
					ElseIf InStr(sLCaseLine, "$_path") = 1 Then
						sSIDPath = GetSIDValue(sLine)
						' Splits the "source|dest" value into the two subfolder outputs.
						Call GetSIDPaths(sSIDPath, sSourceSubDir, sDestSubDir)
                    ElseIf InStr(sLCaseLine, "$_date") = 1 Then
                        sSIDDate = GetSIDValue(sLine)
                    ElseIf InStr(sLCaseLine, "$_time") = 1 Then
                        sSIDTime = GetSIDValue(sLine)
                    ElseIf InStr(sLCaseLine, "$_stream") = 1 Then
                        ' The whole line is kept; it only has to be non-empty for the write
                        ' condition below.
                        sSIDStream = sLine
						If InStr(sLCaseLine, "begin") > 0 Then
							If bStreamOpen Then
								bSIDOK = False
							Else
								bStreamOpen = True
								iStreamCount = 0
								' Content lines go from index 1 upward; element 0 is left unset.
								ReDim aStream(0)
								' bStreamOpen stays True while inside an inline stream and flips
								' to False at the end marker, which also ends this inner loop.
								Do While bSIDOK And bStreamOpen And Not EOF(iFileHandle)
									sLine = LineInput(iFileHandle)
									sLCaseLine = LCase(sLine)
									' The end marker itself is not stored as content.
									If InStr(sLCaseLine, "$_stream") = 1 And InStr(sLCaseLine, "end") > 0 Then
										bStreamOpen = False
									Else
										iStreamCount = iStreamCount + 1
										ReDim Preserve aStream(iStreamCount)
										aStream(iStreamCount) = sLine
									End If

									'What is the siteinfo
									If InStr(sLCaseLine, "siteinfo name=") > 0 Then
										' GetSIDValue keeps everything after the first equals
										' sign, quotes included, in lowercase.
										gsCoName = GetSIDValue(sLCaseLine)
									End If
									'what is the site number
									If InStr(sLCaseLine, "site=") > 0 Then
										' Takes the text after "site=" up to the first space, so
										' "site=123 warn=30" gives "123". With no space, for
										' example "site=123", the text has no "=" left, and
										' GetSIDValue returns it whole as "123".
										iOffset = InStr(sLCaseLine, "site=")
										gsSiteNum = Mid(sLCaseLine, iOffset + Len("site="), Len(sLCaseLine))
										iOffset = InStr(gsSiteNum, " ")
										If iOffset > 1 Then
											gsSiteNum = Mid(gsSiteNum, 1, iOffset - 1)
										Else
											gsSiteNum = GetSIDValue(gsSiteNum)
										End If
									End If
									'what is the expiration date
									If InStr(sLCaseLine, "expire=") > 0 Then
										iOffset = InStr(sLCaseLine, "expire=")
										gsExpireDate = Mid(sLCaseLine, iOffset + Len("expire="), Len(sLCaseLine))
										' When "'d" follows the value, nine characters from
										' position 2 are taken. So "'01jan2030'd grace=15" gives
										' "01jan2030". Otherwise the rest of the line after any
										' "=" is used.
										iOffset = InStr(gsExpireDate, "'d")
										If iOffset > 1 Then
											gsExpireDate = Trim(Mid(gsExpireDate, 2, 9))
										Else
											gsExpireDate = Trim(GetSIDValue(gsExpireDate))
										End If
									End If
									'How many days is the warning time
									If InStr(sLCaseLine, "warn=") > 0 Then
										' Uses the same up-to-first-space rule as the site number;
										' "warn=45 grace=15" gives "45".
										iOffset = InStr(sLCaseLine, "warn=")
										gsWarnDays = Mid(sLCaseLine, iOffset + Len("warn="), Len(sLCaseLine))
										iOffset = InStr(gsWarnDays, " ")
										If iOffset > 1 Then
											gsWarnDays = Mid(gsWarnDays, 1, iOffset - 1)
										Else
											gsWarnDays = GetSIDValue(gsWarnDays)
										End If
									End If
									'How many days after expiration
									If InStr(sLCaseLine, "grace=") > 0 Then
										' Also uses the up-to-first-space rule; "grace=15 x" gives
										' "15", and "grace=15" at line end gives "15" through
										' GetSIDValue.
										iOffset = InStr(sLCaseLine, "grace=")
										gsGraceDays = Mid(sLCaseLine, iOffset + Len("grace="), Len(sLCaseLine))
										iOffset = InStr(gsGraceDays, " ")
										If iOffset > 1 Then
											gsGraceDays = Mid(gsGraceDays, 1, iOffset - 1)
										Else
											gsGraceDays = GetSIDValue(gsGraceDays)
										End If
									End If
								Loop
							End If
						Else
							' A $_stream line without begin must contain "file" after its first
							' character. That selects copy mode, where the file is copied from
							' beside the data file instead of taken from inline lines. Anything
							' else is malformed.
							If InStr(sLCaseLine, "file") > 1 Then
								If bStreamOpen Then
									bSIDOK = False
								Else
									bCopyStream = True
									bStreamOpen = False
								End If
							Else
								bSIDOK = False
							End If
						End If
                    End If

					' An entry is written once its filename, path and stream are known and no
					' inline stream is still open. bEntryWritten being False means the filename has
					' been seen but not yet written.
					If bSIDOK And Not bEntryWritten And Not bStreamOpen _
					  And Len(sFileName) > 0 And Len(sSIDPath) > 0 _
					  And Len(sSIDStream) > 0 Then
						' In copy mode, the source subfolder is resolved against the folder that
						' holds the data file.
						sPath = GetPath(sSIDFileName)
						sSourcePath = JoinPath(sPath, sSourceSubDir)
						sDestPath = JoinPath(sRootPath, sDestSubDir)
						' Rejects a destination folder or file that resolves outside the root,
						' such as a path of "..\..\x". Exit Do still reaches the FileClose below.
						If Not PathWithinRoot(sRootPath, sDestPath) _
						  Or Not PathWithinRoot(sRootPath, JoinPath(sDestPath, sFileName)) Then
							bSIDOK = False
							Exit Do
						End If
						If Not ValidPath(sDestPath) Then
							CreateDir(sDestPath)
						End If
						If bCopyStream Then
							FileCopy(JoinPath(sSourcePath, sFileName), JoinPath(sDestPath, sFileName))
						Else
							Call WriteArrayToFile(aStream, JoinPath(sDestPath, sFileName))
							' Clears the buffered lines so the next inline stream starts empty.
							ReDim aStream(0)
						End If
						' Marks the entry as written, which stops the write condition from firing
						' again and lets the next $_filename through.
						bEntryWritten = True
					End If
                End If

			Loop
			FileClose(iFileHandle)
		End If


		ProcessSID = bSIDOK
        Exit Function

Fail:

		' A runtime error, such as a missing file to copy, gets here; the data file is closed so
		' that it can be read again.
		FileClose(iFileHandle)
		ProcessSID = False
    End Function

	''' <summary>
	''' Resolves both paths to full form and tests whether the target starts with the root. An empty
	''' root resolves against the current directory, and the root itself counts as within.
	''' </summary>
	Private Function PathWithinRoot(ByVal sRoot As String, ByVal sTarget As String) As Boolean
		Dim sSep As String = System.IO.Path.DirectorySeparatorChar.ToString()
		Dim sBase As String = System.IO.Path.GetFullPath(If(Len(sRoot) > 0, sRoot, "."))
		Dim sFull As String = System.IO.Path.GetFullPath(sTarget)

		' The trailing separator makes the prefix test match whole folder names, so "C:\root2\a"
		' is not inside "C:\root" but "C:\root\a" is.
		sBase = sBase.TrimEnd(System.IO.Path.DirectorySeparatorChar) & sSep
		sFull = sFull.TrimEnd(System.IO.Path.DirectorySeparatorChar) & sSep
		Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
	End Function

	''' <summary>
	''' Returns everything after the first "=", so "key=abc" gives "abc". With no "=", InStr gives 0
	''' and Mid starts at 1, so the whole text comes back.
	''' </summary>
	Private Function GetSIDValue(ByRef sLine As String) As String
		GetSIDValue = Mid(sLine, InStr(sLine, "=") + 1, Len(sLine))
	End Function

	''' <summary>
	''' Splits at the first bar, so "a|b\c" gives "a" and "b\c". Without a bar, both source and
	''' destination get the whole value.
	''' </summary>
	Private Sub GetSIDPaths(ByRef sPaths As String, ByRef sSrc As String, ByRef sDest As String)
		Dim iPos As Integer


		iPos = InStr(sPaths, "|")
		If iPos > 0 Then
			sSrc = Mid(sPaths, 1, iPos - 1)
			sDest = Mid(sPaths, iPos + 1, Len(sPaths))
		Else
			sSrc = sPaths
			sDest = sPaths
		End If
	End Sub

    ''' <summary>
    ''' Checks that the root, its log and its setinit are not read-only and that the core catalog
    ''' exists. It then copies the setinit in and writes a one-line include program to the temporary
    ''' folder. It runs the package's executable with setinit options and waits for it. Success
    ''' needs a nonzero return and the success note in the log, and only then is the data file
    ''' copied alongside.
    ''' </summary>
    Public Function ApplySetinit(ByRef sSIDFile As String, ByRef sSetinitFile As String, ByRef sCoreRoot As String, ByRef sGARRETRAConfigDir As String, ByRef sLogFile As String) As Boolean

        Dim bRet As Boolean
        Dim iRetVal As Integer
        Dim eAttrs As FileAttribute
        Dim sChkName As String
        Dim sConfigFile As String
        Dim sMsg As String
        Dim sTitle As String
        Dim sCommandLine As String
        Dim sCommand As String
        Dim sTempFile As String
        Dim sSetInitDir As String
        Dim sSetInitTarget As String
        Dim sShortConfig As String

        On Error GoTo Fail

        sConfigFile = ""
        bRet = True

        sTempFile = JoinPath(gsUniqueTempDir, "siauto.garretra")
        ' The log path is assigned before any check, so the caller gets it even when this returns
        ' False.
        sLogFile = JoinPath(sGARRETRAConfigDir, "setinit.log")
        ' This path goes unquoted on the command line, unlike the quoted log and sasuser paths.
        sShortConfig = GetShortName(JoinPath(sGARRETRAConfigDir, GARRETRA_CONFIG_FILE))

        bReadOnlyError = False

        'Target Directory is Read-Only
        sChkName = sCoreRoot
        ' Each check leaves the tested path in sChkName before throwing, and the read-only message
        ' in the handler shows that value.
        If ValidPath(sChkName) Then
            eAttrs = GetAttr(sChkName)
            If (eAttrs And FileAttribute.ReadOnly) = FileAttribute.ReadOnly Then
                Throw New System.Data.ReadOnlyException()
            End If
        End If


        'Target setinit.log is Read-Only
        sChkName = JoinPath(sCoreRoot, "setinit.log")
        If ValidFile(sChkName) Then
            eAttrs = GetAttr(sChkName)
            If (eAttrs And FileAttribute.ReadOnly) = FileAttribute.ReadOnly Then
                Throw New System.Data.ReadOnlyException()
            End If
        End If


        ' The catalog is required, so a missing file throws CoreCatalogNotFoundException, and the
        ' handler reports the whole root instead of the file.
        bNoCoreCatalogError = False
        sChkName = JoinPath(sCoreRoot, "core\sashelp\core.garretra7bcat")
        If ValidFile(sChkName) Then
            eAttrs = GetAttr(sChkName)
            If (eAttrs And FileAttribute.ReadOnly) = FileAttribute.ReadOnly Then
                Throw New System.Data.ReadOnlyException()
            End If
        Else
            Throw New CoreCatalogNotFoundException()
        End If


        'Target setinit is Read-Only 
        sChkName = JoinPath(sCoreRoot, "core\sasinst\setinit.sss")
        If ValidFile(sChkName) Then
            eAttrs = GetAttr(sChkName)
            If (eAttrs And FileAttribute.ReadOnly) = FileAttribute.ReadOnly Then
                Throw New System.Data.ReadOnlyException()
            End If
        End If

        'Copy the setinit into the target installation, creating its folder if needed
        sSetInitDir = JoinPath(sCoreRoot, "core\sasinst")
        sSetInitTarget = JoinPath(sSetInitDir, "setinit.sss")
        ' The folder is created if needed and the setinit copied before the launch, because the
        ' include line written below points at this copy under the root.
        If Not ValidPath(sSetInitDir) Then
            CreateDir(sSetInitDir)
        End If
        FileCopy(sSetinitFile, sSetInitTarget)

        iRetVal = FreeFile()
        FileOpen(iRetVal, sTempFile, OpenMode.Output)
        ' The whole program is this single include of the copied setinit.
        PrintLine(iRetVal, "%include '!SASROOT\core\sasinst\setinit.sss';")
        FileClose(iRetVal)

        sTempFile = GetShortName(sTempFile)

        sCommand = GetShortName(JoinPath(sCoreRoot, APP_EXE))
        sCommandLine = "-sysin " & sTempFile & " -setinit -log " & Chr(34) & sLogFile & Chr(34)
        sCommandLine = sCommandLine & " -icon -nologo -config " & sShortConfig & " -noautoexec " & "-msg !SASROOT\core\sasmsg"
        sCommandLine = sCommandLine & " -sasuser " & Chr(34) & sGARRETRAConfigDir & "\..\..\InstallMisc" & Chr(34)

        If (Len(sCommand) + Len(sCommandLine) + 2) > MAX_PATH Then
            sConfigFile = JoinPath(gsUniqueTempDir, "xconfig.cfg")
            If ValidFile(sConfigFile) Then
                ' Deletes a stale config file from an earlier run before writing a new one.
                Kill(sConfigFile)
            End If

            iRetVal = FreeFile()
            FileOpen(iRetVal, sConfigFile, OpenMode.Output)
            PrintLine(iRetVal, "-sysin " & sTempFile)
            PrintLine(iRetVal, "-setinit")
            PrintLine(iRetVal, "-log " & Chr(34) & sLogFile & Chr(34))
            PrintLine(iRetVal, "-icon")
            PrintLine(iRetVal, "-nologo")
            PrintLine(iRetVal, "-config " & sShortConfig)
            PrintLine(iRetVal, "-noautoexec")
            PrintLine(iRetVal, "-msg !SASROOT\core\sasmsg")
            PrintLine(iRetVal, "-sasuser " & Chr(34) & sGARRETRAConfigDir & "\..\..\InstallMisc" & Chr(34))
            FileClose(iRetVal)

            sCommandLine = "-config " & sConfigFile
        End If

        ' The old log is removed so SetinitLogValid can only find a note written by this run.
        If ValidFile(sLogFile) Then
            Kill(sLogFile)
        End If

        ' The working directory is set to the installation root before the launch.
        ChDir(sCoreRoot)
        iRetVal = LaunchAppAndWait(sCommand, sCommandLine)
        bRet = Not (iRetVal = 0)
        ' The include program and any config file are deleted after the run, whatever its result.
        Kill(sTempFile)
        If ValidFile(sConfigFile) Then
            Kill(sConfigFile)
        End If

        If bRet Then
            ' Even a nonzero return fails without the success note, and the data file is copied
            ' only after both checks pass.
            bRet = SetinitLogValid(sLogFile)
            If bRet Then
                CopySIDFile(sSIDFile, sCoreRoot)
            End If
        End If

        ApplySetinit = bRet
        Exit Function

Fail:

        ' Every error returns False. Only read-only and missing-catalog errors set their flag,
        ' show a message and remove the log; other errors return without a message.
        ApplySetinit = False

        If TypeOf Err.GetException Is System.Data.ReadOnlyException Then
            bReadOnlyError = True
            sMsg = FastReadINIValue("Strings", "MSG_ERROR_READONLY_TARGET", "The following item is Read-Only. Verify the path is correct and you have write access.", gsLangFile)
            sMsg = sMsg & vbLf & vbLf & sChkName

            sTitle = "Error"

            MsgBox(sMsg, MsgBoxStyle.Exclamation, sTitle)
            If ValidFile(sLogFile) Then
                Kill(sLogFile)
            End If

        ElseIf TypeOf Err.GetException Is CoreCatalogNotFoundException Then
            bNoCoreCatalogError = True
            sMsg = FastReadINIValue("Strings", "MSG_CORE_CATALOG_NOT_FOUND", "The path shown below appears to be a Client GARRETRA installation.  If you are updating GARRETRA Installation Data for a GARRETRA Client, you must enter the location of the GARRETRA Client Server. For more information, refer to the License Assistance documentation at 'http://support.garretra.com'.", gsLangFile)
            sMsg = sMsg & vbLf & vbLf & sCoreRoot
            sTitle = "Error"

            MsgBox(sMsg, MsgBoxStyle.Exclamation, sTitle)
            If ValidFile(sLogFile) Then
                Kill(sLogFile)
            End If

        End If

    End Function

    ''' <summary>
    ''' Scans the log for the exact, case-sensitive success note and stops at the first match. A
    ''' missing log or a log without the note gives False.
    ''' </summary>
    Public Function SetinitLogValid(ByRef sLogFile As String) As Boolean
        Dim bRet As Boolean
        Dim iHandle As Integer
        Dim sLine As String

        bRet = False

        If ValidFile(sLogFile) Then
            iHandle = FreeFile()
            FileOpen(iHandle, sLogFile, OpenMode.Input)

            Do While Not EOF(iHandle)
                sLine = LineInput(iHandle)
                If InStr(sLine, LOG_CHECK_STRING) > 0 Then
                    bRet = True
                    Exit Do
                End If
            Loop
            FileClose(iHandle)
        End If

        SetinitLogValid = bRet
    End Function

    Public Function GetLangFile(ByRef sLangID As String) As String
        Dim sLocalFile As String
        Dim sFullFile As String
        Dim sTitle As String
        Dim sMsg As String


        ' The language file is named from the code and looked for in the executable's folder, so
        ' "fr" gives SelbeFen-fr.ini there.
        sLocalFile = "SelbeFen-" & sLangID & ".ini"

        sFullFile = JoinPath(My.Application.Info.DirectoryPath, sLocalFile)

        If Not ValidFile(sFullFile) Then
            ' default to US English.
            sLangID = "en"
            sLocalFile = "SelbeFen-" & sLangID & ".ini"

            sFullFile = JoinPath(My.Application.Info.DirectoryPath, sLocalFile)

        End If

        If ValidFile(sFullFile) Then
            ' Font size and charset are set only when some language file exists; zh, ja and ko get
            ' size 9 and their charset, and the others get 8 and "0".
            glFontSize = 8
            Select Case sLangID
                Case "zh"
                    glFontSize = 9
                    gsCharset = CHINESESIMPLIFIED_CHARSET

                Case "ja"
                    glFontSize = 9
                    gsCharset = SHIFTJIS_CHARSET

                Case "ko"
                    glFontSize = 9
                    gsCharset = HANGUL_CHARSET

                Case Else
                    gsCharset = 0

            End Select
        Else
            ' When even the English file is missing, a message appears and the missing path is
            ' still returned.
            sMsg = FastReadINIValue("Strings", "ERROR_MSG_NO_LANGUAGE", "No language resources available.", gsLangFile)
            sTitle = FastReadINIValue("Strings", "ERROR_TITLE_NO_LANGUAGE", "Missing Language Resources", gsLangFile)
            MsgBox(sMsg, MsgBoxStyle.Exclamation, sTitle)
        End If
        GetLangFile = sFullFile
    End Function

    ''' <summary>
    ''' Returns the display name for a language code, read from the INI under LANG_NAME_ plus the
    ''' uppercased code, with the English name as fallback. For example, "fr" reads LANG_NAME_FR
    ''' with default "French". An unknown code returns "" without any lookup.
    ''' </summary>
    Public Function GetLangName(ByRef sLangCode As String) As String
        Dim sRet As String
        Dim sDefaultName As String
        Dim sKey As String

        sKey = "LANG_NAME_" & UCase(sLangCode)
        Select Case sLangCode
            Case "ar"
                sDefaultName = "Arabic"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "zh"
                sDefaultName = "Chinese (Simplified)"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "zt"
                sDefaultName = "Chinese (Traditional)"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "cs"
                sDefaultName = "Czech"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "da"
                sDefaultName = "Danish"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "07"
                sDefaultName = "DBCS pieces of translation"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "nl"
                sDefaultName = "Dutch"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "en"
                sDefaultName = "English"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "ep"
                sDefaultName = "English (Uppercase)"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "fi"
                sDefaultName = "Finnish"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "fr"
                sDefaultName = "French"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "fc"
                sDefaultName = "French/Canadian"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "fs"
                sDefaultName = "French (Swiss)"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "de"
                sDefaultName = "German"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "ds"
                sDefaultName = "German (Swiss)"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "el"
                sDefaultName = "Greek"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "iw"
                sDefaultName = "Hebrew"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "hu"
                sDefaultName = "Hungarian"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "it"
                sDefaultName = "Italian"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "ja"
                sDefaultName = "Japanese"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "09"
                sDefaultName = "Primary or secondary Japanese encoding"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "08"
                sDefaultName = "Primary or secondary Japanese encoding"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "ko"
                sDefaultName = "Korean"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "no"
                sDefaultName = "Norwegian"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "pl"
                sDefaultName = "Polish"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "pt"
                sDefaultName = "Portuguese"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "ru"
                sDefaultName = "Russian"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "sk"
                sDefaultName = "Slovak(ian)"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "sl"
                sDefaultName = "Slovenian"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "es"
                sDefaultName = "Spanish (Castillian)"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "em"
                sDefaultName = "Spanish (Latin American)"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "sv"
                sDefaultName = "Swedish"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "th"
                sDefaultName = "Thai"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)
            Case "tr"
                sDefaultName = "Turkish"
                sRet = FastReadINIValue("Strings", sKey, sDefaultName, gsLangFile)

            Case Else
                sRet = ""
        End Select

        GetLangName = sRet
    End Function


    ''' <summary>
    ''' Handles the silent run end to end. It takes the data-file path from a quoted "datafile:"
    ''' argument, unpacks that file into the temporary folder and applies the unpacked setinit to
    ''' the installation found in the registry.
    ''' </summary>
    Private Sub RunSilent(ByRef sCmdLine As String)
        Dim iPos As Integer
        Dim iNextPos As Integer
        Dim bRet As Boolean
        Dim sDataDir As String
        Dim sCoreRoot As String
        Dim sFile As String
        Dim sSetinitDir As String
        Dim sLogFile As String
        Dim sSetinitFile As String
        Dim sSIDFile As String
        Dim sSIDVer As String
        Dim sSIDRev As String


        sSIDVer = ""
        sSIDRev = ""
        sLogFile = ""
        sFile = ""
        sSIDFile = ""

        iPos = InStr(sCmdLine, """datafile:")
        If iPos > 0 Then
            ' now find the closing quote.
            iNextPos = InStr(Mid(sCmdLine, iPos + Len("""datafile:"), Len(sCmdLine)), Chr(34))
            If iNextPos > 0 Then
                sSIDFile = Mid(sCmdLine, iPos + Len("""datafile:"), iNextPos - 1)
            End If

        End If

        If ValidFile(sSIDFile) Then
            ' process the SID now.
            bRet = ProcessSID(sSIDFile, gsUniqueTempDir, sSIDVer, sSIDRev)
            If bRet Then
                sSetinitDir = JoinPath(gsUniqueTempDir, "garretra\core\sasinst")
                ' The setinit path is fixed from the first .sss match; the loop below only runs
                ' Dir to exhaustion and never changes it.
                sFile = Dir(JoinPath(sSetinitDir, "*.sss"))
                sSetinitFile = JoinPath(sSetinitDir, sFile)
                Do While Len(sFile) > 0
                    sFile = Dir()
                Loop

                ' we have the setinit file.  lets process it.
                sCoreRoot = GetGARRETRADir(sSIDVer, sSIDRev)
                ' The registry root serves as both the core root and the config folder, so the log
                ' and config file are taken from that root.
                sDataDir = sCoreRoot
                bRet = ApplySetinit(sSIDFile, sSetinitFile, sCoreRoot, sDataDir, sLogFile)
            End If
        End If

    End Sub

    Private Function GetLocale() As String
        Dim iLCID As Integer
        Dim sRet As String

        On Error Resume Next
        ' If the call fails, iLCID keeps 0, which matches no case and gives "en".
        iLCID = GetUserDefaultLCID()
        On Error GoTo 0

        ' Only the listed identifiers map to a language; any other locale falls back to "en".
        Select Case iLCID
            Case 2052, 4100 'Simplified Chinese
                sRet = "zh"
            Case 1029  'Czech
                sRet = "cs"
            Case 1030  'Danish
                sRet = "da"
            Case 1043, 2067  'Dutch
                sRet = "nl"
            Case 1033, 2057, 3081, 4105, 5129, 6153, 7177, 8201, 9225, 10249, 11273, 12297, 13321 'English
                sRet = "en"
            Case 1036, 2060, 4108, 5132, 6156  'French
                sRet = "fr"
            Case 1031, 2055, 3079, 4103, 5127  'German
                sRet = "de"
            Case 1038  'Hungarian
                sRet = "hu"
            Case 1040, 2064  'Italian
                sRet = "it"
            Case 1041  'Japanese
                sRet = "ja"
            Case 1042, 2066  'Korean
                sRet = "ko"
            Case 1045  'Polish
                sRet = "pl"
            Case 1049  'Russian
                sRet = "ru"
            Case 1034, 2058, 3082, 4106, 5130, 6154, 7178, 8202, 9226, 10250, 11274, 12298, 13322, 14346, 15370, 16394, 17418, 18442, 19466, 20490 'Spanish
                sRet = "es"
            Case 1053, 2077  'Swedish
                sRet = "sv"
            Case Else
                sRet = "en"
        End Select
        GetLocale = sRet
    End Function


    Public Sub CleanUpTempDir()
        ' any leftover files should get cleaned up.
        If ValidPath(gsUniqueTempDir) Then
            DeleteDir(gsUniqueTempDir)
        End If
    End Sub


	Public Function BuildCurrentVersion() As String
        BuildCurrentVersion = My.Application.Info.Version.Major & ".0." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

	''' <summary>
	''' Reads DefaultRoot first under the revision-specific keys and then under the version-specific
	''' ones, trying two vendor key paths each time. The first non-empty value wins, and the result
	''' is empty if none is found.
	''' </summary>
	Public Function GetGARRETRADir(ByRef sSIDVer As String, ByRef sSIDRev As String) As String
		Dim sRet As String
		Dim iKey As Integer
		Dim sPath As String
		Dim sValName As String

		sRet = ""

		If Len(sSIDRev) > 0 Then
			' try to grab the most restrictive first (rev specific.)

			iKey = HKEY_LOCAL_MACHINE
			sPath = "SOFTWARE\GARRETRA Institute Inc.\The GARRETRA System\" & sSIDRev
			sValName = "DefaultRoot"

			sRet = GetRegistryValue(iKey, sPath, sValName)

			If Len(sRet) = 0 Then
				' just try the default.  There's no way to know 
				' without trying.
				iKey = HKEY_LOCAL_MACHINE
				sPath = "SOFTWARE\GARRETRA Institute Inc.\GARRETRA 64 System\" & sSIDRev
				sValName = "DefaultRoot"

				sRet = GetRegistryValue(iKey, sPath, sValName)
			End If
		End If

		If Len(sSIDVer) > 0 And Len(sRet) = 0 Then
			' try to grab the most restrictive first (ver specific.)

			iKey = HKEY_LOCAL_MACHINE
			sPath = "SOFTWARE\GARRETRA Institute Inc.\The GARRETRA System\" & sSIDVer
			sValName = "DefaultRoot"

			sRet = GetRegistryValue(iKey, sPath, sValName)

			If Len(sRet) = 0 Then
				' just try the default.  There's no way to know 
				' without trying.
				iKey = HKEY_LOCAL_MACHINE
				sPath = "SOFTWARE\GARRETRA Institute Inc.\GARRETRA 64 System\" & sSIDVer
				sValName = "DefaultRoot"

				sRet = GetRegistryValue(iKey, sPath, sValName)
			End If
		End If

		GetGARRETRADir = sRet
	End Function

	''' <summary>
	''' Copies the data file into the installation's setinit folder as sid.txt, removing any old
	''' copy first. Errors from both steps are ignored, so this never changes ApplySetinit's result.
	''' </summary>
	Public Sub CopySIDFile(ByRef sSIDFile As String, ByRef sCoreRoot As String)
		Dim sSidTarget As String

		sSidTarget = JoinPath(sCoreRoot, "core\sasinst\" & SID_FILE_NAME)
		If ValidFile(sSidTarget) Then
			On Error Resume Next
			Kill(sSidTarget)
			On Error GoTo 0
		End If

		On Error Resume Next
		FileCopy(sSIDFile, sSidTarget)
		On Error GoTo 0
	End Sub

    ''' <summary>
    ''' Raised when the core catalog of the target installation cannot be found.
    ''' </summary>
    Public Class CoreCatalogNotFoundException
        Inherits System.Exception
    End Class

End Module

Imports System.IO
Imports System.Resources
Imports System.Text


Module Common

 	Public strCult As String
	''' <summary>
	''' This must be assigned before SelectLibrary is called, because SelectLibrary reads the dialog
	''' text from it.
	''' </summary>
	Public res As ResourceManager
    Public SubDirs() As String          'Array containing the directories

#Region "Functions"


    ''' <summary>
    ''' <para>Offers the user a dialog to select a path. The selected path will be returned.</para>
    ''' </summary>
    ''' <param name="FolderBrowser">An FolderBrowserDialog to select a path. The pararmter can be empty.</param>
    ''' <param name="StartPath">Path which will be pre-selected</param>
    ''' <remarks>If the dialog will be closed with the OK-button, the result would be the path. If the dialog would be closed in other way, the result would be an empty string</remarks>
    ''' <returns>Returns the selected path or an empty string, if the path can't be accessed or the dialog will be closed without selecting a path.</returns>
    ''' <example>Dim strLib As String = SelectLibrary(fbLibSel, directory_search.Default.LibraryPath) will show you a folderbrowser and will return the selected path
    ''' into the string variable strLib. If an empty string will be delivered to the function, the result will be an empty string too.</example>
    ''' <history>03-06-2010    added parameter StartPath and directory_search FBRoot as preselected path</history>
    Public Function SelectLibrary(ByVal FolderBrowser As Windows.Forms.FolderBrowserDialog, ByVal StartPath As String) As String
        Dim strLib As String

        Try
            ' A missing FolderBrowser or an unset res fails inside this block and returns "", the
            ' same result as Cancel.
            With FolderBrowser
                'Customize the FolderBrowserDialog
                .Description = res.GetString("folderbrowser")
                .ShowNewFolderButton = False
                ' The dialog's starting folder is StartPath.
                .SelectedPath = StartPath
            End With

        Catch ex As Exception
            Return ""
        End Try

        If FolderBrowser.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strLib = FolderBrowser.SelectedPath
            Return strLib
        Else : Return ""
        End If

    End Function

    ''' <summary>
    ''' Searches in the path entered by the parameter with the search string also entered. Producks the array SubDirs with all directories they are found.
    ''' </summary>
    ''' <param name="Path">The path of which the directorie's array shall be created.</param>
    ''' <param name="SearchString">The string with searches the directories. (e.g. IDX*.* )</param>
    Public Sub GetAllIndexes(ByVal Path As String, ByVal SearchString As String)
        ' If this fails, SubDirs keeps its previous contents, or Nothing, and later calls that use
        ' it work on stale data.
        Try
            'Save all directories, regardless of their attributes, into the array SubDirs
            SubDirs = Directory.GetDirectories(Path, SearchString)
            ' Name order, as the callers expect; Mono lists the folders in disk order.
            Array.Sort(SubDirs)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GetAllIndexes_Error")

        End Try

    End Sub

    ''' <summary>
    ''' Check a integer value for "unsigned short" capabilities. The value must be higher then 0 and under 65536. When value is higher the result is a OverflowException
    ''' </summary>
    ''' <param name="value">The value which is the given integer</param>
    ''' <remarks>An OverflowException is also thrown, if the value not fits to a ushort capable number!</remarks>
    ''' <returns>Returns the integer as a "unsigned short" compiled value.</returns>
    Public Function IntegerToUint16(ByVal value As Integer) As UInt16
        ' Negative values pass this check. UInt16.Parse then throws an OverflowException for them,
        ' so the whole valid range is 0 to 65535.
        If value < 65536.0 Then
            Return UInt16.Parse(value.ToString)
        Else : Throw New OverflowException("Function_LongToUnit16_Err" & vbNewLine & "OverflowException")
        End If

    End Function

    ''' <summary>
    ''' Check a long value for "unsigned integer" capabilities. The value must be higher then 0 and under 4294967296. When value is higher the result is a OverflowException
    ''' </summary>
    ''' <param name="value">The value which is the given long value</param>
    ''' <remarks>An OverflowException is also thrown, if the value not fits to a uint capable number!</remarks>
    ''' <returns>Returns the long value as a "unsigned interger" compiled value.</returns>
    Public Function LongToUint32(ByVal value As Long) As UInt32
        ' Negative values pass this check too. UInt32.Parse rejects them with an
        ' OverflowException, so the valid range is 0 to 4294967295.
        If value < 4294967296.0 Then
            Return UInt32.Parse(value.ToString)
        Else : Throw New OverflowException("Function_LongToUnit32_Err" & vbNewLine & "OverflowException")
        End If

    End Function


    ''' <summary>
    ''' The entries keep the old folder names. The list functions below prepend the same "_!" prefix
    ''' that Directory.Move gives the renamed folders.
    ''' </summary>
    Private aIdxErr() As String             'Error-Array for the fragment indices
    Private aIdxEmp() As String             'Array for empty Indices

    ''' <summary>
    ''' Search for fragment and index zero indexes and move them to another directory
    ''' </summary>
    ''' <param name="Path">The path of the directory containing the index folders which shalle be scanned</param>
    ''' <remarks>The DirInfo for the Path parameter requered, else the SubDirs will be empty.</remarks>
    ''' <history>03-16-2010 Fixed issue with empty indexes. IDXI yould be skipped.</history>
    Public Sub SearchEmptyOrFragmentIndex(ByVal Path As String)
        Dim iIdx, iVal, iCnt, iCntErr, iCntEmp As Integer

        Try
            ' The lists hold this scan's findings only.
            Erase aIdxErr, aIdxEmp
            ' SubDirs must first be filled by GetAllIndexes for this same Path. It is a snapshot
            ' array, so renaming folders inside the loop does not disturb the enumeration. Any
            ' exception ends the whole scan, leaving later folders unchecked.
            For Each SDir As String In SubDirs
                Dim AllFiles() As String = Directory.GetFiles(SDir)       'Get all files inside the index directories

                For iIdx = 0 To AllFiles.Length - 1
                    Select Case UCase(IO.Path.GetFileName(AllFiles(iIdx)))
                        Case "INDEX", "SNAP", "MACDEPS"                    'Is the index entry (librarys made with MVC 5.07 have SNAP and MACDEPS entries)
                            iVal += 1
                        Case "CLRBITMAP.BMP", "MONOBITMAP.BMP", "BITMAP"   'A bitmap was found
                            iCnt += 1
                    End Select
                Next

                ' The folder's own name, also when Path is a drive root such as "D:\".
                Dim sIdx As String = IO.Path.GetFileName(SDir) 'Get index name

                'Is index folder empty?
                If iVal = 0 And iCnt = 0 Then
                    ' IDX00000 is never listed or renamed, even when it is empty.
                    If UCase(sIdx) <> "IDX00000" Then
                        'Add index name to error list
                        ReDim Preserve aIdxEmp(iCntEmp)
                        aIdxEmp(iCntEmp) = sIdx

                        iCntEmp += 1

                        'Rename the empty index folder
                        Directory.Move(SDir, Path & "\_!" & IO.Path.GetFileName(SDir))
                    End If
                    'If index fragments are not complete (no INDEX/SNAP/MACDEPS entry or no bitmap);
                    'older libraries have only the INDEX entry
                ElseIf iVal = 0 Or iCnt = 0 Then
                    If UCase(sIdx) <> "IDX00000" Then
                        'Add index name to error list
                        ReDim Preserve aIdxErr(iCntErr)
                        aIdxErr(iCntErr) = sIdx

                        iCntErr += 1

                        'Rename the fragmented index folders
                        Directory.Move(SDir, Path & "\_!" & IO.Path.GetFileName(SDir))
                    End If
                End If

                ' The counters carry over between folders, so they must be reset here before the
                ' next folder is counted.
                iVal = 0
                iCnt = 0
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sub_SearchEmptyOrFragmentIndex")

        End Try

    End Sub

    ''' <summary>
    ''' Returns a string with all index names which index folders not comply with.
    ''' </summary>
    ''' <returns>Returns a string with all index names which index folders not comply with.</returns>
    ''' <remarks>In all cases in which the array content is 0 or Nothing, an empty string is the result of the function.</remarks>
    Public Function AddFragmentIndexToString() As String
        Dim iCnt As Integer
        Dim sRet As String = ""

        Try
            ' aIdxErr stays Nothing until the first fragment is found. The NullReferenceException
            ' catch turns that case into an empty result.
            For iCnt = 0 To aIdxErr.Length - 1
                sRet = sRet & "_!" & aIdxErr(iCnt) & vbNewLine
            Next

        Catch ex As NullReferenceException
            Return sRet

        End Try

        Return sRet

    End Function

    ''' <summary>
    ''' Returns a string with all empty index names
    ''' </summary>
    ''' <returns>Returns a string with all empty index names</returns>
    ''' <remarks>In all cases in which the array content is 0 or Nothing, an empty string is the result of the function.</remarks>
    Public Function AddEmptyIndexToString() As String
        Dim iCnt As Integer
        Dim sRet As String = ""

        Try
            ' aIdxEmp stays Nothing until the first empty index is found. The catch below then
            ' returns an empty string.
            For iCnt = 0 To aIdxEmp.Length - 1
                sRet = sRet & "_!" & aIdxEmp(iCnt) & vbNewLine
            Next

        Catch ex As NullReferenceException
            Return sRet

        End Try

        Return sRet

    End Function

    ''' <summary>
    ''' Converts the two last characters of the current year into the first two numbers of the library date
    ''' </summary>
    ''' <param name="DateNowYear">The string contaning the current year</param>
    ''' <returns>A string of the two numbers which represent the current year in the library rep century</returns>
    Public Function ConvertDateYearToHex(ByVal DateNowYear As String) As String
        ' For example, "2010" gives "10", then 10 + 160 = 170, which is "AA". Years ending in 96
        ' to 99 give three hex digits, such as 96 + 160 = 256, which is "100". The input needs at
        ' least three characters.
        Dim lYear As Long
        Dim sHex As String = ""

        'Get the last two numbers of the actual year
        lYear = CType(DateNowYear.Substring(2), Long)

        'Add the decimal number 160 for converting it into a hex value
        lYear = lYear + 160

        'Convert the first two numbers into the hexadecimal system
        sHex = DecimalToHex(lYear)

        Return sHex

    End Function

    ''' <summary>
    ''' Convert a hex number into a decimal number
    ''' </summary>
    ''' <param name="sHex">The string contains the hex string</param>
    ''' <returns>Long of the converted hex number</returns>
    Public Function HexToDecimal(ByVal sHex As String) As Long
        ' The "&H" prefix makes the VB string conversion read the text as hexadecimal, so "FF"
        ' gives 255. Text that is not hex throws an InvalidCastException.
        Return CLng("&H" & sHex)

    End Function

    ''' <summary>
    ''' Convert of a decimal number into a hex number
    ''' </summary>
    ''' <param name="lDecimal">The string contains the decimal number</param>
    ''' <returns>String of the converted decimal number</returns>
    Public Function DecimalToHex(ByVal lDecimal As Long) As String
        Return Hex(lDecimal)

    End Function

    ''' <summary>
    ''' Remove all null-values from the string
    ''' </summary>
    ''' <param name="sString">The string contains null-values</param>
    ''' <returns>The string without null-values</returns>
    Public Function RemoveNullTermination(ByVal sString As String) As String
        ' This keeps only the text before the first null, so "AB" & vbNullChar & "CD" gives "AB". A
        ' string without a null is returned unchanged.
        Return sString.Split(New Char() {vbNullChar})(0)

    End Function

    ''' <summary>
    ''' Create a string without the last char, if this one represent a null-value
    ''' </summary>
    ''' <param name="sString">The string contains the null-value</param>
    ''' <returns>String without a null-value at the end of the output string or the original string if no null-value was found</returns>
    Public Function RemoveNullTermination1(ByVal sString As String) As String

        ' An empty string throws here, because the start index becomes -1. Only a single trailing
        ' null is removed.
        If sString.Substring(sString.Length - 1, 1) = vbNullChar Then
            Return sString.Substring(0, sString.Length - 1)
        Else : Return sString
        End If

    End Function


    ''' <summary>
    ''' Checks if a library is present in the defined path
    ''' </summary>
    ''' <param name="Path">String to path</param>
    ''' <returns>true, if a library will be detected, else flase</returns>
    Public Function CheckLibrary(ByVal Path As String)

        ' A library needs both log files. CheckLibrary_alt accepts any one of four files.
        If File.Exists(Path & "\libinfo.log") = True And File.Exists(Path & "\libraryd.log") = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 2) Checks if a library is present in the defined path
    ''' </summary>
    ''' <param name="Path">String to path</param>
    ''' <returns>true, if a library will be detected, else flase</returns>
    Public Function CheckLibrary_alt(ByVal Path As String)

        If File.Exists(Path & "\libinfo.sys") = True Or File.Exists(Path & "\libinfo.log") = True Then
            Return True
        ElseIf File.Exists(Path & "\library.dat") = True Or File.Exists(Path & "\libraryd.log") = True Then
            Return True
        Else : Return False
        End If

    End Function


    ''' <summary>
    ''' Read the contents of a RepLib log file into the variable
    ''' </summary>
    ''' <param name="Path">The pathe of the file to read</param>
    ''' <returns>The contents of the log file</returns>
    ''' <remarks>If the variable is empty the file was not read.</remarks>
    Public Function ReadLogFile(ByVal Path As String) As String
        Dim strText As String = ""


        Try
            ' Code page 1252 is used for both reading and writing, so characters outside
            ' Windows-1252 do not round-trip.
            Dim enc As Encoding = Encoding.GetEncoding(1252)
            Dim sr As StreamReader = New StreamReader(Path, enc)

            'Read the contents of the log file
            Do While sr.Peek() <> -1
                ' ReadToEnd consumes the whole stream, so the loop body runs at most once. An
                ' empty file also returns "", the same result as a failed read.
                strText = sr.ReadToEnd()
            Loop

            sr.Close()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Function_ReadLogFile")
        End Try

        Return strText

    End Function

    ''' <summary>
    ''' Writes the Text string to the log file 
    ''' </summary>
    ''' <param name="Path">The pathe of the file to read</param>
    ''' <param name="Text">String will be written to the text file</param>
    Public Sub WriteLogFile(ByVal Path As String, ByVal Text As String)
        'Write the InfoString into the log file
        Dim enc As Encoding = Encoding.GetEncoding(1252)
        ' The True argument appends to the file and creates it if it is missing. Unlike
        ' ReadLogFile, errors here go to the caller.
        Dim sw As StreamWriter = New StreamWriter(Path, True, enc)

        sw.WriteLine(Text)

        sw.Close()

    End Sub

#End Region

End Module

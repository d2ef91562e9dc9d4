' Holds the entries of a binary library info file and converts them to and from the text log in
' LibinfoLog. ReadLibinfoSys fills the header fields and LibinfoSysList, or AddValuesToLibinfoSys
' builds them from the log list. SearchNotExistIndexes then builds LibinfoSysListNeu with one
' entry per numbered folder in SubDirs and sets iEntries to its length. WriteLibinfoSys saves the
' header and iEntries entries from LibinfoSysListNeu, and AddValuesToLibinfoLogList copies that
' same list back into the log. LibraryDatToLibinfoLogList fills the log from
' LibraryDat.LibraryDatListNeu instead.
Imports System.Text
Imports System.IO

Module LibinfoSys

    Public LibinfoSysList(0) As LibinfoSysType
    Public LibinfoSysListNeu(0) As LibinfoSysType
    Structure LibinfoSysType
        Dim iIdxNr As UInteger 'UInt16
        Dim cVersion() As Char
        ''' <summary>
        ''' Day, month and year are single bytes in the file. The log holds them as text through
        ''' HexToDecimal and DecimalToHex.
        ''' </summary>
        Dim bDay As Byte
        Dim bMonth As Byte
        Dim bYear As Byte
        Dim cIdxName() As Char
    End Structure
    Public LibinfoLogList1(0) As LibinfoSysType

    Public iRes1 As Integer 'UInt16
    Public cVers() As Char
    Public lTime As Long
    Public cRes2() As Char
    ''' <summary>
    ''' Entry count shared by reading, SearchNotExistIndexes and writing. It is stored in the file
    ''' as 16 bits.
    ''' </summary>
    Public iEntries As UInt32


    Public Sub ReadLibinfoSys(ByVal Path As String)
        Dim fs As FileStream = Nothing
        Try
            Dim c_iso8859_1 As Encoding = Encoding.GetEncoding(1252)
            fs = New FileStream(Path, FileMode.Open)
            Dim br As BinaryReader = New BinaryReader(fs, c_iso8859_1)
            ' With a single-byte code page each char is one byte. That gives a header of 2 + 9 + 4
            ' + 9 + 2 = 26 bytes, then 2 + 9 + 3 + 9 = 23 bytes per entry.
            iRes1 = br.ReadInt16
            cVers = br.ReadChars(9)
            lTime = br.ReadInt32
            cRes2 = br.ReadChars(9)
            iEntries = br.ReadUInt16
            Dim iCount As Integer
            ' With a count of 0 the loop does not run and the list keeps its old content.
            ' Otherwise it ends with exactly iEntries elements.
            For iCount = 0 To iEntries - 1
                ReDim Preserve LibinfoSysList(iCount)
                LibinfoSysList(iCount).iIdxNr = br.ReadUInt16
                LibinfoSysList(iCount).cVersion = br.ReadChars(9)
                LibinfoSysList(iCount).bDay = br.ReadByte()
                LibinfoSysList(iCount).bMonth = br.ReadByte()
                LibinfoSysList(iCount).bYear = br.ReadByte()
                LibinfoSysList(iCount).cIdxName = br.ReadChars(9)
            Next iCount
            br.Close()
            fs.Close()
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_ReadLibinfoSys")
        Finally
            If fs IsNot Nothing Then fs.Close()
        End Try
    End Sub

    Public Sub WriteLibinfoSys(ByVal Path As String)
        Dim fs As FileStream = Nothing
        Try
            Dim iCount As Integer
            Dim c_iso8859_1 As Encoding = Encoding.GetEncoding(1252)
            fs = New FileStream(Path, FileMode.Create)
            Dim bw As BinaryWriter = New BinaryWriter(fs, c_iso8859_1)
            bw.Write(Common.IntegerToUint16(iRes1))
            ' Char arrays are written at their own length, so cVers, cRes2 and each entry's char
            ' fields need nine characters to match what ReadLibinfoSys expects.
            bw.Write(cVers)
            bw.Write(Common.LongToUint32(lTime))
            bw.Write(cRes2)
            bw.Write(Common.IntegerToUint16(iEntries))
            ' Writes from LibinfoSysListNeu, not from the list read in. SearchNotExistIndexes must
            ' run first and leave at least iEntries entries.
            For iCount = 0 To iEntries - 1
                bw.Write(Common.IntegerToUint16(LibinfoSysListNeu(iCount).iIdxNr))
                bw.Write(LibinfoSysListNeu(iCount).cVersion)
                bw.Write(LibinfoSysListNeu(iCount).bDay)
                bw.Write(LibinfoSysListNeu(iCount).bMonth)
                bw.Write(LibinfoSysListNeu(iCount).bYear)
                bw.Write(LibinfoSysListNeu(iCount).cIdxName)
            Next iCount
            bw.Close()
            fs.Close()
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_WriteLibinfoSys")
        Finally
            If fs IsNot Nothing Then fs.Close()
        End Try
    End Sub
    Public Sub SearchNotExistIndexes(ByVal Path As String)
        Dim iPos As UInteger
        Dim iCount As UInteger
        Dim iIDNr As UInteger
        Dim lPos1 As Long
        Dim d As String
        Try
            For Each f As String In SubDirs
                d = IO.Path.GetFileName(f)
                ' A folder whose name after the prefix is not a number is no index.
                If Not IsNumeric(d.Substring(3)) Then Continue For
                iIDNr = d.Substring(3)
                ' Folder 0 is never listed. A known number copies its read entry, and an unknown
                ' one gets a placeholder version, date bytes 1, 1, 160 and a placeholder name.
                ' Entries follow SubDirs order, and a number found twice is listed twice.
                If iIDNr > 0 Then
                    lPos1 = SearchIndexNr(iIDNr)
                    If lPos1 >= 0 Then
                        ReDim Preserve LibinfoSysListNeu(iPos)
                        LibinfoSysListNeu(iPos).iIdxNr = LibinfoSysList(lPos1).iIdxNr
                        LibinfoSysListNeu(iPos).cVersion = LibinfoSysList(lPos1).cVersion
                        LibinfoSysListNeu(iPos).bDay = LibinfoSysList(lPos1).bDay
                        LibinfoSysListNeu(iPos).bMonth = LibinfoSysList(lPos1).bMonth
                        LibinfoSysListNeu(iPos).bYear = LibinfoSysList(lPos1).bYear
                        LibinfoSysListNeu(iPos).cIdxName = LibinfoSysList(lPos1).cIdxName
                        iPos += 1
                    ElseIf lPos1 = -1 Then
                        ReDim Preserve LibinfoSysListNeu(iPos)
                        LibinfoSysListNeu(iPos).iIdxNr = iIDNr
                        d = "00.00.00"
                        LibinfoSysListNeu(iPos).cVersion = d.PadRight(9, vbNullChar)
                        LibinfoSysListNeu(iPos).bDay = 1
                        LibinfoSysListNeu(iPos).bMonth = 1
                        LibinfoSysListNeu(iPos).bYear = 160
                        d = "unknown"
                        LibinfoSysListNeu(iPos).cIdxName = d.PadRight(9, vbNullChar)
                        iPos += 1
                    End If
                    iCount += 1
                End If
            Next f
            ' With no matching folder the array keeps its previous length, at least one element,
            ' and that length becomes the count.
            iEntries = LibinfoSysListNeu.Length
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_SearchNotExistIndexes")
        End Try
    End Sub

    Private Function SearchIndexNr(ByVal IndexNr As UInteger) As Long
        Dim iIndexNr As UInteger
        Dim x As UInteger
        ' Linear search for the first entry with the number. After a full loop without a match,
        ' iIndexNr holds the last entry's number, which differs, so -1 is returned.
        For x = 0 To LibinfoSysList.Length - 1
            iIndexNr = LibinfoSysList(x).iIdxNr
            If iIndexNr = IndexNr Then
                Exit For
            End If
        Next x
        If iIndexNr = IndexNr Then
            Return x
        Else
            Return -1
        End If
    End Function
    Public Sub AddValuesToLibinfoSys()
        Dim i As UInteger
        Try
            ' The header fields get fixed values: nine NULs for both char fields and 1 for the
            ' other two.
            iRes1 = 1
            Dim d As String = ""
            cVers = d.PadRight(9, vbNullChar)
            lTime = 1
            cRes2 = d.PadRight(9, vbNullChar)
            iEntries = LibinfoLog.LibinfoLogList.Length
            ' Each log entry's string number is converted to UInteger. A non-numeric value raises
            ' the exception shown below and stops the copy.
            ReDim LibinfoSysList(iEntries - 1)
            For i = 0 To LibinfoLog.LibinfoLogList.Length - 1
                LibinfoSysList(i).iIdxNr = LibinfoLog.LibinfoLogList(i).iIdxNr
                d = LibinfoLog.LibinfoLogList(i).cVersion
                ' PadRight only lengthens, so "ABC" becomes ABC plus six NULs, while text over
                ' nine characters stays longer.
                LibinfoSysList(i).cVersion = d.PadRight(9, vbNullChar)
                LibinfoSysList(i).bDay = HexToDecimal(LibinfoLog.LibinfoLogList(i).bDay)
                LibinfoSysList(i).bMonth = HexToDecimal(LibinfoLog.LibinfoLogList(i).bMonth)
                LibinfoSysList(i).bYear = HexToDecimal(LibinfoLog.LibinfoLogList(i).bYear)
                d = LibinfoLog.LibinfoLogList(i).cIdxName
                LibinfoSysList(i).cIdxName = d.PadRight(9, vbNullChar)
            Next i
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_AddValuesToLibinfoSys")
        End Try
    End Sub
    Public Sub AddValuesToLibinfoLogList()
        Dim iCount As UInteger
        Try
            ' Resets the log to one element, then grows it by one entry per item of
            ' LibinfoSysListNeu, so old log entries beyond that count are dropped.
            ReDim LibinfoLog.LibinfoLogList(0)
            For iCount = 0 To LibinfoSysListNeu.Length - 1
                ReDim Preserve LibinfoLog.LibinfoLogList(iCount)
                LibinfoLog.LibinfoLogList(iCount).iIdxNr = LibinfoSysListNeu(iCount).iIdxNr
                LibinfoLog.LibinfoLogList(iCount).cVersion = _
                   RemoveNullTermination(LibinfoSysListNeu(iCount).cVersion).Trim
                LibinfoLog.LibinfoLogList(iCount).bDay = DecimalToHex(LibinfoSysListNeu(iCount).bDay)
                LibinfoLog.LibinfoLogList(iCount).bMonth = DecimalToHex(LibinfoSysListNeu(iCount).bMonth)
                LibinfoLog.LibinfoLogList(iCount).bYear = DecimalToHex(LibinfoSysListNeu(iCount).bYear)
                LibinfoLog.LibinfoLogList(iCount).cIdxName = _
                   RemoveNullTermination(LibinfoSysListNeu(iCount).cIdxName).Trim
            Next iCount
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_AddValuesToLibinfoLogList")
        End Try
    End Sub
    Public Sub LibraryDatToLibinfoLogList()
        Dim iCount As UInteger
        Try
            ReDim LibinfoLog.LibinfoLogList(0)
            For iCount = 0 To LibraryDat.LibraryDatListNeu.Length - 1
                ReDim Preserve LibinfoLog.LibinfoLogList(iCount)
                LibinfoLog.LibinfoLogList(iCount).iIdxNr = LibraryDat.LibraryDatListNeu(iCount).ulIdxNo
                Dim d As String
                d = RemoveNullTermination(LibraryDat.LibraryDatListNeu(iCount).sSysId2).Trim
                LibinfoLog.LibinfoLogList(iCount).cVersion = d.PadRight(8, vbNullChar)
                LibinfoLog.LibinfoLogList(iCount).bDay = LibraryDat.LibraryDatListNeu(iCount).cDay
                LibinfoLog.LibinfoLogList(iCount).bMonth = LibraryDat.LibraryDatListNeu(iCount).cMon
                d = LibraryDat.LibraryDatListNeu(iCount).cYear
                ' Years of 2000 and later go through ConvertDateYearToHex. Earlier years keep
                ' their last two digits, so "1998" becomes "98". A non-numeric year throws and
                ' ends the loop with a message.
                If CLng(d) >= 2000 Then
                    LibinfoLog.LibinfoLogList(iCount).bYear = ConvertDateYearToHex(d)
                Else
                    LibinfoLog.LibinfoLogList(iCount).bYear = d.Substring(2)
                End If
                d = RemoveNullTermination(LibraryDat.LibraryDatListNeu(iCount).sIdxName).Trim
                ' Names are cut or padded to exactly eight characters, unlike the version, which
                ' is only padded.
                If d.Length <= 8 Then
                    LibinfoLog.LibinfoLogList(iCount).cIdxName = d.PadRight(8, vbNullChar)
                Else
                    LibinfoLog.LibinfoLogList(iCount).cIdxName = d.Substring(0, 8)
                End If

            Next iCount
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_LibraryDatToLibinfoLogList")
        End Try
    End Sub
End Module

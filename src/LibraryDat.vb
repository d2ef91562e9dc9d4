''' <summary>
''' Holds the header and index entries of the binary Library.Dat file in module-level variables and
''' converts them to and from the tab-separated text log kept in LibrarydLog. ReadLibraryDat fills
''' LibraryDatList from a file, or AddValuesToLibraryDat builds it from LibrarydLogList.
''' SearchNotExistIndexInLibraryDat then matches each numbered folder in SubDirs against that list
''' to build LibraryDatListNeu. WriteLibraryDat saves that new list, and AddValuesToLibraryLogList
''' copies it back into the text log's entries. The public routines catch exceptions and show them
''' in a message box rather than passing them on.
''' </summary>
Module LibraryDat
    'Variables for Library.Dat
    Public shVersion As Int16
    Public sSysId1() As Char
    Public lTimeSt As Int64
    Public sCreator() As Char
    Public sSpare1() As Char
    Public ulNumIdx As UInt64

    ''' <summary>
    ''' One index entry. On disk it takes 4 bytes for the number, 9 characters, one byte each for
    ''' minute, hour, day and month, 2 bytes for the year and three 64-character fields, 211 bytes
    ''' per entry.
    ''' </summary>
    Public Structure LibraryDatType
        Dim ulIdxNo As UInt64
        Dim sSysId2() As Char
        Dim cMin As Byte
        Dim cHour As Byte
        Dim cDay As Byte
        Dim cMon As Byte
        Dim cYear As UInt16
        Dim sIdxName() As Char
        Dim sProCode() As Char
        Dim sSpare2() As Char
    End Structure

    ''' <summary>
    ''' LibraryDatList holds the entries as read or built from the log, and LibraryDatListNeu holds
    ''' the reconciled list that WriteLibraryDat saves. Both start with one empty element.
    ''' </summary>
    Public LibraryDatList(0) As LibraryDatType
    Public LibraryDatListNeu(0) As LibraryDatType

    Sub ReadLibraryDat(ByVal Path As String)
        Dim fs As System.IO.FileStream = Nothing
        Try
            ' Code page 1252 has one byte per character, so ReadChars(n) consumes exactly n bytes
            ' and the fixed field widths line up.
            Dim encLat1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
            ' Create a new file stream for reading.
            fs = New System.IO.FileStream(Path, _
                System.IO.FileMode.Open)
            ' Create an instance of a BinaryReader.
            Dim br As New System.IO.BinaryReader(fs, encLat1)

            shVersion = br.ReadInt16
            sSysId1 = br.ReadChars(9)
            lTimeSt = br.ReadInt32
            sCreator = br.ReadChars(9)
            sSpare1 = br.ReadChars(64)
            ulNumIdx = br.ReadUInt32
            ' Entries follow the header back to back with nothing marking field boundaries, so the
            ' reads below must keep this exact order and these widths; the list grows one slot per
            ' entry.
            For i As Integer = 0 To ulNumIdx - 1
                ReDim Preserve LibraryDatList(i)
                LibraryDatList(i).ulIdxNo = br.ReadUInt32
                LibraryDatList(i).sSysId2 = br.ReadChars(9)
                LibraryDatList(i).cMin = br.ReadByte
                LibraryDatList(i).cHour = br.ReadByte
                LibraryDatList(i).cDay = br.ReadByte
                LibraryDatList(i).cMon = br.ReadByte
                LibraryDatList(i).cYear = br.ReadUInt16
                LibraryDatList(i).sIdxName = br.ReadChars(64)
                LibraryDatList(i).sProCode = br.ReadChars(64)
                LibraryDatList(i).sSpare2 = br.ReadChars(64)
            Next
            br.Close()
            fs.Close()
        Catch ex As Exception
            ' Any read error, such as a missing or truncated file, lands here and leaves the list
            ' filled only up to the failing entry.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sub_ReadLibraryDat")
        Finally
            ' Closing again here covers the exception path; a second Close after the one above
            ' does no harm.
            If fs IsNot Nothing Then fs.Close()
        End Try
    End Sub

    Sub WriteLibraryDat(ByVal Path As String)
        Dim fs As System.IO.FileStream = Nothing
        Try
            ' FileMode.Create below replaces any existing file, and using the reader's code page
            ' keeps each character to one byte.
            Dim encLat1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
            ' Create a new file.
            fs = New System.IO.FileStream(Path, _
                System.IO.FileMode.Create)
            ' Create an instance of a BinaryWriter.
            Dim bw As New System.IO.BinaryWriter(fs, encLat1)

            ' Write the header and the index entries to the file.
            bw.Write(IntegerToUint16(shVersion))
            bw.Write(sSysId1)
            bw.Write(LongToUint32(lTimeSt))
            bw.Write(sCreator)
            bw.Write(sSpare1)
            ' The count comes from ulNumIdx, not from the loop below, so it matches the entries
            ' written only after SearchNotExistIndexInLibraryDat has set it to LibraryDatListNeu's
            ' length.
            bw.Write(LongToUint32(ulNumIdx))
            For i As Integer = 0 To LibraryDatListNeu.Length - 1
                bw.Write(LongToUint32(LibraryDatListNeu(i).ulIdxNo))
                bw.Write(LibraryDatListNeu(i).sSysId2)
                ' Minute, hour, day and month are single bytes and the year a 2-byte UInt16, the
                ' same widths ReadLibraryDat reads back.
                bw.Write(LibraryDatListNeu(i).cMin)
                bw.Write(LibraryDatListNeu(i).cHour)
                bw.Write(LibraryDatListNeu(i).cDay)
                bw.Write(LibraryDatListNeu(i).cMon)
                bw.Write(LibraryDatListNeu(i).cYear)
                bw.Write(LibraryDatListNeu(i).sIdxName)
                bw.Write(LibraryDatListNeu(i).sProCode)
                bw.Write(LibraryDatListNeu(i).sSpare2)
            Next

            ' Close the stream.
            bw.Close()
            fs.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sub_WriteLibraryDat")
        Finally
            If fs IsNot Nothing Then fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds LibraryDatListNeu in folder order: each folder ending in a positive index number
    ''' gets one entry, copied from LibraryDatList when that number is there and filled with
    ''' placeholders otherwise. Entries of LibraryDatList with no folder are dropped. For example,
    ''' folders abc17, abc3 and abcX, with 17 at position 2 of the old list, give Neu(0) copied from
    ''' old entry 2, Neu(1) new for 3, and ulNumIdx = 2.
    ''' </summary>
    Sub SearchNotExistIndexInLibraryDat(ByVal Path As String)
        Try
            ' ulHelp is the next free slot in LibraryDatListNeu and starts at 0, so each ReDim
            ' Preserve sizes the list to exactly the entries filled so far.
            Dim ulHelp As UInt32
            Dim ulHelpIndexNr As UInt32
            Dim lHelp As Long
            Dim sHelp1 As String
            For Each HelpString As String In SubDirs
                ' Skips the first three characters of the folder name, so "C:\Lib\abc17" gives 17. A
                ' folder whose rest is not a number is no index.
                sHelp1 = IO.Path.GetFileName(HelpString)
                If Not IsNumeric(sHelp1.Substring(3)) Then Continue For
                ulHelpIndexNr = CUInt(sHelp1.Substring(3))
                ' Index number 0 is skipped.
                If ulHelpIndexNr > 0 Then
                    lHelp = SearchIndexNr(ulHelpIndexNr)
                    ' SearchIndexNr returns the position in LibraryDatList, or -1 when the number
                    ' is absent.
                    If lHelp >= 0 Then
                        ReDim Preserve LibraryDatListNeu(ulHelp)
                        LibraryDatListNeu(ulHelp).ulIdxNo = LibraryDatList(lHelp).ulIdxNo
                        LibraryDatListNeu(ulHelp).sSysId2 = LibraryDatList(lHelp).sSysId2
                        LibraryDatListNeu(ulHelp).cMin = LibraryDatList(lHelp).cMin
                        LibraryDatListNeu(ulHelp).cHour = LibraryDatList(lHelp).cHour
                        LibraryDatListNeu(ulHelp).cDay = LibraryDatList(lHelp).cDay
                        LibraryDatListNeu(ulHelp).cMon = LibraryDatList(lHelp).cMon
                        LibraryDatListNeu(ulHelp).cYear = LibraryDatList(lHelp).cYear
                        LibraryDatListNeu(ulHelp).sIdxName = LibraryDatList(lHelp).sIdxName
                        LibraryDatListNeu(ulHelp).sProCode = LibraryDatList(lHelp).sProCode
                        LibraryDatListNeu(ulHelp).sSpare2 = LibraryDatList(lHelp).sSpare2
                        ulHelp += 1
                    ElseIf lHelp = -1 Then
                        ' An unknown folder gets a placeholder system id, the current time and
                        ' "unknown" name and code, each null-padded up to the field width that
                        ' ReadLibraryDat reads back.
                        ReDim Preserve LibraryDatListNeu(ulHelp)
                        LibraryDatListNeu(ulHelp).ulIdxNo = ulHelpIndexNr
                        sHelp1 = "00.00.00"
                        LibraryDatListNeu(ulHelp).sSysId2 = sHelp1.PadRight(9, vbNullChar)
                        LibraryDatListNeu(ulHelp).cMin = CByte(DateTime.Now.Minute)
                        LibraryDatListNeu(ulHelp).cHour = CByte(DateTime.Now.Hour)
                        LibraryDatListNeu(ulHelp).cDay = CByte(DateTime.Now.Day)
                        LibraryDatListNeu(ulHelp).cMon = CByte(DateTime.Now.Month)
                        LibraryDatListNeu(ulHelp).cYear = CUShort(DateTime.Now.Year)
                        sHelp1 = "unknown"
                        LibraryDatListNeu(ulHelp).sIdxName = sHelp1.PadRight(64, vbNullChar)
                        sHelp1 = "unknown"
                        LibraryDatListNeu(ulHelp).sProCode = sHelp1.PadRight(64, vbNullChar)
                        sHelp1 = ""
                        LibraryDatListNeu(ulHelp).sSpare2 = sHelp1.PadRight(64, vbNullChar)

                        ulHelp += 1
                    End If
                End If
            Next
            ' Reached only when the scan finishes; an exception jumps to the Catch and leaves
            ' ulNumIdx at its old value.
            ulNumIdx = LibraryDatListNeu.Length
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sub_SearchNotExitsIndexInLibrayDat")
        End Try
    End Sub

    ''' <summary>
    ''' Linear search for the first entry with that number. After Exit For, ulHelp holds the matched
    ''' number; when the loop runs out, it holds the last entry's number instead, so the final
    ''' comparison tells the two cases apart.
    ''' </summary>
    Private Function SearchIndexNr(ByVal IndexNr As UInt32) As Long
        Dim ulHelp As UInt32
        Dim ulNumberofIdx As UInt32 = LibraryDatList.Length - 1
        Dim ulIdxIterator As UInt32
        For ulIdxIterator = 0 To ulNumberofIdx
            ulHelp = LibraryDatList(ulIdxIterator).ulIdxNo
            If ulHelp = IndexNr Then Exit For
        Next
        If ulHelp = IndexNr Then
            Return ulIdxIterator
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Builds the header and LibraryDatList from LibrarydLogList. ReDim without Preserve discards
    ''' the previous list. Header values are fixed: version 1, timestamp 1 and null-filled ids.
    ''' </summary>
    Sub AddValuesToLibraryDat()
        Try
            Dim ulHelp As UInt32
            Dim sHelp1 As String

            shVersion = 1
            sHelp1 = ""
            sSysId1 = sHelp1.PadRight(9, vbNullChar)
            lTimeSt = 1
            sCreator = sHelp1.PadRight(9, vbNullChar)
            sSpare1 = sHelp1.PadRight(64, vbNullChar)

            ulNumIdx = LibrarydLogList.Length
            ReDim LibraryDatList(ulNumIdx - 1)
            For ulHelp = 0 To LibrarydLogList.Length - 1
                LibraryDatList(ulHelp).ulIdxNo = LibrarydLogList(ulHelp).ulIdxNo
                sHelp1 = LibrarydLogList(ulHelp).sSysId2
                LibraryDatList(ulHelp).sSysId2 = sHelp1.PadRight(9, vbNullChar)
                ' The text log keeps no time of day, so minute and hour are set to 1. The log's
                ' string day, month and year are converted on assignment, so "05" becomes 5, and
                ' text that is not a number throws into the Catch.
                LibraryDatList(ulHelp).cMin = 1
                LibraryDatList(ulHelp).cHour = 1
                LibraryDatList(ulHelp).cDay = LibrarydLogList(ulHelp).cDay
                LibraryDatList(ulHelp).cMon = LibrarydLogList(ulHelp).cMon
                LibraryDatList(ulHelp).cYear = LibrarydLogList(ulHelp).cYear
                sHelp1 = LibrarydLogList(ulHelp).sIdxName
                LibraryDatList(ulHelp).sIdxName = sHelp1.PadRight(64, vbNullChar)
                sHelp1 = LibrarydLogList(ulHelp).sProCode
                LibraryDatList(ulHelp).sProCode = sHelp1.PadRight(64, vbNullChar)
                sHelp1 = LibraryDatList(ulHelp).sSpare2
                LibraryDatList(ulHelp).sSpare2 = sHelp1.PadRight(64, vbNullChar)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sub_AddValuesToLibraryDat")
        End Try
    End Sub

    ''' <summary>
    ''' Copies LibraryDatListNeu into LibrarydLogList as text, stripping the padding with
    ''' RemoveNullTermination and Trim. Minute and hour have no field in the log type, and the spare
    ''' field is not copied.
    ''' </summary>
    Sub AddValuesToLibraryLogList()
        Try
            For ulHelp As UInt32 = 0 To LibraryDatListNeu.Length - 1
                ReDim Preserve LibrarydLog.LibrarydLogList(ulHelp)
                LibrarydLog.LibrarydLogList(ulHelp).ulIdxNo = LibraryDatListNeu(ulHelp).ulIdxNo
                LibrarydLog.LibrarydLogList(ulHelp).sSysId2 = Trim(RemoveNullTermination(LibraryDatListNeu(ulHelp).sSysId2))
                LibrarydLog.LibrarydLogList(ulHelp).cDay = LibraryDatListNeu(ulHelp).cDay
                LibrarydLog.LibrarydLogList(ulHelp).cMon = LibraryDatListNeu(ulHelp).cMon
                LibrarydLog.LibrarydLogList(ulHelp).cYear = LibraryDatListNeu(ulHelp).cYear
                LibrarydLog.LibrarydLogList(ulHelp).sIdxName = Trim(RemoveNullTermination(LibraryDatListNeu(ulHelp).sIdxName))
                LibrarydLog.LibrarydLogList(ulHelp).sProCode = Trim(RemoveNullTermination(LibraryDatListNeu(ulHelp).sProCode))
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sub_AddValuesToLibraryLogList")
        End Try
    End Sub

End Module

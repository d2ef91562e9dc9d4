Imports System.IO
Imports Xunit

Public Class RepairTests

    ''' <summary>
    ''' A new empty folder under the temporary path; the module code joins it with backslashes.
    ''' </summary>
    Private Shared Function NewFolder() As String
        ' GetRandomFileName gives a new name on each call, so every test works in its own folder.
        Dim sPath As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(sPath)
        Return sPath
    End Function

    ''' <summary>
    ''' Creates the folder sName under sLib and one empty file for each given name; with no names
    ''' the folder stays empty, which is how the tests build empty indexes.
    ''' </summary>
    Private Shared Sub MakeIndex(ByVal sLib As String, ByVal sName As String, ByVal ParamArray files() As String)
        Directory.CreateDirectory(Path.Combine(sLib, sName))
        For Each f As String In files
            File.WriteAllText(Path.Combine(sLib, sName, f), "")
        Next
    End Sub

    ''' <summary>
    ''' The four entries the tests use for a complete index; a folder with fewer, such as BITMAP
    ''' alone, is built as a fragment.
    ''' </summary>
    Private Shared ReadOnly Complete() As String = {"INDEX", "SNAP", "MACDEPS", "BITMAP"}

    ''' <summary>
    ''' Runs the steps on their own thread: a step that ends in its MsgBox waits for a click, which
    ''' fails the test after 30 s.
    ''' </summary>
    Private Shared Sub RunWithoutMessage(ByVal Steps As Action)
        ' Join returns False if Steps has not finished after 30000 ms; IsBackground lets the
        ' process end even while the thread still waits on a message box.
        Dim t As New Threading.Thread(Sub() Steps())
        t.IsBackground = True
        t.Start()
        Assert.True(t.Join(30000), "A step showed an error message.")
    End Sub

    ''' <summary>
    ''' Complete folders 0, 1, 2, 5 and 7 (made out of order), 3 empty, 4 fragmented, a copy
    ''' idx00002.old that is no index, and both logs with entries 1 to 6.
    ''' </summary>
    Private Shared Function NewLibrary() As String
        Dim sLib As String = NewFolder()
        ' Folders are created in descending order, so the checks below show that results follow
        ' the index number, not creation order.
        For Each n As Integer In {7, 5, 2, 1, 0}
            MakeIndex(sLib, "idx0000" & n, Complete)
        Next
        ' Its name matches the idx* pattern and it is complete, yet the expected bits and lists
        ' below contain no entry for it.
        MakeIndex(sLib, "idx00002.old", Complete)
        MakeIndex(sLib, "idx00004", "BITMAP")
        MakeIndex(sLib, "idx00003")
        Dim sInfo As String = "", sLibd As String = ""
        For n As Integer = 1 To 6
            ' Each libinfo.log line holds the number with a null character, then tab-separated
            ' fields; the third field is hex text for day, month and year (1F, C, AA), and the
            ' last is the name PartN.
            sInfo &= n & vbNullChar & vbTab & "0" & n & ".00.01" & vbTab & "1F.C.AA" & vbTab & "Part" & n & vbCrLf
            ' Each libraryd.log line starts with "IDX n", has its date as decimal 31.12.2010, then
            ' the name PartN and the code PCn.
            sLibd &= "IDX " & n & vbTab & "0" & n & ".00.01" & vbTab & "31.12.2010" & vbTab & "Part" & n & vbTab & "PC" & n & vbCrLf
        Next
        File.WriteAllText(Path.Combine(sLib, "libinfo.log"), sInfo)
        File.WriteAllText(Path.Combine(sLib, "libraryd.log"), sLibd)
        Return sLib
    End Function

    <Fact>
    Public Sub RepairRenamesBadIndexesAndRebuildsTheFilesInFolderOrder()
        Dim sLib As String = NewLibrary()

        ' The steps of Form1.btnStart_Click after OK, in its order.
        GetAllIndexes(sLib, "idx*")
        ' Passes because both logs were written by NewLibrary.
        Assert.True(CheckLibrary(sLib))
        ' Only the steps after the check run on the watched thread, since any of them may end in a
        ' message box.
        RunWithoutMessage(Sub()
                              SearchEmptyOrFragmentIndex(sLib)
                              GetAllIndexes(sLib, "idx*")
                              InitIndicesDat()
                              iUnusedIdx = SearchLowestUnusedIdxNr(sLib)
                              SetValuesInIndicesDatList(sLib)
                              WriteIndicesDat(sLib & "\indices.dat")
                              ReadLibinfoLog(sLib & "\libinfo.log")
                              AddValuesToLibinfoSys()
                              SearchNotExistIndexes(sLib)
                              AddValuesToLibinfoLogList()
                              WriteLibinfoSys(sLib & "\libinfo.sys")
                              WriteLibinfoLog(sLib & "\libinfo.log")
                              ReadLibrarydLog(sLib & "\libraryd.log")
                              AddValuesToLibraryDat()
                              SearchNotExistIndexInLibraryDat(sLib)
                              AddValuesToLibraryLogList()
                              WriteLibraryDat(sLib & "\library.dat")
                              WriteLibrarydLog(sLib & "\libraryd.log")
                          End Sub)

        ' idx00003 had no files and idx00004 held only BITMAP, so both are expected to carry the
        ' _! prefix.
        Assert.True(Directory.Exists(Path.Combine(sLib, "_!idx00003")))
        Assert.True(Directory.Exists(Path.Combine(sLib, "_!idx00004")))
        Assert.Equal("_!idx00003" & vbNewLine, AddEmptyIndexToString())
        Assert.Equal("_!idx00004" & vbNewLine, AddFragmentIndexToString())
        ' Eight folders matched idx* at the start; the two renamed ones no longer match, which
        ' leaves six, idx00002.old among them.
        Assert.Equal(6, SubDirs.Length)

        ' Reset so the asserted value can only come from reading indices.dat back.
        iUnusedIdx = 0
        ReadIndicesDat(sLib & "\indices.dat")
        ' Folders 0, 1 and 2 exist and 3 was renamed, so 3 is the lowest free number.
        Assert.Equal(3UI, iUnusedIdx)
        ' Bits 0, 1, 2, 5 and 7 of the first byte; nothing in the second.
        Assert.Equal(&HA7, CInt(IndicesDatList(0).bDezWert))
        Assert.Equal(0, CInt(IndicesDatList(1).bDezWert))

        ReadLibinfoSys(sLib & "\libinfo.sys")
        ' Log entries 3, 4 and 6 have no folder and are dropped; 7 has a folder but no log line,
        ' so it is added; idx00000 gets no entry.
        Assert.Equal({1UI, 2UI, 5UI, 7UI}, LibinfoSysList.Select(Function(r) r.iIdxNr))
        Assert.Equal("Part5", RemoveNullTermination(LibinfoSysList(2).cIdxName))
        ' The hex text 1F, C and AA comes back as the bytes 31, 12 and 170.
        Assert.Equal({&H1F, &HC, &HAA}, {CInt(LibinfoSysList(0).bDay), LibinfoSysList(0).bMonth, LibinfoSysList(0).bYear})
        ' Entry 3 is index 7, which had no log line, so its name falls back to "unknown".
        Assert.Equal("unknown", RemoveNullTermination(LibinfoSysList(3).cIdxName))

        ReadLibraryDat(sLib & "\library.dat")
        Assert.Equal({1UL, 2UL, 5UL, 7UL}, LibraryDatList.Select(Function(r) r.ulIdxNo))
        ' Entry 1 is index 2, whose date 31.12.2010 is kept from libraryd.log.
        Assert.Equal({31, 12, 2010}, {CInt(LibraryDatList(1).cDay), LibraryDatList(1).cMon, LibraryDatList(1).cYear})
        Assert.Equal("PC5", RemoveNullTermination(LibraryDatList(2).sProCode))
        Assert.Equal("unknown", RemoveNullTermination(LibraryDatList(3).sIdxName))

        ReadLibinfoLog(sLib & "\libinfo.log")
        ' The rewritten logs list the same four numbers as the binary files.
        Assert.Equal({"1", "2", "5", "7"}, LibinfoLogList.Select(Function(r) r.iIdxNr))
        Assert.Equal("1F.C.AA", String.Join(".", LibinfoLogList(0).bDay, LibinfoLogList(0).bMonth, LibinfoLogList(0).bYear))
        ReadLibrarydLog(sLib & "\libraryd.log")
        Assert.Equal({"1", "2", "5", "7"}, LibrarydLogList.Select(Function(r) r.ulIdxNo))
        Assert.Equal("Part2", LibrarydLogList(1).sIdxName)
    End Sub

    <Theory>
    <InlineData(True, True, True)>
    <InlineData(True, False, False)>
    <InlineData(False, True, False)>
    Public Sub CheckLibraryNeedsBothLogs(ByVal bInfo As Boolean, ByVal bLibd As Boolean, ByVal bExpected As Boolean)
        Dim sLib As String = NewFolder()
        If bInfo Then File.WriteAllText(Path.Combine(sLib, "libinfo.log"), "")
        If bLibd Then File.WriteAllText(Path.Combine(sLib, "libraryd.log"), "")
        File.WriteAllText(Path.Combine(sLib, "library.dat"), "")
        Assert.Equal(bExpected, CheckLibrary(sLib))
    End Sub

    <Fact>
    Public Sub EmptyAndFragmentedIndexesAreRenamedButNeverIdx00000()
        Dim sLib As String = NewFolder()
        ' Empty like idx00014 below, but the test expects it to keep its name.
        MakeIndex(sLib, "idx00000")
        ' Lower-case names and CLRBITMAP.BMP still count as a complete index.
        MakeIndex(sLib, "idx00010", "index", "snap", "macdeps", "clrbitmap.bmp")
        MakeIndex(sLib, "idx00011", "INDEX", "SNAP", "MACDEPS")
        MakeIndex(sLib, "idx00012", "MONOBITMAP.BMP")
        ' MONOBITMAP.BMP together with the other three entries makes a complete index.
        MakeIndex(sLib, "idx00013", "INDEX", "SNAP", "MACDEPS", "MONOBITMAP.BMP")
        ' A folder holding only an unrelated file is expected to be reported as empty, not as a
        ' fragment.
        MakeIndex(sLib, "idx00014", "readme.txt")
        ' An older library's index has only the INDEX entry.
        MakeIndex(sLib, "idx00015", "INDEX", "CLRBITMAP.BMP")

        GetAllIndexes(sLib, "idx*")
        SearchEmptyOrFragmentIndex(sLib)

        GetAllIndexes(sLib, "idx*")
        Assert.Equal({"idx00000", "idx00010", "idx00013", "idx00015"}, SubDirs.Select(Function(d) Path.GetFileName(d)))
        Assert.Equal("_!idx00014" & vbNewLine, AddEmptyIndexToString())
        Assert.Equal("_!idx00011" & vbNewLine & "_!idx00012" & vbNewLine, AddFragmentIndexToString())

        ' A second scan finds nothing and reports nothing.
        SearchEmptyOrFragmentIndex(sLib)
        Assert.Equal("", AddEmptyIndexToString() & AddFragmentIndexToString())
    End Sub

    <Fact>
    Public Sub EachIndexNumberSetsItsOwnBit()
        Dim sLib As String = NewFolder()
        ' Number n is expected in byte n \ 8 at bit n Mod 8: 0 and 7 share byte 0, 13 is bit 5 of
        ' byte 1, and 65535 is bit 7 of byte 8191.
        For Each n As String In {"00000", "00007", "00013", "65535"}
            MakeIndex(sLib, "idx" & n)
        Next
        GetAllIndexes(sLib, "idx*")
        InitIndicesDat()
        ' Presetting bit 0 shows that bits already set are kept: 1 Or &H20 gives &H21.
        IndicesDatList(1).bDezWert = 1
        SetValuesInIndicesDatList(sLib)
        Assert.Equal(&H81, CInt(IndicesDatList(0).bDezWert))
        Assert.Equal(&H21, CInt(IndicesDatList(1).bDezWert))
        Assert.Equal(&H80, CInt(IndicesDatList(8191).bDezWert))
    End Sub

    <Fact>
    Public Sub IndicesDatKeepsAnUnusedNumberFrom32768Up()
        Dim sFile As String = Path.Combine(NewFolder(), "indices.dat")
        InitIndicesDat()
        ' 40000 lies above 32767, so the test expects the number to survive a write and read
        ' unchanged rather than being cut to a signed 16-bit value.
        iUnusedIdx = 40000
        WriteIndicesDat(sFile)
        iUnusedIdx = 0
        ReadIndicesDat(sFile)
        Assert.Equal(40000UI, iUnusedIdx)
    End Sub

    <Fact>
    Public Sub DatesConvertBetweenHexTextAndBytes()
        ' 2010 gives the same AA that the log line above stores as the year; DecimalToHex writes
        ' 12 as C with no leading zero, as in 1F.C.AA.
        Assert.Equal("AA", ConvertDateYearToHex("2010"))
        Assert.Equal(31L, HexToDecimal("1F"))
        Assert.Equal("C", DecimalToHex(12))
    End Sub

End Class

' Reads and writes a text log of library indexes held in LibinfoLogList, using code page 1252.
' Each line holds one tab-separated entry: index number, version, a day.month.year date and index
' name. All fields stay strings. The LibinfoSys module fills this list from binary entries or from
' LibraryDat before WriteLibinfoLog saves it.
Imports System.Text
Imports System.IO

Module LibinfoLog

    Public LibinfoLogList(0) As LibinfoLogType
    Structure LibinfoLogType
        Dim iIdxNr As String
        Dim cVersion As String
        Dim bDay As String
        Dim bMonth As String
        Dim bYear As String
        Dim cIdxName As String
    End Structure

    Public Sub ReadLibinfoLog(ByVal Path As String)
        Dim sr As StreamReader = Nothing
        Try
            Dim sLine As String, s() As String
            Dim iCount As Integer
            Dim c_iso8859_1 As Encoding = Encoding.GetEncoding(1252)
            sr = New StreamReader(Path, c_iso8859_1)
            ' Each line needs at least four tab fields and a date with three dot parts, or the
            ' exception ends reading with a message. An empty file leaves the list as it was. A
            ' fully read file sizes the list to exactly its line count.
            Do Until sr.Peek() = -1
                sLine = sr.ReadLine()
                s = sLine.Split(vbTab)
                Dim d() As String = s(2).Split(".")
                ReDim Preserve LibinfoLogList(iCount)
                LibinfoLogList(iCount).iIdxNr = RemoveNullTermination(s(0)).Trim
                LibinfoLogList(iCount).cVersion = RemoveNullTermination(s(1)).Trim
                LibinfoLogList(iCount).bDay = d(0)
                LibinfoLogList(iCount).bMonth = d(1)
                LibinfoLogList(iCount).bYear = d(2)
                LibinfoLogList(iCount).cIdxName = RemoveNullTermination(s(3)).Trim
                iCount += 1
            Loop
            sr.Close()
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_ReadLibinfoLog")
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try
    End Sub

    Public Sub WriteLibinfoLog(ByVal Path As String)
        Try
            Dim sLine As String
            Dim e As Integer
            Dim c_iso8859_1 As Encoding = Encoding.GetEncoding(1252)
            Dim sw As StreamWriter = New StreamWriter(Path, False, c_iso8859_1)
            For e = 0 To LibinfoLogList.Length - 1
                ' The number and the name are padded with NUL characters to at least eight, and
                ' longer values are not cut. The file is overwritten, not appended.
                sLine = LibinfoLogList(e).iIdxNr.PadRight(8, vbNullChar) & vbTab _
                    & LibinfoLogList(e).cVersion & vbTab & LibinfoLogList(e).bDay & "." _
                    & LibinfoLogList(e).bMonth & "." & LibinfoLogList(e).bYear & vbTab _
                    & LibinfoLogList(e).cIdxName.PadRight(8, vbNullChar)
                sw.WriteLine(sLine)
            Next e
            sw.Close()
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_WriteLibinfoLog")
        End Try
    End Sub
End Module

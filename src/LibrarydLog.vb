' Reads and writes the text form of the library index, one line per entry with tab-separated
' fields: "IDX <number>", system id, day.month.year, name and sProCode. ReadLibrarydLog parses
' lines into LibrarydLogList as strings, and WriteLibrarydLog writes that list back in the same
' layout, so a written file reads back field for field. The spare field is neither read nor
' written.
Imports System
Imports System.Text
Imports System.IO
Imports System.Drawing.Printing

Module LibrarydLog
    Public Structure LibraryLogType
        Dim ulIdxNo As String
        Dim sSysId2 As String
        Dim cDay As String
        Dim cMon As String
        Dim cYear As String
        Dim sIdxName As String
        Dim sProCode As String
        Dim sSpare2 As String
    End Structure

    ''' <summary>
    ''' Starts with one empty element; ReadLibrarydLog overwrites it from index 0 upward and grows
    ''' the list per line.
    ''' </summary>
    Public LibrarydLogList(0) As LibraryLogType

    Sub ReadLibrarydLog(ByVal Path As String)
        Dim D As String
        Dim Data() As String
        Dim Data2() As String
        Dim Idx As Integer
        Dim objReader As StreamReader = Nothing

        Try
            Dim encLat1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
            ' Create a new file stream for reading.
            objReader = New StreamReader(Path, encLat1)

            ' Read and process lines from the text file until the
            ' end of the file is reached.
            Do Until objReader.Peek() = -1
                D = objReader.ReadLine()
                Data = D.Split(vbTab)
                ' Splitting the third field on the dot gives day, month and year. A line with
                ' fewer than five tab fields or fewer than three date parts throws, ending the
                ' read with the earlier lines kept.
                Data2 = Data(2).Split(".")
                ReDim Preserve LibrarydLogList(Idx)
                ' Substring(4) drops the "IDX " prefix, so "IDX 17" gives "17".
                LibrarydLogList(Idx).ulIdxNo = Data(0).Substring(4)
                LibrarydLogList(Idx).sSysId2 = RemoveNullTermination(Data(1)).Trim
                LibrarydLogList(Idx).cDay = Data2(0)
                LibrarydLogList(Idx).cMon = Data2(1)
                LibrarydLogList(Idx).cYear = Data2(2)
                LibrarydLogList(Idx).sIdxName = RemoveNullTermination(Data(3)).Trim
                LibrarydLogList(Idx).sProCode = RemoveNullTermination(Data(4)).Trim
                Idx += 1
            Loop
            objReader.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sub_ReadLibrarydLog")
        Finally
            If objReader IsNot Nothing Then objReader.Close()
        End Try
    End Sub

    Sub WriteLibrarydLog(ByVal Path As String)
        Dim myChars As String
        Try
            Dim encLat1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
            ' Create a new file.
            Dim objWriter As New StreamWriter(Path, False, encLat1)

            ' Write one line per index entry to the file.
            For idx As Integer = 0 To LibrarydLogList.Length - 1
                ' The fields are written in the same order ReadLibrarydLog splits them, with the
                ' day, month and year joined by dots.
                myChars = "IDX " & LibrarydLogList(idx).ulIdxNo & vbTab & _
                LibrarydLogList(idx).sSysId2 & vbTab & _
                LibrarydLogList(idx).cDay & "." & LibrarydLogList(idx).cMon & "." & _
                LibrarydLogList(idx).cYear & vbTab & _
                LibrarydLogList(idx).sIdxName & vbTab & _
                LibrarydLogList(idx).sProCode

                objWriter.WriteLine(myChars)
            Next

            ' Close the stream.
            objWriter.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Sub_WriteLibrarydLog")
        End Try
    End Sub

End Module

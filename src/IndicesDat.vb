' Keeps a bitmap of used index numbers in IndicesDatList, one byte for every eight numbers, and
' moves it to and from a binary file together with iUnusedIdx. InitIndicesDat or ReadIndicesDat
' must fill the 8192-entry list before SetValuesInIndicesDatList marks the numbers taken from
' folder names in SubDirs. WriteIndicesDat then saves the list. SearchLowestUnusedIdxNr looks for
' the first gap in the folder numbers. DezToBin and BinToDez turn a byte into an eight-character
' binary string and back, so single bits can be set.
Imports System.IO
Imports System.Math
Imports System.Text

Module IndicesDat
    ''' <summary>
    ''' Declared with one element. It holds 8192 entries only after InitIndicesDat or
    ''' ReadIndicesDat, which WriteIndicesDat and the bit setting rely on.
    ''' </summary>
    Public IndicesDatList(0) As IndicesDatType
    ''' <summary>
    ''' The first value of the file, read as 16 bits and written back by WriteIndicesDat.
    ''' </summary>
    Public iUnusedIdx As UInteger
    Structure IndicesDatType
        Dim iByteNr As Integer 'Integer
        Dim bDezWert As Byte
    End Structure
    Public Sub InitIndicesDat()
        ' 8192 bytes of eight bits give room for index numbers 0 to 65535. iByteNr keeps each
        ' entry's own position.
        ReDim IndicesDatList(8191)
        Dim i As Integer
        For i = 0 To UBound(IndicesDatList)
            IndicesDatList(i).bDezWert = 0
            IndicesDatList(i).iByteNr = i
        Next i
    End Sub
    Public Sub ReadIndicesDat(ByVal Path As String)
        If File.Exists(Path) Then
            Dim c_iso8859_1 As Encoding = Encoding.GetEncoding(1252)
            ' A missing file only shows a message and leaves the list as it was. Bytes after the
            ' first 8194 are not read.
            Using fs As FileStream = New FileStream(Path, FileMode.Open)
                Dim br As BinaryReader = New BinaryReader(fs, c_iso8859_1)
                iUnusedIdx = br.ReadUInt16
                ReDim IndicesDatList(8191) 'hier werden alle Indizes fuer die Bibliothek aufbereitet
                Dim i As Integer
                For i = 0 To 8191
                    IndicesDatList(i).iByteNr = i
                    IndicesDatList(i).bDezWert = br.ReadByte()
                Next i
                br.Close()
                fs.Close()
            End Using
        Else
            MsgBox(Common.res.GetString("msgbox3_1"), MsgBoxStyle.Critical, "Sub_ReadIndicesDat")
        End If
    End Sub
    Public Sub WriteIndicesDat(ByVal Path As String)
        Try
            Dim bNull As Byte = &H0
            ' FileMode.Create replaces an existing file. The file becomes 2 + 8192 + 7810 = 16004
            ' bytes, and the last 7810 are zero.
            Dim fs As FileStream = New FileStream(Path, FileMode.Create)
            Dim bw As BinaryWriter = New BinaryWriter(fs)
            bw.Write(Common.IntegerToUint16(iUnusedIdx))
            Dim i As Integer
            For i = 0 To 8191
                bw.Write(IndicesDatList(i).bDezWert)
            Next i
            For i = 0 To 7809
                bw.Write(bNull)
            Next i
            bw.Close()
            fs.Close()
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_WriteIndicesDat")
        End Try
    End Sub
    Public Sub SetValuesInIndicesDatList(ByVal Path As String)
        Try
            Dim iByte As Integer
            Dim d As String
            For Each f As String In SubDirs
                ' A folder name shorter than three characters throws in Substring, which is caught
                ' below and ends the walk over the remaining folders.
                d = IO.Path.GetFileName(f)
                ' Skips the three-character prefix; a folder whose rest is not a number is no index.
                If Not IsNumeric(d.Substring(3)) Then Continue For
                Dim iUniqueNr As UInteger = d.Substring(3)

                ' Index 10 lands in byte 1. Numbers of 65536 or more match no entry and set
                ' nothing. Bits are only set here, never cleared, so the list should start from
                ' InitIndicesDat or a read file.
                iByte = Fix(iUniqueNr / 8)
                Dim i As Integer
                For i = 0 To UBound(IndicesDatList)
                    Dim bWert As Byte = IndicesDatList(i).bDezWert
                    If i = iByte Then
                        IndicesDatList(i).bDezWert = SetBitInByteRecord(iUniqueNr, bWert)
                    End If
                Next i
            Next f
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Sub_SetValuesInIndicesDatList")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the new byte as a string, which the caller turns back into a Byte.
    ''' </summary>
    Private Function SetBitInByteRecord(ByVal IndexNr As UInteger, ByVal Wert As Byte) As String
        Dim iByteNr As Object = 0
        Dim [sByte] As String = DezToBin(Wert)
        Dim iBitNr As Integer

        iByteNr = Fix(IndexNr / 8)
        ' Counts from the right of the string, which holds the most significant bit first. Index
        ' 10 gives byte 1 and iBitNr 8 - 2 - 1 = 5, so "00000000" becomes "00000100", value 4, bit
        ' 2.
        iBitNr = 8 - (IndexNr - (iByteNr * 8)) - 1
        [sByte] = [sByte].Remove(iBitNr, 1)
        Dim sByteNeu As String = [sByte].Insert(iBitNr, 1)
        Return BinToDez(sByteNeu)
    End Function
    Public Function SearchLowestUnusedIdxNr(ByVal Path As String) As UInteger
        Dim uLast As UInteger 'zuletztgefunde Idxnr. aus dem Verz.
        Dim uIdxNr As UInteger 'zu prüfende Idxnr.
        uLast = 0
        Try
            For Each f As String In SubDirs
                ' Skips the three-character prefix; a folder whose rest is not a number is no index.
                Dim d As String = IO.Path.GetFileName(f)
                If Not IsNumeric(d.Substring(3)) Then Continue For
                uIdxNr = d.Substring(3)
                ' Relies on SubDirs listing numbers in ascending order from 0. For folders 0, 1
                ' and 3, uLast climbs to 2 and 2 is returned. With no gap, the count of numbered
                ' folders is returned. With no folders, or a first folder above 0, 0 is returned.
                If uIdxNr <> uLast Then
                    Return uLast
                Else
                    uLast += 1
                    SearchLowestUnusedIdxNr = uLast
                End If
            Next f

        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "Function_SearchLowestUnusedIdxNr")
        End Try
    End Function
    Public Function DezToBin(ByVal DezWert As Byte) As String
        Dim Bin As Byte
        DezToBin = ""
        Dim e As Integer = 7
        Do Until e < 0
            ' Most significant bit first, so 5 gives "00000101".
            Bin = Int(DezWert / (2 ^ e))
            DezToBin = DezToBin & CStr(Bin)
            DezWert = DezWert - (Bin * (2 ^ e))
            e -= 1
        Loop
    End Function
    Private Function BinToDez(ByVal BinWert As String) As Byte
        Dim Dez As Long
        Dim e As Integer = 1
        Do Until e > 8
            Dim sBinWert As Byte = Val(Mid(BinWert, e, 1))
            ' Reads the string left to right as bits 7 down to 0, so "00000101" gives 5. Only the
            ' first eight characters count.
            Dez = Dez + (sBinWert * (2 ^ (8 - e)))
            e += 1
        Loop
        Return Dez
    End Function
End Module

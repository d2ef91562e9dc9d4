' Drives a library repair from a single window. On load it picks German or English resource
' strings, and the OK click swaps in the start button. The start click asks for a folder, checks
' it and, after confirmation, calls helpers in a fixed order that produce new indices.dat,
' libinfo.sys, libinfo.log, library.dat and libraryd.log, each time renaming an existing file with
' a timestamp suffix first. Form2's label names the current stage, and the collected counts go to
' RepLib.log and the text box. Shared state such as res, SubDirs, iUnusedIdx and the list arrays
' is declared outside this class.
Imports System.IO
Imports System.Text
Imports System.Resources
Imports System.Reflection
Imports System.Threading

Public Class Form1

    ' Variable declaration
    Dim sLibPath As String
    ''' <summary>
    ''' Collects one folder name per line during a run.
    ''' </summary>
    Dim sIndexes As String
    ''' <summary>
    ''' Entry count of LibraryDatListNeu, taken once and written twice into the log.
    ''' </summary>
    Dim uiLibDatEntries As UInteger

    ''' <summary>
    ''' The German resources are used only when the culture string is exactly "de-DE", so "de-AT" or
    ''' "de-CH" gets English. The OK and Cancel buttons are centred around the form's midpoint with
    ''' 7 pixels on each side. For example, at form width 400 and button width 75, OK lands at 118
    ''' and ends at 193, and Cancel starts at 207.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '' ==================================
        '' Initialize of form startup variables
        '' ==================================

        '' Check current language
        strCult = Thread.CurrentThread.CurrentCulture.ToString

        '' Language file
        If strCult = "de-DE" Then
            '' Language file
            res = New ResourceManager(Me.GetType().Namespace + ".res_de-DE", Me.GetType().Assembly)
        Else
            '' Language file
            res = New ResourceManager(Me.GetType().Namespace + ".res_en-GB", Me.GetType().Assembly)
        End If

        lblTitle.Text = res.GetString("lbl2_1")
        ' Joins the info lines, using one, two or three line breaks to group them into paragraphs.
        txtInfo.Text = res.GetString("lbl2_2") & vbCrLf & res.GetString("lbl2_3") & vbCrLf & vbCrLf & res.GetString("lbl2_4") & vbCrLf & res.GetString("lbl2_5") & vbCrLf & vbCrLf & vbCrLf & res.GetString("lbl2_6") & vbCrLf & res.GetString("lbl2_7")

        btnStart.Visible = False
        btnOK.Left = ((Me.Width / 2) - (btnOK.Width + 7))
        btnCancel.Left = ((Me.Width / 2) + 7)
        btnCancel.Text = res.GetString("btnCancel")

    End Sub

    ''' <summary>
    ''' Second screen: the start button takes the OK button's exact position, so the layout does not
    ''' shift.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        lblTitle.Visible = False
        txtInfo.Text = res.GetString("lbl2_8")
        btnOK.Visible = False
        btnStart.Visible = True
        btnStart.Left = btnOK.Left
        btnStart.Top = btnOK.Top

    End Sub

    ''' <summary>
    ''' End stops the whole process at once, without running the normal form closing sequence.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Close the program immediately
        End

    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        Dim bChkLib As Boolean
        Dim iSubDirs As UInteger
        Dim sDirs As String
        Dim MyResult As MsgBoxResult
        Dim tmpLibSys As String = ""
        Dim tmpLibSysLog As String = ""
        Dim tmpLibDat As String = ""
        Dim tmpLibDatLog As String = ""
        Dim sLogInfo As String = ""
        Dim sDate As String

        ' Opening FolderBrowserDialog and get the correct path of the choosed library
        FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        ' A fresh dialog is created for each click, and the second argument is handed to
        ' SelectLibrary as a starting folder.
        sLibPath = SelectLibrary(FolderBrowserDialog1, "D:\Bibliotheken")

        ' A path that does not exist ends the click silently, with no message.
        If Directory.Exists(sLibPath) Then

            ' Get the Subdirs of the choosed path
            GetAllIndexes(sLibPath, "idx*")
            ' SubDirs is read right after GetAllIndexes is called with the "idx*" pattern.
            iSubDirs = SubDirs.Length

        Else

            ' Nothing found, close the function
            Exit Sub

        End If

        ' Check the library
        bChkLib = CheckLibrary(sLibPath)

        ' Or and And evaluate both sides, and the ElseIf is the exact complement, so one of the
        ' two messages is always shown.
        If (iSubDirs = 0) Or (bChkLib = False) Then

            ' Choosed path is wrong, NO library found -> EXIT
            MyResult = MsgBox(res.GetString("msgbox1_1") & sLibPath & res.GetString("msgbox1_2") & vbCrLf & vbCrLf & res.GetString("msgbox1_3"), MsgBoxStyle.Critical, res.GetString("msgbox1_4"))

        ElseIf (iSubDirs > 0) And (bChkLib = True) Then

            MyResult = MsgBox(res.GetString("msgbox2_1") & sLibPath & res.GetString("msgbox2_2"), MsgBoxStyle.OkCancel, res.GetString("msgbox2_3"))

            ' Only OK continues; Cancel leaves every file untouched.
            If (MyResult = vbCancel) Then

                Exit Sub

            ElseIf (MyResult = vbOK) Then

                ' "Prepare Library" -> prepare the lib and start the repair program
                Form2.Show()

                Form2.lblInfo.Text = res.GetString("lbl1_8")

                ' The work runs on the UI thread, so DoEvents is what lets Form2 repaint the new
                ' stage text before the next step blocks.
                Application.DoEvents()

                Form2.lblInfo.Text = res.GetString("lbl1_9")
                SearchEmptyOrFragmentIndex(sLibPath)
                ' GetAllIndexes is called again after SearchEmptyOrFragmentIndex, so the loop
                ' below reads SubDirs as it stands after that step.
                GetAllIndexes(sLibPath, "idx*")

                Application.DoEvents()

                Form2.lblInfo.Text = res.GetString("lbl1_1")
                For Each sDirs In SubDirs
                    ' The folder's own name, e.g. "D:\Lib\idx3" gives "idx3".
                    sIndexes = sIndexes & Path.GetFileName(sDirs) & vbCrLf
                Next

                ' Assigning the date to a String uses the current culture's format, and the
                ' Replace calls strip characters that cannot stand in a file name. A time part
                ' "14:05:09" becomes "140509". Any space between date and time remains.
                sDate = DateTime.Now
                sDate = sDate.Replace(":", "")
                sDate = sDate.Replace(".", "")
                sDate = sDate.Replace("/", "")

                Application.DoEvents()

                Form2.lblInfo.Text = res.GetString("lbl1_2")
                InitIndicesDat()
                ' iUnusedIdx is kept for the log's report.
                iUnusedIdx = SearchLowestUnusedIdxNr(sLibPath)
                SetValuesInIndicesDatList(sLibPath)
                ' The old indices.dat is kept under a timestamped name before the new one is
                ' written to the original name. File.Move throws if that target name already
                ' exists.
                If (File.Exists(sLibPath & "\indices.dat")) Then
                    File.Move(sLibPath & "\indices.dat", sLibPath & "\indices_" & sDate & ".dat")
                End If
                WriteIndicesDat(sLibPath & "\indices.dat")

                If (File.Exists(sLibPath & "\libinfo.sys")) Then
                    File.Move(sLibPath & "\libinfo.sys", sLibPath & "\libinfo_" & sDate & ".sys")
                End If

                Application.DoEvents()

                Form2.lblInfo.Text = res.GetString("lbl1_3")
                ' libinfo.log is read here, before it is renamed and rewritten further down, so
                ' the reading comes from the original file.
                ReadLibinfoLog(sLibPath & "\libinfo.log")
                AddValuesToLibinfoSys()
                SearchNotExistIndexes(sLibPath)
                AddValuesToLibinfoLogList()
                WriteLibinfoSys(sLibPath & "\libinfo.sys")

                Application.DoEvents()

                Form2.lblInfo.Text = res.GetString("lbl1_4")
                ' The renamed libinfo.log is kept, and WriteLibinfoLog then creates a new one at
                ' the original path.
                File.Move(sLibPath & "\libinfo.log", sLibPath & "\libinfo_" & sDate & ".log")
                WriteLibinfoLog(sLibPath & "\libinfo.log")

                ' These summary lines are fixed resource texts, not results of the steps above.
                tmpLibSys = res.GetString("tmpLibSys2")
                tmpLibSysLog = res.GetString("tmpLibSysLog1")

                '' LIBRARY.DAT
                If (File.Exists(sLibPath & "\library.dat")) Then
                    File.Move(sLibPath & "\library.dat", sLibPath & "\library_" & sDate & ".dat")
                End If

                Application.DoEvents()

                Form2.lblInfo.Text = res.GetString("lbl1_5")
                ' libraryd.log is likewise read before its rename, and library.dat has already
                ' been moved aside.
                ReadLibrarydLog(sLibPath & "\libraryd.log")
                AddValuesToLibraryDat()
                SearchNotExistIndexInLibraryDat(sLibPath)
                AddValuesToLibraryLogList()
                WriteLibraryDat(sLibPath & "\library.dat")

                Application.DoEvents()

                Form2.lblInfo.Text = res.GetString("lbl1_6")
                If (File.Exists(sLibPath & "\libraryd.log")) Then
                    File.Move(sLibPath & "\libraryd.log", sLibPath & "\libraryd_" & sDate & ".log")
                End If
                WriteLibrarydLog(sLibPath & "\libraryd.log")
                ' Taken after WriteLibrarydLog, so the count reflects the list as it stands at the
                ' end.
                uiLibDatEntries = LibraryDatListNeu.Length
                tmpLibDat = res.GetString("tmpLibDat2")
                tmpLibDatLog = res.GetString("tmpLibDatLog1")

                Application.DoEvents()

                Form2.lblInfo.Text = res.GetString("lbl1_7")

                ' Write informations to RepLib.log
                sLogInfo = "RepLib" & vbCrLf & _
                           "-------------------------------------" & vbCrLf & _
                           res.GetString("tmpLog1") & sLibPath & vbCrLf & _
                           res.GetString("tmpLog2") & DateTime.Now & _
                           vbCrLf & vbCrLf & _
                            res.GetString("tmpLog3") & vbCrLf & _
                                AddEmptyIndexToString() & vbCrLf & vbCrLf & _
                            res.GetString("tmpLog4") & vbCrLf & _
                                AddFragmentIndexToString() & vbCrLf & vbCrLf & _
                            res.GetString("tmpLog5") & vbCrLf & _
                            res.GetString("tmpLog6") & SubDirs.Length - 1 & _
                            vbCrLf & vbCrLf & _
                            res.GetString("tmpLog7") & vbCrLf & _
                            res.GetString("tmpLog8") & iUnusedIdx & vbCrLf & _
                            res.GetString("tmpLog9") & IndicesDatList.Length - 1 & vbCrLf & vbCrLf & _
                            res.GetString("tmpLog10") & vbCrLf & _
                                tmpLibSys & vbCrLf & _
                            res.GetString("tmpLog11") & LibinfoSysListNeu.Length & vbCrLf & vbCrLf & _
                            res.GetString("tmpLog12") & vbCrLf & _
                                tmpLibSysLog & vbCrLf & _
                            res.GetString("tmpLog13") & LibinfoSysListNeu.Length & vbCrLf & vbCrLf & _
                            res.GetString("tmpLog14") & vbCrLf & _
                                tmpLibDat & vbCrLf & _
                            res.GetString("tmpLog15") & uiLibDatEntries & vbCrLf & vbCrLf & _
                            res.GetString("tmpLog16") & vbCrLf & _
                                tmpLibDatLog & vbCrLf & _
                            res.GetString("tmpLog17") & uiLibDatEntries & vbCrLf & vbCrLf & vbCrLf

                ' The same text goes into RepLib.log inside the library folder and, below, into
                ' the text box.
                WriteLogFile(sLibPath & "\RepLib.log", sLogInfo)

                ' The progress window closes only after every file step and the log write have
                ' run.
                Form2.Close()

                txtInfo.ScrollBars = ScrollBars.Both
                txtInfo.BorderStyle = BorderStyle.Fixed3D
                txtInfo.BackColor = Color.White
                txtInfo.Text = sLogInfo
                txtInfo.ReadOnly = True

                ' Change the buttons
                btnStart.Visible = False
                ' Only Cancel stays visible, centred. At form width 400 and button width 75, 200 −
                ' 37.5 = 162.5 is rounded to 162.
                btnCancel.Left = ((Me.Width / 2) - (btnCancel.Width / 2))
                btnCancel.Text = res.GetString("btnCancel2")

                ' Set focus on the button "btnCancel"
                btnCancel.Focus()

            End If
        End If

    End Sub

End Class

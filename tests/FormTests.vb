Imports System.Globalization
Imports System.Threading
Imports Xunit

' The modules keep their state in shared fields, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests

    ''' <summary>
    ''' Sets the culture on the current thread before the form is built, because the test expects
    ''' the form to pick its texts from that culture; Show is needed so the Visible checks below
    ''' read the form's real state.
    ''' </summary>
    Private Shared Function OpenForm1(ByVal culture As String) As Form1
        Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        Dim frm As New Form1()
        frm.Show()
        Return frm
    End Function

    <Theory>
    <InlineData("en-GB", "RepLib - library repair", "RepLib repairs a component library folder.", "&Cancel")>
    <InlineData("de-DE", "RepLib - Bibliotheksreparatur", "RepLib repariert einen Ordner mit einer Bauteilbibliothek.", "&Abbrechen")>
    Public Sub StartShowsTheIntroInTheCulturesLanguage(ByVal culture As String, ByVal title As String, ByVal firstLine As String, ByVal cancel As String)
        Using frm As Form1 = OpenForm1(culture)
            Assert.Equal(title, frm.lblTitle.Text)
            ' Only the first line and its CRLF are compared, so the text after it can change
            ' without failing this test.
            Assert.StartsWith(firstLine & vbCrLf, frm.txtInfo.Text)
            Assert.Equal(cancel, frm.btnCancel.Text)
            Assert.True(frm.btnOK.Visible)
            Assert.False(frm.btnStart.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OkShowsTheInstructionAndPutsStartInItsPlace()
        Using frm As Form1 = OpenForm1("en-GB")
            ' PerformClick raises the Click event as a user click would, which only works on a
            ' shown, visible and enabled button.
            frm.btnOK.PerformClick()
            Assert.Equal("Press Start and choose the library folder to repair.", frm.txtInfo.Text)
            Assert.False(frm.lblTitle.Visible)
            Assert.False(frm.btnOK.Visible)
            Assert.True(frm.btnStart.Visible)
            ' Start must take over OK's exact position, so the two Location values have to be
            ' equal, not just close.
            Assert.Equal(frm.btnOK.Location, frm.btnStart.Location)
        End Using
    End Sub

End Class

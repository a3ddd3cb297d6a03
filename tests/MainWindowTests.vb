Imports System.Drawing
Imports System.Windows.Forms

<Collection("Program")>
Public Class MainWindowTests

    ''' <summary>
    ''' Runs on the UI thread because cboTitle belongs to frmmain's thread, and returns the titles
    ''' of the listed inputs in list order.
    ''' </summary>
    Private Function Titles() As String()
        Return Program.OnUI(Function() Program.Main.cboTitle.Items.Cast(Of vMixInput).Select(Function(i) i.Title).ToArray())
    End Function

    <Fact>
    Public Sub StartShowsTheHostStateTheSourcesAndTheWebAddress()
        ' Load starts the main window only once, so every test in the "Program" collection shares
        ' this window and the host's state.
        Program.Load()
        ' The host is polled in the background, so the test waits for the first successful poll
        ' before reading the window.
        Program.WaitFor(Function() Program.Main.lblvMixStatus.Text = "Connected")
        Program.OnUI(Sub()
                         Dim f As frmmain = Program.Main
                         Assert.StartsWith("calneRel Social ", f.Text)
                         Assert.Equal(Color.DarkGreen, f.pvMix.BackColor)
                         Assert.Equal({"Overlay1", "Overlay2", "Overlay3", "Overlay4"}, f.cboOverlay.Items.Cast(Of vMixOverlay).Select(Function(o) o.Name))
                         Assert.EndsWith(":" & vMixMain.CurrentPort, f.txtURL.Text)
                         Assert.Equal(7, f.fDataSources.Controls.OfType(Of DataSourceWidget).Count)
                     End Sub)
        Assert.Equal({"Lower Third.gtzip", "Social.xaml"}, Titles())

        ' Adding a title on the host shows up in cboTitle only after the window next reads the
        ' host's input list, hence the wait.
        Program.Host("/control/add?type=Xaml&title=Added.xaml&text=Message")
        Program.WaitFor(Function() Titles().Contains("Added.xaml"))
        ' Removing it again restores the two-title list that the other tests expect.
        Program.Host("/control/remove?title=Added.xaml")
        Program.WaitFor(Function() Not Titles().Contains("Added.xaml"))
    End Sub

    <Fact>
    Public Sub HostThatDoesNotAnswerShowsNotRunning()
        Program.Load()
        ' Keeps the shared API object so the Finally block can put it back; later tests need the
        ' window connected.
        Dim api As vMixAPI = vMixMain.API
        ' Nothing is expected to answer on port 9 of the loopback address, so the next status poll
        ' reports the host as not running.
        vMixMain.API = New vMixAPI(New Uri("http://127.0.0.1:9"))
        Try
            Program.WaitFor(Function() Program.Main.lblvMixStatus.Text = "Not Running")
            Assert.Equal(Color.DarkRed, Program.OnUI(Function() Program.Main.pvMix.BackColor))
        Finally
            vMixMain.API = api
        End Try
        ' Waits for reconnection so the next test starts with the host connected.
        Program.WaitFor(Function() Program.Main.lblvMixStatus.Text = "Connected")
    End Sub

    <Fact>
    Public Sub TitleAndOverlayChoicesAreSavedAndTheSavedTitleIsChosenWhenItAppears()
        Program.Load()
        ' Both lists must be filled before indices can be chosen: at least two titles and all four
        ' overlays.
        Program.WaitFor(Function() Program.Main.cboTitle.Items.Count >= 2 And Program.Main.cboOverlay.Items.Count = 4)
        Program.OnUI(Sub()
                         Dim f As frmmain = Program.Main
                         f.cboTitle.SelectedIndex = Array.IndexOf(Titles(), "Social.xaml")
                         ' Turning the box off and then on raises a change even if True was
                         ' already saved, so the save path runs.
                         f.chkOverlay.Checked = False
                         f.chkOverlay.Checked = True
                         ' Choosing index 0 first makes the move to 2 a real change, which is then
                         ' saved.
                         f.cboOverlay.SelectedIndex = 0
                         f.cboOverlay.SelectedIndex = 2
                     End Sub)
        Dim settings = Global.lanviNix.My.MySettings.Default
        Assert.Equal("Social.xaml", settings.SelectedTitle)
        Assert.True(settings.TriggerOverlay)
        Assert.Equal(2, settings.OverlayIndex)
        Assert.Equal("Social.xaml", vMixMain.SelectedTitle.Title)

        ' A saved title the host does not list yet must be chosen once the host adds it.
        settings.SelectedTitle = "Later.xaml"
        Program.Host("/control/add?type=Xaml&title=Later.xaml&text=Message")
        Program.WaitFor(Function() Program.Main.cboTitle.Text = "Later.xaml")
        Program.Host("/control/remove?title=Later.xaml")
        ' After removal the selection must move to another title rather than keep the removed one.
        Program.WaitFor(Function() Not Titles().Contains("Later.xaml") AndAlso vMixMain.SelectedTitle IsNot Nothing AndAlso vMixMain.SelectedTitle.Title <> "Later.xaml")
    End Sub

    <Fact>
    Public Sub ViewLogListsEveryEntryAndTheDaysLogFileHoldsThem()
        Program.Load()
        ' WriteLog feeds both the in-memory list shown by the log window and the day's log file
        ' checked below.
        vMixMain.WriteLog(LogType.Info, "a line for the log test", "Tests")
        Program.OnUI(Sub() Program.Main.cmdViewLog.PerformClick())
        ' Single fails if a log window is left open, which is why the window is closed in the same
        ' UI call.
        Dim log As frmLog = Program.OnUI(Function() Application.OpenForms.OfType(Of frmLog).Single())
        Program.OnUI(Sub()
                         ' Last is used because the shared program may already hold earlier
                         ' entries from "Tests"; sub-items are time, type, source and message.
                         Dim last As ListViewItem = log.lstLog.Items.Cast(Of ListViewItem).Last(Function(i) i.SubItems(2).Text = "Tests")
                         Assert.Equal({"Time", "Type", "Source", "Message"}, log.lstLog.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
                         Assert.Equal("Info", last.SubItems(1).Text)
                         Assert.Equal("a line for the log test", last.SubItems(3).Text)
                         log.Close()
                     End Sub)
        ' The file sits in a lanviNix folder under the user's documents and is named by day, full
        ' month name and year; a run spanning midnight would look in the next day's file.
        Dim file As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "lanviNix", Now.ToString("dd MMMM yyyy") & ".log")
        Assert.Contains(vbTab & "Tests" & vbTab & "a line for the log test", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub ClosingAsksAndNoKeepsTheWindowOpen()
        Program.Load()
        ' BeginInvoke rather than Invoke: Close shows a modal confirmation that blocks the UI
        ' thread until it is answered.
        Program.Main.BeginInvoke(Sub() Program.Main.Close())
        ' Mono's message box draws its text; the form keeps it in a field.
        Dim ask As Form = Nothing
        Program.WaitFor(Function()
                            ask = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
                            Return ask IsNot Nothing
                        End Function)
        Dim text As Object = ask.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ask)
        Assert.Equal("Are you sure you wish to close calneRel Social?", text)
        ' Button texts may carry an ampersand for the access key, so it is removed before
        ' comparing.
        Program.OnUI(Sub() ask.Controls.OfType(Of Button).Single(Function(b) b.Text.Replace("&", "") = "No").PerformClick())
        Program.WaitFor(Function() Not Application.OpenForms.Cast(Of Form).Contains(ask))
        ' Answering No must cancel the close, leaving the main window up for later tests.
        Assert.True(Program.OnUI(Function() Program.Main.Visible))
    End Sub

End Class

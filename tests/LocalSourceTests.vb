Imports System.Drawing
Imports System.Net.Sockets
Imports System.Windows.Forms

''' <summary>
''' Classes in the xUnit collection "Program" run one at a time, never in parallel, against the
''' shared program and its sources.
''' </summary>
<Collection("Program")>
Public Class LocalSourceTests

    Private Shared Sub Click(w As DataSourceWidget)
        ' The button belongs to the UI thread, so the click is marshalled there through
        ' Program.OnUI.
        Program.OnUI(Sub() w.cmdOnOff.PerformClick())
    End Sub

    <Fact>
    Public Sub DemoWidgetSwitchesOnWithAnEntryAddsOneAtEachSlowUpdateAndSwitchesOff()
        Dim w As DataSourceWidget = Program.Widget("Demo")
        Dim demo As vMixDataSource = Program.Source("Demo")
        ' Starts from a known state: if an earlier test left Demo connected, one click switches it
        ' off first.
        If demo.IsConnected Then Click(w)
        Dim count As Integer = demo.Count
        Click(w)
        Assert.True(demo.IsConnected)
        Assert.True(demo.Count > count)
        Program.WaitFor(Function() w.cmdOnOff.Text = "Off" And w.lblStatus.BackColor = Color.DarkGreen)
        SyncLock demo ' keeps the program's own timer out while counting
            count = demo.Count
            ' UpdateFast must leave Demo unchanged, while the slow Update adds exactly one row.
            vMixMain.UpdateFast()
            Assert.Equal(count, demo.Count)
            vMixMain.Update()
            Assert.Equal(count + 1, demo.Count)
        End SyncLock
        Program.WaitFor(Function() w.lblStatus.Text = demo.Count.ToString())
        Click(w)
        Assert.False(demo.IsConnected)
        Assert.Equal("On", Program.OnUI(Function() w.cmdOnOff.Text))
        count = demo.Count
        ' Once switched off, an update must add nothing.
        vMixMain.Update()
        Assert.Equal(count, demo.Count)
    End Sub

    <Fact>
    Public Sub ZoomChatReadsTheHostsChatOncePerLineAndComesBackFromTheSavedQueue()
        Program.Load()
        ' IsEnabled follows whether this zoomsdk folder exists; the folder is created only for the
        ' check and deleted in Finally, so a failed assertion does not leave it behind.
        Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\vMix\zoomsdk"
        IO.Directory.CreateDirectory(folder)
        Try
            Assert.True(ZoomDataSource.IsEnabled())
        Finally
            IO.Directory.Delete(folder)
        End Try
        Assert.False(ZoomDataSource.IsEnabled())

        Dim zoom As New ZoomDataSource
        zoom.Connect()
        ' A fresh GUID makes the text unique, so Single matches only this line even if rows from
        ' earlier runs remain.
        Dim text As String = "zoom line " & Guid.NewGuid().ToString()
        Program.Host("/control/chat?name=Zed&avatar=https://media.demo.example/zoom/zed.png&text=" & Uri.EscapeDataString(text))
        ' Single below fails if the second update adds the same chat line again.
        zoom.Update()
        zoom.Update()
        Dim row As vMixDataRow = zoom.Items.Single(Function(r) r("Message") = text)
        Assert.Equal("Zed", row("FromName"))
        Assert.Equal("https://media.demo.example/zoom/zed.png", row("FromPhoto"))
        Assert.IsType(Of Date)(row("Created"))
        Assert.Contains("<table>", row.GetPreview())

        ' The row is saved under a rows root and placed in QueueXML, and LoadQueue must rebuild it
        ' with the source's own row type, the same ID and the same message.
        Dim doc As New Xml.XmlDocument
        doc.AppendChild(doc.CreateElement("rows"))
        row.SaveToNode(doc.DocumentElement)
        ' Clearing before loading makes the restored row the only one; clearing again afterwards
        ' leaves the queue empty for other tests.
        vMixMain.ClearQueue()
        Global.lanviNix.My.MySettings.Default.QueueXML = doc.OuterXml
        vMixMain.LoadQueue()
        Dim back As vMixDataRow = vMixMain.GetAllData(True).Single()
        vMixMain.ClearQueue()
        Assert.IsType(Of ZoomDataRow)(back)
        Assert.Equal(row.ID, back.ID)
        Assert.Equal(text, back("Message"))
    End Sub

    <Fact>
    Public Sub AIffirmatronAddsCommentsWithPicturesOnTheWebPortAndItsDialogChoosesTheFilter()
        Dim d As vMixDataSource = Program.Source("AIffirmatron")
        Dim f As frmAffirmatronSettings = Program.Dialog(Of frmAffirmatronSettings)(Sub() d.ShowDialog())
        Program.OnUI(Sub()
                         ' Setting 0 and then 1 before OK makes the saved value 1, whatever the
                         ' box held when the dialog opened.
                         f.cboFilterType.SelectedIndex = 0
                         f.cboFilterType.SelectedIndex = 1
                         f.OK_Button.PerformClick()
                     End Sub)
        ' The code after ShowDialog runs once the dialog's loop has ended: wait for the saved filter.
        Program.WaitFor(Function() SettingsHelper.GetSetting(Global.lanviNix.My.MySettings.Default.DataSourcesXML, "AIffirmatron", "Type", "0") = "1")

        SyncLock d
            If Not d.IsConnected Then d.Connect()
            For i As Integer = 1 To 40
                d.Update()
            Next
        End SyncLock
        Dim rows As vMixDataRow() = d.Items
        ' Forty updates must give between 5 and 35 rows, not one row for each update.
        Assert.InRange(rows.Length, 5, 35)
        Dim unhinged As String() = {"I would fight a goose for this show. Two geese. Bring them.", "I have named all my houseplants after you and they are thriving out of spite."}
        Assert.All(rows, Sub(r) Assert.Contains(r("Message"), unhinged))
        ' The newest row's photo is served by this program's web server under /images/.
        Dim photo As String = rows(0)("FromPhoto")
        Assert.StartsWith(vMixMain.LocalURL & "/images/", photo)
        Using c As New Net.WebClient
            Assert.Equal(New Byte() {&HFF, &HD8}, c.DownloadData(photo).Take(2).ToArray())
        End Using

        f = Program.Dialog(Of frmAffirmatronSettings)(Sub() d.ShowDialog())
        Program.OnUI(Sub()
                         f.cboFilterType.SelectedIndex = 0
                         f.OK_Button.PerformClick()
                     End Sub)
        ' Choosing filter 0 empties the source; the wait allows for the code that runs after the
        ' dialog closes.
        Program.WaitFor(Function() d.Count = 0)
        d.Disconnect()
    End Sub

    ''' <summary>
    ''' A second IRC client on the stand-in server: registers, joins the channel and stays.
    ''' </summary>
    Private Class IrcClient
        Public Client As New TcpClient("127.0.0.1", 6667)
        ''' <summary>
        ''' Field initialisers run in order, so the reader wraps the stream of the client that
        ''' connected just above.
        ''' </summary>
        Private m_Reader As New IO.StreamReader(Client.GetStream())

        Public Sub Send(line As String)
            Dim b As Byte() = System.Text.Encoding.ASCII.GetBytes(line & vbCrLf)
            Client.GetStream().Write(b, 0, b.Length)
        End Sub

        ''' <summary>
        ''' Reads lines until one contains the text.
        ''' </summary>
        Public Sub WaitFor(text As String)
            ' Without the ten-second timeout, ReadLine would block forever if the text never
            ' arrives; with it, ReadLine throws instead.
            Client.ReceiveTimeout = 10000
            Do
                If m_Reader.ReadLine().Contains(text) Then Return
            Loop
        End Sub
    End Class

    Private Shared Sub SetIrcSettings(d As vMixDataSource, values As Dictionary(Of String, String))
        Dim f As frmDataSourceSettings = Program.Dialog(Of frmDataSourceSettings)(Sub() d.ShowDialog())
        Program.OnUI(Sub()
                         Assert.Equal({"Server", "Port", "Nickname", "Channel"}, f.pSettings.Controls.OfType(Of Label).Select(Function(l) l.Text))
                         For Each t As TextBox In f.pSettings.Controls.OfType(Of TextBox)
                             ' Each text box's Tag holds its setting name, which is the key into
                             ' values.
                             t.Text = values(t.Tag)
                         Next
                         f.cmdOK.PerformClick()
                     End Sub)
        Program.WaitFor(Function() Not f.Visible)
    End Sub

    <Fact>
    Public Sub IrcJoinsTheChannelAndListsItsMessagesButNotPrivateOnes()
        Dim d As vMixDataSource = Program.Source("IRC")
        d.Disconnect()
        ' TickCount modulo 100000 gives a nickname that varies from run to run, so a name left on
        ' the server by an earlier run does not clash.
        Dim nick As String = "social" & Environment.TickCount Mod 100000
        SetIrcSettings(d, New Dictionary(Of String, String) From {{"Server", "127.0.0.1"}, {"Port", "6667"}, {"Nickname", nick}, {"Channel", "lobby"}})
        Dim w As DataSourceWidget = Program.Widget("IRC")
        Program.OnUI(Sub() w.cmdOnOff.PerformClick())
        Assert.True(d.IsConnected)

        Dim other As New IrcClient
        other.Send("NICK viewer" & Environment.TickCount Mod 100000)
        other.Send("USER v v v :v")
        ' 376 is the IRC end-of-MOTD reply, which marks registration as complete.
        other.WaitFor(" 376 ")
        other.Send("JOIN #lobby")
        other.WaitFor("JOIN")
        Program.WaitFor(Function() d.Status = calneRelDataSourceStatus.OK)
        other.Send("PRIVMSG #lobby :hello from the channel")
        ' The CTCP ACTION framed by Chr(1) must appear as "waves", while the private message to
        ' nick must not appear at all.
        other.Send("PRIVMSG #lobby :" & Chr(1) & "ACTION waves" & Chr(1))
        other.Send("PRIVMSG " & nick & " :just for you")
        other.Send("PRIVMSG #lobby :last one")
        Program.WaitFor(Function() d.Items.Any(Function(r) r("Message") = "last one"))
        Assert.Equal({"last one", "waves", "hello from the channel"}, d.Items.Take(3).Select(Function(r) CStr(r("Message"))))
        Assert.StartsWith("viewer", d.Items(0)("FromName"))
        Program.OnUI(Sub() w.cmdOnOff.PerformClick())
        Assert.False(d.IsConnected)
        other.Client.Close()
    End Sub

    <Fact>
    Public Sub IrcRefusesANicknameInUseAndAnUnreachableServer()
        Dim d As vMixDataSource = Program.Source("IRC")
        d.Disconnect()
        Dim other As New IrcClient
        Dim nick As String = "taken" & Environment.TickCount Mod 100000
        other.Send("NICK " & nick)
        other.Send("USER v v v :v")
        other.WaitFor(" 376 ")
        Dim settings As New Dictionary(Of String, String) From {{"Server", "127.0.0.1"}, {"Port", "6667"}, {"Nickname", nick}, {"Channel", "lobby"}}
        SetIrcSettings(d, settings)
        d.Connect()
        ' Connect returns without throwing when the nickname is taken; the refusal arrives later
        ' and moves the status to Not_Connected.
        Program.WaitFor(Function() d.Status = calneRelDataSourceStatus.Not_Connected)
        d.Disconnect()
        other.Client.Close()

        settings("Server") = "127.0.0.1"
        ' Nothing is expected to accept on local port 1, so Connect must throw a SocketException
        ' and leave Connect_Error.
        settings("Port") = "1"
        settings("Nickname") = "somebody"
        SetIrcSettings(d, settings)
        Assert.ThrowsAny(Of SocketException)(Sub() d.Connect())
        Assert.Equal(calneRelDataSourceStatus.Connect_Error, d.Status)
        d.Disconnect()
    End Sub

End Class

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

<Collection("Program")>
Public Class SendTests

    ''' <summary>
    ''' This is the shared default settings object, so changes persist into later tests; the tests
    ''' put them back in Finally blocks.
    ''' </summary>
    Private ReadOnly Settings As Global.lanviNix.My.MySettings = Global.lanviNix.My.MySettings.Default

    ''' <summary>
    ''' Chooses the title in the main window, as the user does.
    ''' </summary>
    Private Sub ChooseTitle(title As String)
        Program.Load()
        ' The window learns of inputs from the host in the background, so the title may not be
        ' listed yet.
        Program.WaitFor(Function() Program.Main.cboTitle.Items.Cast(Of vMixInput).Any(Function(i) i.Title = title))
        Program.OnUI(Sub() Program.Main.cboTitle.SelectedItem = Program.Main.cboTitle.Items.Cast(Of vMixInput).First(Function(i) i.Title = title))
    End Sub

    ''' <summary>
    ''' A field's value in the host stand-in's state.
    ''' </summary>
    Private Function Field(title As String, name As String) As String
        Dim doc As New XmlDocument
        doc.LoadXml(Program.Host("/API/"))
        ' Reads the host's XML state and picks, inside the input with this title, the child whose
        ' name attribute matches; a title or name holding an apostrophe would break the query.
        Return doc.SelectSingleNode("//input[@title='" & title & "']/*[@name='" & name & "']").InnerText
    End Function

    Private Sub SetField(name As String, value As String)
        ' Sets a field directly on the host by the chosen title's key, so a later send can be seen
        ' to overwrite it or leave it.
        Program.Host("/API/?Function=SetText&Input=" & vMixMain.SelectedTitle.Key & "&SelectedName=" & name & "&Value=" & value)
    End Sub

    Private Sub Map(field As String, dataName As String, Optional format As String = "{0}")
        ' Maps a title field to a data item; format is a composite format string where {0} is the
        ' item's value.
        vMixMain.Mapping(field) = New vMixDataMapping(dataName, format)
    End Sub

    <Fact>
    Public Sub SendPutsMappedTextsAndCachedPicturesIntoTheTitleAndTriggersTheOverlay()
        Dim row As vMixDataRow = Program.Demo().Items(0)
        ChooseTitle("Lower Third.gtzip")
        ' "{0}!" appends an exclamation mark, checked below.
        Map("Headline.Text", "Message", "{0}!")
        ' Mapped by the short name "Name", while the host's field is "Name.Text", as read back
        ' below.
        Map("Name", "FromName")
        ' "Blank" gives an empty text for a text field.
        Map("Description.Text", "Blank")
        Map("Avatar.Source", "FromPhoto")
        Map("Logo.Source", "Source")
        Dim overlay As Integer = Settings.OverlayIndex
        Settings.TriggerOverlay = True
        ' OverlayIndex 1 is the second overlay in the list, which the host's state numbers as
        ' overlay 2.
        Settings.OverlayIndex = 1
        Try
            vMixMain.Send(row)
        Finally
            Settings.TriggerOverlay = False
            Settings.OverlayIndex = overlay
        End Try

        Assert.Equal(row("Message") & "!", Field("Lower Third.gtzip", "Headline.Text"))
        Assert.Equal(row("FromName"), Field("Lower Third.gtzip", "Name.Text"))
        Assert.Equal("", Field("Lower Third.gtzip", "Description.Text"))
        ' Picture fields receive the path of a local file; the loaded image must be square.
        Using avatar As Image = Image.FromFile(Field("Lower Third.gtzip", "Avatar.Source"))
            Assert.Equal(avatar.Width, avatar.Height)
        End Using
        Assert.True(IO.File.Exists(Field("Lower Third.gtzip", "Logo.Source")))
        Dim doc As New XmlDocument
        doc.LoadXml(Program.Host("/API/"))
        ' The host's entry for overlay number 2 must read "1" after the send triggers it.
        Assert.Equal("1", doc.SelectSingleNode("//overlay[@number='2']").InnerText)
        Dim file As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "lanviNix", Now.ToString("dd MMMM yyyy") & ".log")
        ' Each send writes an Info line naming the source, followed by "Sent: " and the message.
        Assert.Contains(vbTab & "Info" & vbTab & "Demo" & vbTab & "Sent: " & row("Message"), IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub FieldWithAnAmpersandInItsNameIsSetAndRenderResumes()
        Dim row As vMixDataRow = Program.Demo().Items(0)
        ' The title's text field is named Q&A; escaping keeps the ampersand inside the query
        ' value.
        Program.Host("/control/add?type=Xaml&title=QA.xaml&text=" & Uri.EscapeDataString("Q&A"))
        Try
            ChooseTitle("QA.xaml")
            Map("Q&A", "Message")
            vMixMain.Send(row)
            Assert.Equal(row("Message"), Field("QA.xaml", "Q&A"))
            Dim state As String = Program.Host("/control/state")
            ' Only the state from "paused" onward is searched: the title's key must not appear
            ' there, so rendering was not left paused.
            Assert.DoesNotContain(vMixMain.SelectedTitle.Key, state.Substring(state.IndexOf("""paused""")))
        Finally
            Program.Host("/control/remove?title=QA.xaml")
        End Try
    End Sub

    Private Function OpenMappings() As frmEditMappings
        ' Opened through Dialog because the button shows the editor modally, blocking the UI
        ' thread until it closes.
        Return Program.Dialog(Of frmEditMappings)(Sub() Program.Main.cmdMappings.PerformClick())
    End Function

    <Fact>
    Public Sub EditTitleMappingsHasARowPerFieldAndOkSavesThemAndSendsTheLastEntryAgain()
        Dim row As vMixDataRow = Program.Demo().Items(0)
        ChooseTitle("Social.xaml")
        Map("Message", "Message")
        vMixMain.Send(row)

        Dim f As frmEditMappings = OpenMappings()
        Program.OnUI(Sub()
                         ' Each child of pMappings is one row: the field name, a combo box of data
                         ' names and a format box, keyed here by the field name.
                         Dim rows = f.pMappings.Controls.Cast(Of Control).ToDictionary(Function(p) p.Controls(0).Text)
                         ' There is one row per field of the title, in the order the host lists
                         ' them.
                         Assert.Equal({"Message", "FromName", "FromPhoto", "Background.Fill.Bitmap"}, rows.Keys)
                         ' The format box is disabled for FromPhoto, a field that takes a file
                         ' path.
                         Assert.False(rows("FromPhoto").Controls(2).Enabled)
                         CType(rows("Message").Controls(1), ComboBox).SelectedItem = "FromName"
                         rows("Message").Controls(2).Text = "{0}?"
                         f.cmdOK.PerformClick()
                     End Sub)
        ' The code after ShowDialog runs once the dialog's loop has ended.
        Program.WaitFor(Function() Field("Social.xaml", "Message") = row("FromName") & "?")

        ' Reopening the editor shows that the choices were saved.
        f = OpenMappings()
        Program.OnUI(Sub()
                         Dim message As Control = f.pMappings.Controls.Cast(Of Control).First(Function(p) p.Controls(0).Text = "Message")
                         Assert.Equal("FromName", CType(message.Controls(1), ComboBox).SelectedItem)
                         Assert.Equal("{0}?", message.Controls(2).Text)
                         f.cmdCancel.PerformClick()
                     End Sub)
        ' Cancel must close the dialog before the next test opens anything.
        Program.WaitFor(Function() Not f.Visible)
    End Sub

    <Fact>
    Public Sub RefreshTitleSendsTheLastEntryAgain()
        Dim row As vMixDataRow = Program.Demo().Items(0)
        ChooseTitle("Social.xaml")
        Map("Message", "Message")
        vMixMain.Send(row)
        ' Changing the field on the host shows that the refresh writes it again from the last sent
        ' row.
        SetField("Message", "changed")
        Program.OnUI(Sub() Program.Main.cmdRefresh.PerformClick())
        Assert.Equal(row("Message"), Field("Social.xaml", "Message"))
    End Sub

    <Fact>
    Public Sub MappingFallsBackToTheShortNameAndNoneLeavesTheFieldAlone()
        Dim row As vMixDataRow = Program.Demo().Items(0)
        ChooseTitle("Social.xaml")
        ' Clears the saved mappings so only those set below apply.
        Settings.MappingsXML = ""
        ' "None" leaves the field as it was set on the host.
        Map("Message", "None")
        Map("FromName", "FromName")
        ' "Background" reaches the field "Background.Fill.Bitmap" through its short name.
        Map("Background", "Photo")
        Map("FromPhoto", "Blank")
        SetField("Message", "untouched")
        vMixMain.Send(row)
        Assert.Equal("untouched", Field("Social.xaml", "Message"))
        Assert.Equal(row("FromName"), Field("Social.xaml", "FromName"))
        Assert.EndsWith("photo.jpg", Field("Social.xaml", "Background.Fill.Bitmap"))
        ' "Blank" in a picture field puts the path of blank.png in the temporary folder.
        Assert.Equal(IO.Path.GetTempPath() & "blank.png", Field("Social.xaml", "FromPhoto"))
    End Sub

    <Fact>
    Public Sub TextsAreCutToTheLimitWithThreeDots()
        Dim row As vMixDataRow = Program.Demo().Items(0)
        ChooseTitle("Social.xaml")
        Map("Message", "Message")
        Settings.LimitText = True
        ' With a limit of 10, seven characters are kept and three dots added, giving "Lorem i...".
        Settings.LimitTextCharacters = 10
        Try
            vMixMain.Send(row)
        Finally
            Settings.LimitText = False
        End Try
        Assert.Equal("Lorem i...", Field("Social.xaml", "Message"))
    End Sub

    <Fact>
    Public Sub AutomaticUpdateRotatesThroughTheRecentQueuedEntriesAndStopsWithoutRepeat()
        ChooseTitle("Social.xaml")
        Map("FromName", "FromName")
        Dim demo As vMixDataSource = Program.Demo()
        ' Two more updates give at least three Demo rows; Take(3) picks the three newest.
        demo.Update()
        demo.Update()
        Dim rows As vMixDataRow() = demo.Items.Take(3).ToArray()
        vMixMain.ClearQueue()
        For Each r As vMixDataRow In rows
            vMixMain.AddToQueue(r.ID)
        Next
        ' QueuedOnly limits automatic sends to queued rows; with Repeat off, sending stops once
        ' each has gone out.
        Settings.QueuedOnly = True
        Settings.Repeat = False
        Dim sent As New List(Of String)
        Try
            For i As Integer = 1 To 4
                ' The field is emptied before each call, so an empty result means nothing was
                ' sent.
                SetField("FromName", "")
                ' SendRecent(2) considers only the two newest queued rows, sending one per call.
                vMixMain.SendRecent(2)
                sent.Add(Field("Social.xaml", "FromName"))
            Next
        Finally
            Settings.QueuedOnly = False
            Settings.Repeat = True
            vMixMain.ClearQueue()
        End Try
        ' Only the two newest count; once both were sent, nothing more is sent without Repeat.
        Assert.Equal({rows(0)("FromName"), rows(1)("FromName"), "", ""}, sent)
    End Sub

    <Fact>
    Public Sub AutomaticUpdateFromTheWindowSendsTheNewestEntryEveryFewSeconds()
        ChooseTitle("Social.xaml")
        Map("FromName", "FromName")
        Dim demo As vMixDataSource = Program.Demo()
        SetField("FromName", "")
        Program.OnUI(Sub()
                         Dim f As frmmain = Program.Main
                         ' The interval and rotation set here are saved as AutoSeconds and
                         ' AutoRotation, as checked below.
                         f.txtSeconds.Text = "1"
                         f.cboRotation.SelectedItem = "1"
                         f.chkAuto.Checked = True
                     End Sub)
        Try
            Program.WaitFor(Function() Field("Social.xaml", "FromName") = demo.Items(0)("FromName"))
            ' Emptying the field and waiting for text again shows the timer keeps sending, not
            ' just once.
            SetField("FromName", "")
            Program.WaitFor(Function() Field("Social.xaml", "FromName") <> "")
        Finally
            ' Turning automatic update off keeps the timer from writing fields during later tests.
            Program.OnUI(Sub() Program.Main.chkAuto.Checked = False)
        End Try
        Assert.Equal(1, Settings.AutoSeconds)
        Assert.Equal(1, Settings.AutoRotation)
    End Sub

End Class

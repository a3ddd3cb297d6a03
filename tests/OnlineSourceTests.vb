Imports System.Windows.Forms

<Collection("Program")>
Public Class OnlineSourceTests

    ''' <summary>
    ''' Eight hex characters of a new GUID keep each token, channel and ID distinct, so state left
    ''' in the services by earlier tests or runs cannot match.
    ''' </summary>
    Private Shared Function Unique(prefix As String) As String
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>
    ''' Disconnecting first means the click switches the source on whatever state an earlier test
    ''' left; the assert proves the widget's button connected it.
    ''' </summary>
    Private Shared Sub SwitchOn(name As String)
        Dim w As DataSourceWidget = Program.Widget(name)
        Program.Source(name).Disconnect()
        Program.OnUI(Sub() w.cmdOnOff.PerformClick())
        Assert.True(Program.Source(name).IsConnected)
    End Sub

    <Fact>
    Public Sub TwitchLoginNeedsTheRegistrationAndChatLinesComeWithTheViewersNameAndPicture()
        ' The settings dialog is opened through the source itself, as its widget does.
        Dim d As vMixDataSource = Program.Source("Twitch")
        Dim f As frmTwitchSettings = Program.Dialog(Of frmTwitchSettings)(Sub() d.ShowDialog())
        ' Without registration the login button reports it in a message box; only the first line
        ' is checked because more text follows the line break.
        Assert.StartsWith("calneRel Registration could not be found." & vbCrLf, Program.MessageBoxText(Sub() f.cmdLogin.PerformClick()))

        Dim token As String = Unique("tw")
        Dim channel As String = Unique("chan")
        ' Registers the token with the services so the chat client accepts it for the login
        ' "streamer".
        Program.Services("/twitch/token?token=" & token & "&login=streamer")
        Program.OnUI(Sub()
                         ' The token is set directly, skipping the login that failed above.
                         f.Token = token
                         f.txtChannelName.Text = channel
                         f.OK_Button.PerformClick()
                     End Sub)
        ' The settings are saved only after the dialog has closed, so the test polls the saved XML
        ' instead of reading it at once.
        Program.WaitFor(Function() SettingsHelper.GetSetting(Global.lanviNix.My.MySettings.Default.DataSourcesXML, "Twitch", "Channel", "") = channel)
        SwitchOn("Twitch")

        Program.Services("/twitch/chat?channel=" & channel & "&login=viewer1&name=Viewer%20One&text=hello%20twitch")
        ' Chat lines arrive over the connection in the background, so the test waits; the fresh
        ' channel holds only this line, so Items(0) is it.
        Program.WaitFor(Function() d.Items.Any(Function(r) r("Message") = "hello twitch"))
        Dim row As vMixDataRow = d.Items(0)
        Assert.Equal("Viewer One", row("FromName"))
        ' The picture address is built from the viewer's login.
        Assert.Equal("https://api.twitch.tv/images/viewer1.png", row("FromPhoto"))
        d.Disconnect()
    End Sub

    <Fact>
    Public Sub TwitchRefusesATokenItDoesNotKnow()
        ' The constructor itself throws when the services do not know the token.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() New TwitchChatClient(Unique("bad"), "somewhere"))
        Assert.Equal("Access denied, please try logging in again.", ex.Message)
    End Sub

    <Fact>
    Public Sub FacebookListsPagesAndPostsAndBringsEachCommentOnceByPollingAndStreaming()
        Dim d As FacebookDataSource = Program.Source("Facebook")
        Dim user As String = Unique("fbuser")
        Dim page As String = Unique("p")
        ' With an empty prefix Unique returns just the eight characters; the post ID is the page
        ' ID, an underscore, then that number.
        Dim postNo As String = Unique("")
        Dim post As String = page & "_" & postNo
        Program.Services("/facebook/page?user_token=" & user & "&id=" & page & "&name=My%20Page&token=" & Unique("pt"))
        ' The message has two lines (%0A is a line feed); the post list shows only the first, as
        ' checked below.
        Program.Services("/facebook/post?page=" & page & "&id=" & postNo & "&message=Our%20live%20show%0Asecond%20line")
        ' Only Ann's comment carries a photo.
        Program.Services("/facebook/comment?post=" & post & "&from=Ann&message=first%20comment&photo=1")
        Program.Services("/facebook/comment?post=" & post & "&from=Bob&message=no%20photo")
        ' With Token set beforehand, the login button still lists this user's pages after the
        ' registration message, as the page check below shows.
        d.Token = user

        Dim f As frmFacebookSettings = Program.Dialog(Of frmFacebookSettings)(Sub() d.ShowDialog())
        Assert.StartsWith("calneRel Registration could not be found." & vbCrLf, Program.MessageBoxText(Sub() f.cmdLogin.PerformClick()))
        Program.OnUI(Sub()
                         Assert.Equal("My Page", f.cboPages.Text)
                         ' Finding posts fills cboPost from the chosen page.
                         f.cmdFindPosts.PerformClick()
                         Assert.Equal("Our live show", f.cboPost.Text)
                         ' Photos-only is off, so both comments are loaded.
                         f.chkPhotosOnly.Checked = False
                         f.OK_Button.PerformClick()
                     End Sub)
        Program.WaitFor(Function() SettingsHelper.GetSetting(Global.lanviNix.My.MySettings.Default.DataSourcesXML, "Facebook", "ObjectID", "") = post)
        SwitchOn("Facebook")
        ' Rows are newest first: Bob's comment was added after Ann's.
        Assert.Equal({"no photo", "first comment"}, d.Items.Select(Function(r) CStr(r("Message"))))
        ' Only the first 34 characters are compared, the length of the fixed photos prefix; the
        ' rest of the address differs.
        Assert.Equal("https://graph.facebook.com/photos/", d.Items(1)("Photo").ToString().Substring(0, 34))

        ' The stream brings a new comment without a poll; a poll after it adds nothing twice.
        Program.Services("/facebook/comment?post=" & post & "&from=Cy&message=streamed")
        Program.WaitFor(Function() d.Items.Any(Function(r) r("Message") = "streamed"))
        ' A poll after the streamed comment must leave three rows, showing it was not added a
        ' second time.
        vMixMain.Update(d)
        Assert.Equal(3, d.Count)

        ' Photos only: a comment without a picture is left out.
        f = Program.Dialog(Of frmFacebookSettings)(Sub() d.ShowDialog())
        Program.OnUI(Sub()
                         ' Turning photos-only on and saving must make later comments without a
                         ' picture be dropped.
                         f.chkPhotosOnly.Checked = True
                         f.OK_Button.PerformClick()
                     End Sub)
        ' The saved flag reads "1" once the dialog's settings are written.
        Program.WaitFor(Function() SettingsHelper.GetSetting(Global.lanviNix.My.MySettings.Default.DataSourcesXML, "Facebook", "PhotosOnly", "") = "1")
        ' Di's comment has no picture and Ed's has one; Ed's arriving shows the stream still runs.
        Program.Services("/facebook/comment?post=" & post & "&from=Di&message=plain")
        Program.Services("/facebook/comment?post=" & post & "&from=Ed&message=pictured&photo=1")
        Program.WaitFor(Function() d.Items.Any(Function(r) r("Message") = "pictured"))
        vMixMain.Update(d)
        ' Even after a poll, the plain comment is still absent.
        Assert.DoesNotContain(d.Items, Function(r) r("Message") = "plain")
        d.Disconnect()

        ' An unknown token makes Connect fail with the login message and, on the next line, the
        ' error text the services return.
        d.Token = Unique("nobody")
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() d.Connect())
        Assert.StartsWith("Unable to login to Facebook, please try logging in again." & vbCrLf & "Invalid OAuth access token.", ex.Message)
    End Sub

    <Fact>
    Public Sub YouTubeReadsTheLiveChatOfTheActiveBroadcastAndRefusesWithoutOne()
        Dim d As vMixDataSource = Program.Source("YouTube")
        ' Unlike the other services, the YouTube dialog throws on a missing registration instead
        ' of showing a message box.
        Assert.Equal("calneRel Registration could not be found.", Assert.ThrowsAny(Of Exception)(Sub() d.ShowDialog()).Message)
        Dim token As String = Unique("yt")
        Dim chat As String = Unique("chat")
        Program.Services("/youtube/token?token=" & token)
        ' The token is written straight into the saved data-source settings, skipping the dialog.
        SettingsHelper.SetSetting(Global.lanviNix.My.MySettings.Default.DataSourcesXML, "YouTube", "Token", token)
        ' No broadcast is registered for this token yet, so Connect throws.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() d.Connect())
        Assert.Equal("No active YouTube live broadcast was found", ex.Message)

        Program.Services("/youtube/broadcast?token=" & token & "&id=b1&title=Live&chat=" & chat)
        ' The first message carries its own UTC time; the second carries none.
        Program.Services("/youtube/message?chat=" & chat & "&name=Yan&text=first&at=2026-01-02T03:04:05Z")
        Program.Services("/youtube/message?chat=" & chat & "&name=Zoe&text=second")
        ' Connecting reads the two existing messages; the third is added afterwards and must be
        ' picked up by Update.
        SwitchOn("YouTube")
        Program.Services("/youtube/message?chat=" & chat & "&name=Yan&text=third")
        vMixMain.Update(d)
        ' Rows are newest first.
        Assert.Equal({"third", "second", "first"}, d.Items.Select(Function(r) CStr(r("Message"))))
        Assert.Equal("Zoe", d.Items(1)("FromName"))
        Assert.EndsWith(".jpg", d.Items(1)("FromPhoto"))
        ' Created is compared after conversion to UTC, so the check holds whatever the machine's
        ' local offset.
        Assert.Equal(New Date(2026, 1, 2, 3, 4, 5), CDate(d.Items(2)("Created")).ToUniversalTime())
        d.Disconnect()
    End Sub

    <Fact>
    Public Sub BlueskyFindsPostsBySearchWithPhotosOnlyAndWithoutURLs()
        Dim d As vMixDataSource = Program.Source("Bluesky")
        ' A unique tag means the search can find only this test's posts.
        Dim tag As String = Unique("#tag")
        ' Ann's post has an image and a link; Bob's has neither.
        Program.Services("/bluesky/post?handle=ann.bsky.social&name=Ann&image=1&text=" & Uri.EscapeDataString("first " & tag & " https://x.example/a"))
        Program.Services("/bluesky/post?handle=bob.bsky.social&name=Bob&text=" & Uri.EscapeDataString("no picture " & tag))

        Dim f As frmBlueskySettings = Program.Dialog(Of frmBlueskySettings)(Sub() d.ShowDialog())
        Program.OnUI(Sub()
                         ' Moving to index 1 and back checks that the dialog swaps the search box
                         ' for the screen-name box; setting 0 first makes the change to 1 a real
                         ' one.
                         f.cboFeedType.SelectedIndex = 0
                         f.cboFeedType.SelectedIndex = 1
                         Assert.False(f.txtSearch.Visible)
                         Assert.True(f.txtScreenName.Visible)
                         f.cboFeedType.SelectedIndex = 0
                         f.txtSearch.Text = tag
                         f.chkPhotosOnly.Checked = True
                         f.chkRemoveURLs.Checked = True
                         f.chkClear.Checked = True
                         f.OK_Button.PerformClick()
                     End Sub)
        Program.WaitFor(Function() SettingsHelper.GetSetting(Global.lanviNix.My.MySettings.Default.DataSourcesXML, "Bluesky", "Search", "") = tag)
        SwitchOn("Bluesky")
        ' Only Ann's post passes photos-only; removing the link leaves the space that stood before
        ' it.
        Assert.Equal({"first " & tag & " "}, d.Items.Select(Function(r) CStr(r("Message"))))
        ' FromFullName joins the display name and the handle after an "@".
        Assert.Equal("Ann @ann.bsky.social", d.Items(0)("FromFullName"))

        Program.Services("/bluesky/post?handle=cy.bsky.social&name=Cy&image=1&text=" & Uri.EscapeDataString("newer " & tag))
        vMixMain.Update(d)
        ' Cy's post is newest and comes first; a count of two shows Ann's row is kept beside it.
        Assert.Equal("newer " & tag, d.Items(0)("Message"))
        Assert.Equal(2, d.Count)
        d.Disconnect()
    End Sub

End Class

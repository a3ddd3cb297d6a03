' Reads chat messages from an IRC channel and exposes each one as a data row with sender, text and
' time, newest first. Connect validates the saved settings, opens the TCP socket, sends the NICK
' and USER registration lines, marks the source connected and starts a background receive thread.
' That thread splits each server line into a prefix and space-separated elements, answers PING,
' keeps sending JOIN until a JOIN line comes back, and inserts a row for each channel PRIVMSG.
' Update runs on the caller's thread and enforces the join timeout with the stopwatch started in
' Connect. _DisposeManaged stops the thread and resets all connection state so Connect can run
' again.
Imports System.IO
Imports System.Threading

Public Class IRCDataSource
    Inherits vMixDataSource

    Private m_ReceiveThread As Thread
    ''' <summary>
    ''' The receive loop checks this only between reads, so closing the connection is what unblocks
    ''' a waiting ReadLine.
    ''' </summary>
    Private m_ExitThread As Boolean = False
    Private m_Connection As System.Net.Sockets.TcpClient
    Private m_Channel As String = ""
    Private m_Nickname As String = ""
    ''' <summary>
    ''' Set by the receive thread on any JOIN line, read by Update on another thread, and cleared on
    ''' dispose.
    ''' </summary>
    Private m_Joined As Boolean = False
    ''' <summary>
    ''' Nothing when no connection is open, which makes Update skip the join timeout check.
    ''' </summary>
    Private m_ConnectionTimer As Stopwatch

#Region "Commands"
    Private Const PING As String = "PING"
    Private Const PONG As String = "PONG"
    Private Const PRIVMSG As String = "PRIVMSG"
    Private Const RPL_ENDOFMOTD As String = "376"
    Private Const JOIN As String = "JOIN"
#End Region

    ''' <summary>
    ''' In milliseconds: Update throws once more than 30000 ms pass after the socket opens without a
    ''' JOIN line.
    ''' </summary>
    Private Const JOIN_TIMEOUT As Integer = 30000

    Public Overrides ReadOnly Property ItemNames() As String()
        Get
            ' The receive thread fills exactly these keys on each row it inserts.
            Return (New String() {"FromName", "Message", "Created"})
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "IRC"
        End Get
    End Property

    Protected Overrides Function _GetDialogCredentials() As System.Collections.Specialized.NameValueCollection
        Dim ret As New System.Collections.Specialized.NameValueCollection
        ' Gives a default nickname or channel a numeric suffix, such as "User" followed by a
        ' non-negative integer, when no setting is saved.
        Dim r As New Random

        ret("Server") = _GetSetting("Server", "localhost")
        ret("Port") = _GetSetting("Port", 6667)
        ret("Nickname") = _GetSetting("Nickname", "User" & r.Next)
        ret("Channel") = _GetSetting("Channel", "Chan" & r.Next)

        Return ret
    End Function

    Public Overrides Sub Connect()
        Try
            ' Tears down any previous socket and thread first, so only one receive thread reads at
            ' a time.
            If m_Connection IsNot Nothing Then
                _DisposeManaged()
            End If

            Dim c As System.Collections.Specialized.NameValueCollection = _GetDialogCredentials()

            ' A non-numeric port makes CInt throw; the catch below then sets Connect_Error and
            ' rethrows.
            Dim port As Integer = CInt(c("Port"))
            Dim server As String = c("Server")
            m_Channel = c("Channel")
            m_Nickname = c("Nickname")

            If String.IsNullOrEmpty(m_Nickname) Then
                Throw New vMixException("Nickname has not been configured")
            End If

            If String.IsNullOrEmpty(m_Channel) Then
                Throw New vMixException("Channel has not been configured")
            End If

            If String.IsNullOrEmpty(server) Then
                Throw New vMixException("Server has not been configured")
            End If

            ' For example "news" becomes "#news", and the prefixed name is what gets saved.
            If Not m_Channel.StartsWith("#") Then m_Channel = "#" & m_Channel

            ' Create connection
            m_Connection = New System.Net.Sockets.TcpClient(server, port)
            ' Started as soon as the socket opens, so the join timeout includes the server's
            ' registration time.
            m_ConnectionTimer = Stopwatch.StartNew()

            _Send("NICK " & m_Nickname)
            _Send("USER unknown localhost localhost :unknown")

            ' Marked connected before the receive thread starts, so that a refusal it reads, such as
            ' a nickname in use, is the status that stays.
            MyBase.Connect()

            ' Start receive thread
            m_ReceiveThread = New Thread(AddressOf _ReceiveThread)
            ' Runs until the stream ends, the exit flag is set or a nickname error is read.
            m_ReceiveThread.Start()

            ' Save settings
            _SetSetting("Port", port)
            ' Settings are saved only when every step above succeeded.
            _SetSetting("Nickname", m_Nickname)
            _SetSetting("Channel", m_Channel)
            _SetSetting("Server", server)

        Catch ex As Exception
            ' The original exception is rethrown so the caller still sees its cause.
            SetStatus(calneRelDataSourceStatus.Connect_Error)
            Throw
        End Try
    End Sub

    Public Overrides Sub Disconnect()
        _DisposeManaged()
    End Sub

    Private Sub _Send(ByVal command As String)
        ' Each IRC line must end in CRLF; ASCII encoding turns any non-ASCII character into "?".
        Dim data() As Byte = System.Text.Encoding.ASCII.GetBytes(command & vbCrLf)
        m_Connection.Client.Send(data)
    End Sub

    Public Overrides Sub Update()
        ' Checked only between a connect and the first JOIN line; after that the timer is ignored.
        If Not m_Joined AndAlso m_ConnectionTimer IsNot Nothing Then
            If m_ConnectionTimer.ElapsedMilliseconds > JOIN_TIMEOUT Then
                ' Throwing here skips the base Update for this call.
                SetStatus(calneRelDataSourceStatus.Update_Error)
                Throw New vMixException("Timeout joining IRC channel: " & m_Channel)
            End If
        End If

        MyBase.Update()

    End Sub

    Private Sub _ReceiveThread()
        Try
            ' Disposing the reader at loop exit also closes the network stream.
            Using sr As New StreamReader(m_Connection.GetStream)
                Do While Not m_ExitThread
                    Dim message As String = sr.ReadLine
                    ' Nothing means the server closed the stream.
                    If message Is Nothing Then Exit Do
                    Try
                        vMixMain.WriteLog(LogType.Data, message, "IRC")
                        ' For ":nick!user@host PRIVMSG #chan :hi there", host is "nick!user@host"
                        ' and elements are PRIVMSG, #chan, ":hi", there.
                        Dim host As String = _GetHost(message)
                        Dim elements() As String = _GetElements(message)
                        If elements.Length > 0 Then
                            Dim command As String = elements(0).ToUpper
                            If command = PING Then
                                ' Echoes the last element, so "PING :abc" is answered with "PONG
                                ' :abc".
                                _Send(PONG & " " & elements(elements.Length - 1))
                                ' JOIN is retried on PING, end of MOTD and PRIVMSG, since a server
                                ' may ignore a JOIN sent before registration completes.
                                If Not m_Joined Then _Join()

                            ElseIf command = RPL_ENDOFMOTD Then
                                If Not m_Joined Then _Join()

                            ElseIf command = JOIN Then
                                m_Joined = True
                                vMixMain.WriteLog(LogType.Info, "Joined Channel " & m_Channel, "IRC")
                            ElseIf command = PRIVMSG Then
                                If elements.Length >= 3 Then
                                    ' Takes the part before "!", so "nick!user@host" gives "nick".
                                    Dim fromName As String = host.Split("!"c)(0)
                                    ' Only messages sent to a channel become rows; messages sent
                                    ' directly to the nickname are skipped.
                                    If elements(1).StartsWith("#") Then
                                        If elements(2).StartsWith(":") Then
                                            ' Drops the colon that marks the start of the trailing
                                            ' text.
                                            elements(2) = elements(2).Substring(1)
                                        End If

                                        Dim s As New System.Text.StringBuilder
                                        ' Rejoins the split words with single spaces, for example
                                        ' ":hi" and "there" become "hi there".
                                        For i As Integer = 2 To elements.Length - 1
                                            s.Append(elements(i))
                                            If i <> elements.Length - 1 Then
                                                s.Append(" ")
                                            End If
                                        Next

                                        Dim msg As String = s.ToString

                                        ' ACTION message like /me
                                        If msg.StartsWith(Chr(1)) AndAlso msg.EndsWith(Chr(1)) Then
                                            ' Chr(1) & "ACTION waves" & Chr(1) becomes "ACTION
                                            ' waves" and then "waves".
                                            msg = msg.Substring(1, msg.Length - 2)
                                            If msg.Contains(" ") Then
                                                msg = msg.Substring(msg.IndexOf(" ") + 1)
                                            End If
                                        End If

                                        Dim dr As New vMixDataRow(Me, Guid.NewGuid.ToString)
                                        dr("FromName") = fromName
                                        dr("Message") = msg
                                        dr("Created") = Now
                                        ' Index 0 keeps the newest message first.
                                        Insert(0, dr)

                                    End If
                                End If
                                If Not m_Joined Then _Join()

                            ElseIf command = CStr(IRCERRORS.ERR_NICKCOLLISION) OrElse _
                                command = CStr(IRCERRORS.ERR_NICKNAMEINUSE) OrElse _
                                command = CStr(IRCERRORS.ERR_ERRONEUSNICKNAME) Then
                                ' Passes through the inner handler to the outer catch, which logs
                                ' it, sets Not_Connected and ends the thread.
                                Throw New vMixException("Could not use Nickname " & m_Nickname)

                            End If

                        End If
                    Catch ex As vMixException
                        ' Nickname errors end the loop; any other exception per line is only
                        ' logged and reading continues.
                        Throw
                    Catch ex As Exception
                        vMixMain.WriteError(ex, "IRC")
                    End Try


                Loop
            End Using
        Catch ex As Exception
            vMixMain.WriteError(ex, "IRC")
            ' Any failure of the loop itself, such as a socket error, leaves the source
            ' disconnected.
            SetStatus(calneRelDataSourceStatus.Not_Connected)
        End Try

    End Sub

    Private Sub _Join()
        _Send("JOIN " & m_Channel)
    End Sub

    ''' <summary>
    ''' Only three nickname codes are compared, each as its decimal text, for example 433 as "433".
    ''' </summary>
    Private Enum IRCERRORS
        ERR_NOSUCHNICK = 401
        ERR_NOSUCHSERVER = 402
        ERR_NOSUCHCHANNEL = 403
        ERR_CANNOTSENDTOCHAN = 404
        ERR_TOOMANYCHANNELS = 405
        ERR_WASNOSUCHNICK = 406
        ERR_TOOMANYTARGETS = 407
        ERR_NOORIGIN = 409
        ERR_NORECIPIENT = 411
        ERR_NO_TEXTTOSEND = 412
        ERR_NOTOPLEVEL = 413
        ERR_WILDTOPLEVEL = 414
        ERR_UNKNOWNCOMMAND = 421
        ERR_NOMOTD = 422
        ERR_NOADMININFO = 423
        ERR_FILEERROR = 424
        ERR_NONICKNAMEGIVEN = 431
        ERR_ERRONEUSNICKNAME = 432
        ERR_NICKNAMEINUSE = 433
        ERR_NICKCOLLISION = 436
        ERR_USERNOTINCHANNEL = 441
        ERR_NOTONCHANNEL = 442
        ERR_USERONCHANNEL = 443
        ERR_NOLOGIN = 444
    End Enum

    Private Function _GetHost(ByVal message As String) As String
        If message.StartsWith(":") Then
            ' Returns the text between the leading colon and the first space.
            Return message.Substring(1, message.IndexOf(" ") - 1)
        Else
            Return ""
        End If
    End Function

    Private Function _GetElements(ByVal message As String) As String()
        ' Strips the prefix so element 0 is the command or numeric reply.
        If message.StartsWith(":") Then message = message.Substring(message.IndexOf(" ") + 1)

        Return message.Split(" "c)
    End Function

    Protected Overrides Sub _DisposeManaged()
        ' Status is set first, even when no connection exists.
        SetStatus(calneRelDataSourceStatus.Not_Connected)
        If m_Connection IsNot Nothing Then
            Try
                ' Sets the flag, then closes the socket to unblock ReadLine, and waits up to 5
                ' seconds before aborting the thread.
                m_ExitThread = True
                m_Connection.Close()
                ' No thread was started when the connect failed before it.
                If m_ReceiveThread IsNot Nothing AndAlso Not m_ReceiveThread.Join(5000) Then
                    m_ReceiveThread.Abort()
                End If
                ' Resets state so the next Connect starts fresh and Update stops checking the
                ' timeout.
                m_Joined = False
                m_ConnectionTimer = Nothing
                m_Connection = Nothing
                m_ReceiveThread = Nothing
                m_ExitThread = False
            Catch ex As Exception
            End Try
        End If

        ' Base cleanup runs whether or not a connection existed.
        MyBase._DisposeManaged()
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Bitmap
        Get
            Return My.Resources.irc64
        End Get
    End Property
End Class

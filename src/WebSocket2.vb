' Wraps a ClientWebSocket so that callers connect and send text synchronously, while incoming text
' messages arrive as events. Connect blocks until the handshake ends, then OnSocketReady starts a
' receive loop. In that loop, each finished ReceiveAsync continues into ProcessReceive, which
' gathers fragments and calls BeginReceive again. m_Lock and m_Exiting are shared by the loop and
' Dispose, so no new receive starts once Dispose sets the flag.
Imports System.Net.WebSockets
Imports System.Threading

Public Class WebSocketEventArgs
    Inherits EventArgs
    Public Message As String
    Public Sub New(ByVal msg As String)
        Message = msg
    End Sub
End Class
Public Class WebSocket2
    Implements IDisposable

    Private m_WSClient As ClientWebSocket
    Private m_ConnectTask As Task
    Private m_ReceiveTask As Task(Of WebSocketReceiveResult)
    ''' <summary>
    ''' The array holds 65536 bytes, and each receive fills it from the start. The pieces of a
    ''' message are gathered in m_Message until its end, then decoded and delivered whole.
    ''' </summary>
    Private m_ReceiveBuffer As New ArraySegment(Of Byte)(New Byte(65535) {})
    Private m_Message As New IO.MemoryStream
    Private disposedValue As Boolean

    Public Event TextReceived(ByVal sender As Object, ByVal e As WebSocketEventArgs)
    Public Event SocketReady(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SocketClosed(ByVal sender As Object, ByVal e As EventArgs)

    Protected Sub OnTextReceived(ByVal msg As String)
        Dim e As New WebSocketEventArgs(msg)
        RaiseEvent TextReceived(Me, e)
    End Sub

    Protected Sub OnSocketReady()
        ' The loop starts before SocketReady is raised, so TextReceived can fire on another thread
        ' while SocketReady handlers still run.
        BeginReceive()
        RaiseEvent SocketReady(Me, EventArgs.Empty)
    End Sub

    Protected Sub OnSocketClosed()
        RaiseEvent SocketClosed(Me, EventArgs.Empty)
    End Sub

    Private m_Lock As New Object
    Private m_Exiting As Boolean = False

    Private m_URL As Uri

    Public Sub New(ByVal url As Uri)
        m_URL = url
        m_WSClient = New ClientWebSocket
    End Sub
    Public Sub Connect()
        m_ConnectTask = m_WSClient.ConnectAsync(m_URL, CancellationToken.None)
        ' Wait blocks the caller and rethrows a failed connect as an AggregateException.
        m_ConnectTask.Wait()
        If m_ConnectTask.IsCompleted Then
            OnSocketReady()
        ElseIf m_ConnectTask.IsFaulted Then
            Throw m_ConnectTask.Exception
        End If
    End Sub

    Private Sub BeginReceive()
        SyncLock m_Lock
            If m_Exiting Then
                Return
            End If
            ' Every receive writes into the same array from offset 0, so ProcessReceive copies the
            ' bytes out before the next receive starts.
            m_ReceiveTask = m_WSClient.ReceiveAsync(m_ReceiveBuffer, CancellationToken.None)

            ' The continuation runs whether the receive succeeded or faulted, and ProcessReceive
            ' handles both cases.
            m_ReceiveTask.ContinueWith(Sub()
                                           ProcessReceive()
                                       End Sub)
        End SyncLock

    End Sub

    Private Sub ProcessReceive()

        Try
            ' Events are raised here on a thread-pool thread, so Windows Forms handlers must
            ' marshal to the UI thread. TextReceived is raised after m_Lock is released, so a
            ' handler that waits for the UI thread cannot hold up Dispose.
            Dim msg As String = Nothing
            SyncLock m_Lock
                If m_Exiting Then
                    Return
                End If
                ' A faulted receive also counts as completed, so reading Result throws and control
                ' lands in the Catch.
                If m_ReceiveTask.IsCompleted Then
                    Dim rs As WebSocketReceiveResult = m_ReceiveTask.Result
                    ' Frames that are not text are ignored here and the loop simply carries on.
                    If rs.MessageType = WebSocketMessageType.Text Then
                        Dim recdBytes As Byte() = m_ReceiveBuffer.Array
                        m_Message.Write(recdBytes, 0, rs.Count)
                        ' For example, a 100000-byte message read as 65536 then 34464 bytes has
                        ' EndOfMessage False on the first pass, so only the second pass decodes
                        ' all 100000 bytes and empties the stream.
                        If rs.EndOfMessage Then
                            msg = System.Text.Encoding.UTF8.GetString(m_Message.ToArray())
                            m_Message.SetLength(0)
                        End If
                    End If
                Else
                    OnSocketClosed()
                End If
            End SyncLock
            If msg IsNot Nothing Then OnTextReceived(msg)

            ' Go back for more
            BeginReceive()
        Catch ex As Exception
            ' The loop stops after a failure, because BeginReceive is not reached again.
            OnSocketClosed()
        End Try
    End Sub

    Public Sub SendTextFrame(ByVal message As String)
        Dim sendBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(message)
        ' The whole string is sent as one final text frame, and Wait blocks until it is sent.
        Dim t As Task = m_WSClient.SendAsync(New ArraySegment(Of Byte)(sendBytes), WebSocketMessageType.Text, True, CancellationToken.None)
        t.Wait()
        If t.IsFaulted Then
            Throw New Exception("Unable to send TextFrame: " & t.Exception.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Waits for the task and discards any failure, so Dispose can then dispose it without
    ''' throwing.
    ''' </summary>
    Private Sub CompleteTask(ByVal t As Task)

        Try
            t.Wait()
        Catch ex As Exception

        End Try

    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ' dispose managed state (managed objects).
                Try
                    SyncLock m_Lock
                        ' The flag is set under the lock, so a ProcessReceive or BeginReceive that
                        ' runs later returns without touching the client set to Nothing below.
                        m_Exiting = True
                        If m_WSClient IsNot Nothing Then
                            m_WSClient.Dispose()
                            m_WSClient = Nothing
                        End If
                        If m_ConnectTask IsNot Nothing Then
                            CompleteTask(m_ConnectTask)
                            m_ConnectTask.Dispose()
                            m_ConnectTask = Nothing
                        End If
                        If m_ReceiveTask IsNot Nothing Then
                            CompleteTask(m_ReceiveTask)
                            m_ReceiveTask.Dispose()
                            m_ReceiveTask = Nothing
                        End If
                    End SyncLock
                Catch ex As Exception
                    ' we are being killed
                End Try

            End If

            ' The flag is set even when disposing is False, so any later call does nothing.
            disposedValue = True
        End If
    End Sub

    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

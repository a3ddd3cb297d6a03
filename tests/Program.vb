Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The program as it starts: frmmain shown on a UI thread of its own, which loads the data
''' sources, the saved queue, the web server and the timers. Tests that use it run one at a time.
''' </summary>
<CollectionDefinition("Program", DisableParallelization:=True)>
Public Class Program

    Public Shared Main As frmmain

    Public Shared Sub Load()
        If Main IsNot Nothing Then Return
        ' Every run starts from the default settings, whatever an earlier run saved (Mono's Reset
        ' keeps them).
        Dim settings = Global.lanviNix.My.MySettings.Default
        For Each p As System.Configuration.SettingsProperty In settings.Properties
            settings(p.Name) = System.ComponentModel.TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(p.DefaultValue)
        Next
        settings.Save()
        Dim shown As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                Main = New frmmain
                                AddHandler Main.Shown, Sub() shown.Set()
                                Application.Run(Main)
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        shown.WaitOne(30000)
    End Sub

    Public Shared Function OnUI(Of T)(f As Func(Of T)) As T
        Return Main.Invoke(f)
    End Function

    Public Shared Sub OnUI(a As Action)
        Main.Invoke(a)
    End Sub

    ''' <summary>
    ''' Checks the condition on the UI thread until it holds, for up to 20 s.
    ''' </summary>
    Public Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until OnUI(condition)
            If sw.Elapsed.TotalSeconds > 20 Then Assert.True(False, "Timed out")
            Thread.Sleep(200)
        Loop
    End Sub

    ''' <summary>
    ''' Opens a modal dialog on the UI thread as a click does, and returns it once it shows.
    ''' </summary>
    Public Shared Function Dialog(Of T As Form)(open As Action) As T
        Dim before As List(Of T) = OnUI(Function() Application.OpenForms.OfType(Of T).ToList())
        Main.BeginInvoke(open)
        Dim f As T = Nothing
        WaitFor(Function()
                    f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(o) o.Visible And Not before.Contains(o))
                    Return f IsNot Nothing
                End Function)
        Return f
    End Function

    ''' <summary>
    ''' The widget of a data source in the main window.
    ''' </summary>
    Public Shared Function Source(name As String) As vMixDataSource
        Load()
        Return vMixMain.GetDataSource(name)
    End Function

    Public Shared Function Widget(name As String) As DataSourceWidget
        Load()
        Dim field As Reflection.FieldInfo = GetType(DataSourceWidget).GetField("_m_DataSource", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return OnUI(Function() Main.fDataSources.Controls.OfType(Of DataSourceWidget).First(Function(w) CType(field.GetValue(w), vMixDataSource).Name = name))
    End Function

    ''' <summary>
    ''' Calls the online services stand-in's control.
    ''' </summary>
    Public Shared Sub Services(pathAndQuery As String)
        Using c As New Net.WebClient
            c.DownloadString("http://127.0.0.1:7443" & pathAndQuery)
        End Using
    End Sub

    ''' <summary>
    ''' The text of the message box that shows, and closes it.
    ''' </summary>
    Public Shared Function MessageBoxText(open As Action) As String
        ' Mono's message box draws its text; the form keeps it in a field.
        Dim box As Form = Dialog(Of Form)(open)
        Dim text As String = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
        OnUI(Sub() box.Close())
        Return text
    End Function

    ''' <summary>
    ''' Calls the host stand-in's control.
    ''' </summary>
    Public Shared Function Host(pathAndQuery As String) As String
        Using c As New Net.WebClient
            Return c.DownloadString("http://127.0.0.1:8088" & pathAndQuery)
        End Using
    End Function

    ''' <summary>
    ''' The Demo source switched on as its widget does it, with one new row.
    ''' </summary>
    Public Shared Function Demo() As vMixDataSource
        Load()
        Dim d As vMixDataSource = vMixMain.GetDataSource("Demo")
        SyncLock d
            If Not d.IsConnected Then d.Connect()
            d.Update()
        End SyncLock
        Return d
    End Function

End Class

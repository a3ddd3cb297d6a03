''' <summary>
''' The program's shared state, loaded once as frmmain loads it: the data sources, then the saved
''' queue. Tests that use it run one at a time.
''' </summary>
<CollectionDefinition("Program", DisableParallelization:=True)>
Public Class Program

    Private Shared m_Loaded As Boolean

    Public Shared Sub Load()
        If m_Loaded Then Return
        m_Loaded = True
        vMixMain.LoadDataSources()
        vMixMain.LoadQueue()
    End Sub

    ''' <summary>
    ''' The Demo source switched on as its widget does it, with one new row.
    ''' </summary>
    Public Shared Function Demo() As vMixDataSource
        Load()
        Dim d As vMixDataSource = vMixMain.GetDataSource("Demo")
        If Not d.IsConnected Then d.Connect()
        d.Update()
        Return d
    End Function

End Class

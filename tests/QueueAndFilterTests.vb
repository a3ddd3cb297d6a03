''' <summary>
''' Checks the saved queue and the web filter against the shared Demo source. One test queues a row
''' by ID, saves, clears and reloads the queue, expecting a new row object with the same ID, source,
''' items and a Date-typed Created. The other checks that a case-insensitive wildcard pattern
''' matches any item of a row and that "*" returns every row.
''' </summary>
<Collection("Program")>
Public Class QueueAndFilterTests

    <Fact>
    Public Sub QueuedRowIsSavedAndLoadedWithItsItemsAndDate()
        Dim row As vMixDataRow = Program.Demo().Items(0)
        vMixMain.ClearQueue()
        vMixMain.AddToQueue(row.ID)
        vMixMain.SaveQueue()
        vMixMain.ClearQueue()
        Assert.Empty(vMixMain.GetAllData(True))

        vMixMain.LoadQueue()
        Dim back As vMixDataRow = vMixMain.GetAllData(True).Single()
        Assert.NotSame(row, back)
        Assert.Equal(row.ID, back.ID)
        Assert.Same(row.Source, back.Source)
        Assert.Equal(row("FromName"), back("FromName"))
        Assert.Equal(row("Photo"), back("Photo"))
        Assert.IsType(Of Date)(back("Created"))
        Assert.Equal(CDate(row("Created")), CDate(back("Created")))
        vMixMain.ClearQueue()
    End Sub

    <Fact>
    Public Sub WebFilterMatchesAnyItemWhateverItsCase()
        Dim older As vMixDataRow = Program.Demo().Items(0)
        ' Each Demo call adds one row, and Items(0) is the newest, so this row is newer than the
        ' one above.
        Dim newest As vMixDataRow = Program.Demo().Items(0)

        Dim found As vMixDataRow() = vMixMain.GetAllDataFiltered("*" & newest("FromName").ToString().ToUpper() & "*", False)
        Assert.Contains(newest, found)
        Assert.DoesNotContain(older, found)
        Assert.Contains(older, vMixMain.GetAllDataFiltered("*LOREM IPSUM*", False))
        Assert.Empty(vMixMain.GetAllDataFiltered("*no such words*", False))
        Assert.Equal(vMixMain.GetAllData(False).Count, vMixMain.GetAllDataFiltered("*", False).Length)
    End Sub

End Class

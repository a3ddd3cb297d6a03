''' <summary>
''' Loads the comment database from the program's resources and checks AffirmatronSource against it:
''' random draws must respect the unhinged filter, and a comment's picture must be found by its file
''' name and begin with the JPEG start bytes.
''' </summary>
Public Class AffirmatronTests

    Private Function Draw(filter As AffirmatronFilterType) As List(Of AffirmatronComment)
        Dim source As New AffirmatronSource(Global.lanviNix.My.Resources.database)
        ' All sixty draws share one source and its Random, so each list is a sample; an empty
        ' filtered list would make GetRandomEntry throw, because Next(0) returns 0 and index 0
        ' does not exist.
        Return Enumerable.Range(0, 60).Select(Function(i) source.GetRandomEntry(filter)).ToList()
    End Function

    <Fact>
    Public Sub FilterChoosesUnhingedCommentsOnlyAllButThemOrAll()
        Assert.All(Draw(AffirmatronFilterType.ShowOnlyUnhinged), Sub(c) Assert.True(c.Unhinged))
        Assert.All(Draw(AffirmatronFilterType.ShowEverythingExceptUnhinged), Sub(c) Assert.False(c.Unhinged))
        Dim all As List(Of AffirmatronComment) = Draw(AffirmatronFilterType.ShowAll)
        Assert.Contains(all, Function(c) c.Unhinged)
        Assert.Contains(all, Function(c) Not c.Unhinged)
    End Sub

    <Fact>
    Public Sub PicturesAreFoundByTheirFileNameAndNothingOtherwise()
        Dim source As New AffirmatronSource(Global.lanviNix.My.Resources.database)
        Dim c As AffirmatronComment = source.GetRandomEntry(AffirmatronFilterType.ShowAll)
        Dim jpeg As Byte() = source.GetJpegByFilename(c.ImageFilename)
        Assert.Equal(New Byte() {&HFF, &HD8}, jpeg.Take(2).ToArray())
        Assert.Null(source.GetJpegByFilename("nobody"))
    End Sub

End Class

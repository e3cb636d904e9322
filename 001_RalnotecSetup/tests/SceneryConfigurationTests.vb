Public Class SceneryConfigurationTests

    Private Shared Function LoadStandIn() As SceneryConfiguration
        Dim iConfiguration As New SceneryConfiguration
        iConfiguration.Load(Path.Combine(Application.StartupPath, "fsx", "scenery.cfg"))
        Return iConfiguration
    End Function

    Private Shared Function Layers(pConfiguration As SceneryConfiguration) As String
        Return String.Join(",", {"Default Terrain", "Default Scenery", "Addon Scenery", "New"}.Select(Function(t) If(pConfiguration.GetArea(t) Is Nothing, "-", CStr(pConfiguration.GetArea(t).Layer))))
    End Function

    Private Shared Function NewArea() As SceneryConfigurationArea
        Return New SceneryConfigurationArea With {.Title = "New"}
    End Function

    <Fact>
    Public Sub Load_ReadsGeneralAndAreas()
        Dim iConfiguration = LoadStandIn()

        Assert.Equal("FS World Scenery", iConfiguration.Title)
        Assert.True(iConfiguration.CleanOnExit)
        Assert.Equal("1,2,3,-", Layers(iConfiguration))
        ' This title lookup ignores case.
        With iConfiguration.GetArea("default scenery")
            Assert.Equal(2, .AreaNumber)
            Assert.Equal("Scenery\BASE", .Local)
            Assert.True(.IsRequired)
        End With
    End Sub

    <Fact>
    Public Sub InsertByLayerNumber_ShiftsTheLayersAbove()
        Dim iAfter = LoadStandIn()
        ' After layer 1, New takes layer 2 and the two areas above it move from 2 and 3 to 3 and
        ' 4.
        iAfter.InsertAreaAfterLayer(NewArea(), 1)
        Assert.Equal("1,3,4,2", Layers(iAfter))

        Dim iBefore = LoadStandIn()
        ' Before layer 3, New takes layer 3 and Addon Scenery moves up to 4.
        iBefore.InsertAreaBeforeLayer(NewArea(), 3)
        Assert.Equal("1,2,4,3", Layers(iBefore))
    End Sub

    <Theory>
    <InlineData("Default*", "1,3,4,2")>
    <InlineData("*Scenery", "1,2,4,3")>
    <InlineData("*fault Sc*", "1,2,4,3")>
    <InlineData("Addon Scenery", "1,2,3,4")>
    Public Sub InsertAfterLayerTitle_MatchesThePatternAndTakesTheFirstHit(pPattern As String, pExpected As String)
        Dim iConfiguration = LoadStandIn()
        ' *Scenery matches both Default Scenery and Addon Scenery; the first hit, Default Scenery
        ' at layer 2, is taken, so New lands at 3.
        iConfiguration.InsertAreaAfterLayer(NewArea(), pPattern)
        Assert.Equal(pExpected, Layers(iConfiguration))
    End Sub

    <Fact>
    Public Sub InsertBeforeLayerTitle_TakesTheMatchedLayerAndRefusesAnUnknownTitle()
        Dim iConfiguration = LoadStandIn()
        ' Inserting before the match at layer 2 gives New layer 2 and shifts the others to 3 and
        ' 4.
        iConfiguration.InsertAreaBeforeLayer(NewArea(), "*Scenery")
        Assert.Equal("1,3,4,2", Layers(iConfiguration))

        ' Unlike GetArea, this pattern match is case-sensitive, so default* finds nothing and
        ' throws.
        Dim iError = Assert.Throws(Of Exception)(Sub() iConfiguration.InsertAreaBeforeLayer(NewArea(), "default*"))
        Assert.Contains("'default*' was not found", iError.Message)
        Assert.Throws(Of Exception)(Sub() iConfiguration.InsertAreaAfterLayer(NewArea(), "Nothing"))
    End Sub

    <Fact>
    Public Sub RemoveArea_ClosesTheLayerGapAndNormalizeRenumbers()
        Dim iConfiguration = LoadStandIn()
        ' RemoveArea matches the exact case, so the lowercase title removes nothing. The exact
        ' title removes layer 1, and the remaining areas close the gap to 1 and 2.
        iConfiguration.RemoveArea("default terrain")
        Assert.Equal("1,2,3,-", Layers(iConfiguration))

        iConfiguration.RemoveArea("Default Terrain")
        Assert.Equal("-,1,2,-", Layers(iConfiguration))

        iConfiguration.InsertAreaAfterLayer(NewArea(), 10)
        ' New goes in after layer 10, then Normalize(5) renumbers the layers consecutively from 5
        ' and also sets New's area number to 7.
        iConfiguration.Normalize(5)
        Assert.Equal("-,5,6,7", Layers(iConfiguration))
        Assert.Equal(7, iConfiguration.GetArea("New").AreaNumber)
    End Sub

    <Fact>
    Public Sub Save_WritesSortedOrUnsortedAndLoadsBack()
        Dim iConfiguration = LoadStandIn()
        Dim iFile = Path.GetTempFileName()
        ' Inserting before layer 1 gives New layer 1 and Area.001, and the existing areas each
        ' move up one area number.
        iConfiguration.InsertAreaBeforeLayer(New SceneryConfigurationArea With {.Title = "New", .Local = "x\y", .IsActive = True}, 1)

        ' Unsorted output keeps list order, so Area.002 comes first and New comes last.
        iConfiguration.Save(iFile, False)
        Dim iUnsorted = File.ReadAllText(iFile)
        Assert.StartsWith("[General]" & vbCrLf & "Title=FS World Scenery" & vbCrLf & "Description=FS World Scenery" & vbCrLf & "Clean_on_Exit=TRUE" & vbCrLf & vbCrLf & "[Area.002]", iUnsorted)
        Assert.EndsWith("[Area.001]" & vbCrLf & "Title=New" & vbCrLf & "Layer=1" & vbCrLf & "Active=TRUE" & vbCrLf & "Required=FALSE" & vbCrLf & "Local=x\y", iUnsorted)

        iConfiguration.Save(iFile, True)
        Assert.True(File.ReadAllText(iFile).IndexOf("[Area.001]") < File.ReadAllText(iFile).IndexOf("[Area.002]"))

        Dim iLoaded As New SceneryConfiguration
        iLoaded.Load(iFile)
        Assert.Equal("2,3,4,1", Layers(iLoaded))
        Assert.Equal(4, iLoaded.GetArea("Addon Scenery").AreaNumber)
        File.Delete(iFile)
    End Sub

End Class

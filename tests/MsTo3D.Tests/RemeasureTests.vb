Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Each test loads the shared layer description, sets the dock window's controls by name, clicks
''' Apply and reads a feature's M values back as one space-separated string, vertex by vertex across
''' all its parts.
''' </summary>
Public Class RemeasureTests
    ''' <summary>Feature 1: (0,0,0) (3,4,0) (3,4,12) | (6,8,0) (9,12,0), in meters; the gap between parts is 5 in 2D and 13 in 3D.</summary>
    Private Shared ReadOnly Lines As String() = {
        "workspace w remote 15", "workspace o remote 15",
        "layer ZM w polyline ZM projected Meter Meter versioned where OBJECTID < 3",
        "feature 1 selected 0 0 0 0, 3 4 0 0, 3 4 12 0 | 6 8 0 0, 9 12 0 0",
        "feature 2 0 0 0 0, 0 10 0 0", "feature 3 0 0 0 0, 0 10 0 0",
        "layer Other o polyline ZM projected Meter Meter versioned", "feature 1 0 0 0 0, 1 0 0 0"}

    ''' <summary>
    ''' Segments measure 5, 0 and 5 in 2D and 5, 12 and 5 in 3D. Kept gaps add 5 or 13 before the
    ''' second part, so 3D with gaps reaches 17 + 13 = 30. Without direction the measures count back
    ''' from the last vertex, giving 35 30 18 5 0. The last row is the first row times 2 plus 100.
    ''' </summary>
    <Theory>
    <InlineData(True, True, True, "1", "0", "0 5 17 17 22")>
    <InlineData(True, False, True, "1", "0", "0 5 17 30 35")>
    <InlineData(False, True, True, "1", "0", "0 5 5 5 10")>
    <InlineData(False, False, True, "1", "0", "0 5 5 10 15")>
    <InlineData(True, True, False, "1", "0", "22 17 5 5 0")>
    <InlineData(True, False, False, "1", "0", "35 30 18 5 0")>
    <InlineData(False, False, False, "1", "0", "15 10 10 5 0")>
    <InlineData(True, True, True, "2", "100", "100 110 134 134 144")>
    Public Sub ApplyMeasuresTheSelectedLines(ByVal lengths3D As Boolean, ByVal ignoreGaps As Boolean, ByVal withDirection As Boolean,
                                             ByVal multiplier As String, ByVal offset As String, ByVal expected As String)
        Host.Load(Lines)
        ' Unchecking rb2D selects 3D lengths, and the operation name asserted below follows the
        ' same choice.
        Host.Find("rb2D").Checked = Not lengths3D
        Host.Find("cbxIgnoreGaps").Checked = ignoreGaps
        Host.Find("cbxWDir").Checked = withDirection
        Host.Find("tbxMultiply").Text = multiplier
        Host.Find("tbxOffset").Text = offset
        Host.Find("btnApply").PerformClick()
        Assert.Equal(expected, Host.Ms("ZM", 1))
        ' Feature 2 is not selected, so it must keep its zero measures.
        Assert.Equal("0 0", Host.Ms("ZM", 2))
        Assert.Equal(If(lengths3D, "3", "2") & "D Lengths Remeasure", Host.App.Editor.Operations.Last())
        Assert.Equal("1 Polylines Remeasured.", Host.App.MainWindow.Status.Text)
    End Sub

    <Fact>
    Public Sub AllFeaturesFollowTheDefinitionQueryInANewEditSession()
        Host.Load(Lines)
        ' With cbxSelected off, the run covers every feature passing the layer's OBJECTID < 3
        ' filter. Feature 2 gets 0 10 and feature 3 keeps 0 0. No editing was started beforehand,
        ' so Apply itself has to open the session on the layer's workspace.
        Host.Find("cbxSelected").Checked = False
        Host.Find("btnApply").PerformClick()
        Assert.Equal({"0 5 17 17 22", "0 10", "0 0"}, {Host.Ms("ZM", 1), Host.Ms("ZM", 2), Host.Ms("ZM", 3)})
        Assert.Same(CType(Host.Layer("ZM").FeatureClass, IDataset).Workspace, Host.App.Editor.EditWorkspace)
        Assert.Equal("2 Polylines Remeasured.", Host.App.MainWindow.Status.Text)
    End Sub

    <Fact>
    Public Sub CancelPutsBackEveryFeatureOfTheRun()
        ' Four hundred selected features, each a single segment of length 5, all start with M
        ' values of 0.
        Host.Load({"workspace w remote 15", "layer ZM w polyline ZM projected Meter Meter versioned"}.Concat(
                  Enumerable.Range(1, 400).Select(Function(i) "feature " & i & " selected 0 0 0 0, 3 4 0 0")).ToArray())
        Dim zm As FeatureClass = Host.Layer("ZM").FeatureClass
        ' This edit runs in its own operation before the run and sets feature 1's first M to 7.
        ' Cancelling must undo only the run's changes and leave this earlier edit in place.
        Host.App.Editor.StartEditing(zm.Workspace)
        Host.App.Editor.StartOperation()
        zm.Table.Rows(0)("SHAPE").Parts(0)(0).M = 7
        Host.App.Editor.StopOperation("Edit")
        ' The single Cancel answer goes to the one "Remeasuring..." prompt. Afterwards no feature
        ' holds run measures, which would read 0 5, and the status does not report all 400.
        Using dialogs As New Dialogs("Cancel")
            Host.Find("btnApply").PerformClick()
            Assert.Equal({"Remeasuring..."}, dialogs.Messages)
        End Using
        Assert.NotEqual("400 Polylines Remeasured.", Host.App.MainWindow.Status.Text)
        Assert.Equal("7 0", Host.Ms("ZM", 1))
        Assert.All(Enumerable.Range(2, 399), Sub(i) Assert.Equal("0 0", Host.Ms("ZM", i)))
    End Sub

    ''' <summary>
    ''' Answers go, in order, to the prompts raised when another workspace is already being edited.
    ''' No changes nothing. Yes switches at once when the other workspace has no edits. When it has
    ''' edits, a second prompt either keeps them (Yes, M stays 7) or drops them (No, M back to 0).
    ''' Cancel leaves the other workspace in edit with nothing remeasured.
    ''' </summary>
    <Theory>
    <InlineData("No", False, False, "0 0", "0 0 0 0 0")>
    <InlineData("Yes", False, True, "0 0", "0 5 17 17 22")>
    <InlineData("Yes Yes", True, True, "7 0", "0 5 17 17 22")>
    <InlineData("Yes No", True, True, "0 0", "0 5 17 17 22")>
    <InlineData("Yes Cancel", True, False, "7 0", "0 0 0 0 0")>
    Public Sub EditingAnotherWorkspaceAsksFirst(ByVal answers As String, ByVal otherHasEdits As Boolean, ByVal switched As Boolean,
                                                ByVal expectedOther As String, ByVal expected As String)
        Host.Load(Lines)
        Dim other As FeatureClass = Host.Layer("Other").FeatureClass
        Host.App.Editor.StartEditing(other.Workspace)
        If otherHasEdits Then
            Host.App.Editor.StartOperation()
            other.Table.Rows(0)("SHAPE").Parts(0)(0).M = 7
            Host.App.Editor.StopOperation("Edit")
        End If
        Using dialogs As New Dialogs(answers.Split(" "c))
            Host.Find("btnApply").PerformClick()
            ' One prompt must appear per scripted answer, so a missing or extra prompt fails here.
            Assert.Equal(answers.Split(" "c).Length, dialogs.Messages.Count)
        End Using
        Assert.Same(If(switched, CType(Host.Layer("ZM").FeatureClass, IDataset).Workspace, other.Workspace), Host.App.Editor.EditWorkspace)
        Assert.Equal(expectedOther, Host.Ms("Other", 1))
        Assert.Equal(expected, Host.Ms("ZM", 1))
    End Sub
End Class

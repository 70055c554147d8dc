Imports System.IO
Imports Xunit

Public Class ShowSelectionTests
    <Fact>
    Public Sub ShowSelectionButtonShowsTheSelectedElementsThroughTheBridge()
        Dim output = RunHost(Copy(), "Show Selection")
        Assert.Contains("Showing elements: Duplex Receptacle [51]", output)
        Assert.Contains("Show Selection: Succeeded", output)
    End Sub

    <Fact>
    Public Sub ShowSelectionWithNothingSelectedSaysSo()
        Dim model = Copy()
        File.WriteAllText(model, File.ReadAllText(model).Replace(" selected=""true""", ""))
        Dim output = RunHost(model, "Show Selection")
        Assert.Contains("[Select Elements] No elements selected.", output)
    End Sub
End Class

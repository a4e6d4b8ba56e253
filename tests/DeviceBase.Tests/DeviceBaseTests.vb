Imports Sellator
Imports Xunit

Public Class DeviceBaseTests

    <Fact>
    Public Sub CentralLogKeepsAtMostOneMoreThanItsCapAndFiltersBySeverity()
        For i = 1 To 1100
            CentralLog.Log(CentralLog.eSeverity.Low, CentralLog.eCategory.Hardware, "entry " & i)
        Next
        CentralLog.Log(CentralLog.eSeverity.High, CentralLog.eCategory.Operation, "last")
        Dim all = CentralLog.MemoryLog.GetAllLogs(CentralLog.eSeverity.Low)
        ' 1,100 low entries and one high entry go in, and 1,001 come back at Low with the high one
        ' last, so the log holds one more than a cap of 1,000.
        Assert.Equal(1001, all.Count)
        Assert.Contains("last", all(all.Count - 1))
        Assert.Single(CentralLog.MemoryLog.GetSpecificLogs(CentralLog.eSeverity.High, CentralLog.eCategory.Operation))
    End Sub

End Class

Public Class Module1Test

    <Fact()> _
    Public Sub MainPrintsErrorOrStatistics()
        Dim output As New IO.StringWriter
        Console.SetOut(output)
        Console.SetIn(New IO.StringReader(""))
        ClientStats.Module1.Main()
        Assert.Contains("SNI_ERROR_40", output.ToString())
        Assert.Contains("at ClientStats.Module1.Main", output.ToString())

        SqlClient.SqlConnection.ClearAllPools()
        output.GetStringBuilder().Clear()
        Task.Run(AddressOf SqlServer.Main)
        Threading.Thread.Sleep(1000)
        ClientStats.Module1.Main()
        Assert.Contains("ServerRoundtrips : 1", output.ToString())
        Assert.Contains("UnpreparedExecs : 1", output.ToString())
    End Sub

End Class

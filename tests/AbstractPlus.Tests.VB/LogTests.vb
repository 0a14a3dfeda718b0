Imports AbstractPlus.Logger

Public Class LogTests

    <Fact>
    Public Sub WriteAppendsToTheLogFileAsTheProgramCallsIt()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "System", "AbstractPlus_System_Log.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Log.LogFilePath = file
        Log.Reset()
        Log.Write("AbstractPlus\Splash", "Loading Splash Screen", True)
        Log.Write("Initializing DataCard", True, False)
        Dim text As String = IO.File.ReadAllText(file)
        Assert.Contains("AbstractPlus\Splash", text)
        Assert.Contains("Loading Splash Screen", text)
        Assert.Contains("Initializing DataCard", text)
    End Sub

    <Fact>
    Public Sub ResetEmptiesTheLogAndAPlainMessageWaitsForDebugMode()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        Log.LogFilePath = file
        Log.Write("x", "an error", True)
        Log.Reset()
        Log.Write("x", "only in debug mode", False)
        Assert.Equal("", IO.File.ReadAllText(file))
    End Sub

End Class

Public Class Module1Tests

    ' a bench with other values than the default one, on the channels that Module1 closes
    Private Shared ReadOnly Bench As String() = {
        "IDN Test Maker,34410T,SN42,9.87-test",
        "3019,3911 DCVoltage 2.5",
        "3041,3931 DCCurrent 0.042",
        "3019,3911 Frequency 60",
        "3005,3911 Resistance 5000",
        "3005,3025,3911,3922 ResistanceFourWire 4990.5"}

    ' run the program as its users do on a bench file with these lines, answer Enter and
    ' return what it prints
    Private Shared Function Run(benchLines As String()) As String
        Dim benchFile = Path.GetTempFileName()
        File.WriteAllLines(benchFile, benchLines)
        Environment.SetEnvironmentVariable("SIMULATED_BENCH", benchFile)
        CultureInfo.CurrentCulture = CultureInfo.InvariantCulture
        Dim output As New StringWriter
        Console.SetOut(output)
        Console.SetIn(New StringReader(vbLf))
        Try
            Module1.Main()
        Finally
            Environment.SetEnvironmentVariable("SIMULATED_BENCH", Nothing)
            File.Delete(benchFile)
        End Try
        Return output.ToString()
    End Function

    ' one case a job: each reading comes from the bench signal on the path that it closes
    <Theory>
    <InlineData("  Driver Initialized")>
    <InlineData("Model:       34410T")>
    <InlineData("FirmwareRev: 9.87-test")>
    <InlineData("Raw DC Volts measurement: 2.5 Volts")>
    <InlineData("DC Volts measurement after Null operation: 0 Volts")>
    <InlineData("DC Current measurement: 0.042 Amps")>
    <InlineData("Frequency measurement: 60 Hz")>
    <InlineData("2-Wire Resistance measurement: 5000 Ohms")>
    <InlineData("4-Wire Resistance measurement: 4990.5 Ohms")>
    <InlineData("10 KOhm Thermistor measurement: 41.34")>
    Public Sub PrintsEachReadingOfTheBench(expectedLine As String)
        Assert.Contains(expectedLine, Run(Bench))
    End Sub

    ' a whole run opens every channel that it closed, the 4-wire sense channel too
    <Fact>
    Public Sub OpensEveryChannelItClosed()
        Run(Bench)
        Assert.Empty(Agilent.Wiring.ClosedChannels)
    End Sub

    ' a failing step prints its message, skips the readings and still closes and ends
    <Fact>
    Public Sub FailurePrintsMessageAndSkipsTheRest()
        Dim output = Run({Bench(0), "3019,3911 DCVoltage"})
        Assert.Contains("line 2 ""3019,3911 DCVoltage""", output)
        Assert.DoesNotContain("measurement:", output)
        Assert.EndsWith("Done - Press Enter to Exit" & vbLf, output)
    End Sub

End Class

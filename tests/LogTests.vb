''' <summary>
''' Checks AddLine's log format and its rollover. Each test starts with no log file, because the
''' constructor calls Reset.
''' </summary>
<Collection("Program")>
Public Class LogTests
    Private ReadOnly oProgram As ProgramFixture

    Public Sub New(oFixture As ProgramFixture)
        oProgram = oFixture
        oProgram.Reset()
    End Sub

    <Fact>
    Public Sub LineCarriesItsTypeAndMonthDayYearWithoutLeadingZeros()
        WorkingCode.AddLine("A warning", 2)

        Dim sLine As String = oProgram.Log().TrimEnd()
        Assert.StartsWith("<![LOG[A warning]LOG]!><time=""", sLine)
        Assert.Contains(" date=""" & Today.Month & "-" & Today.Day & "-" & Today.Year & """ ", sLine)
        Assert.Contains(" type=""2"" ", sLine)
    End Sub

    <Fact>
    Public Sub LogPastTheLimitIsMovedAsideAndTheNextLineStartsANewOne()
        ' Two million characters is past the log's limit. The next AddLine still writes its line
        ' into the old file, then moves that file to the .lo_ name, and the following line starts
        ' a new one-line log.
        File.WriteAllText(ProgramFixture.LogFile, New String("x"c, 2000000))

        WorkingCode.AddLine("Over the limit", 1)
        Assert.False(File.Exists(ProgramFixture.LogFile))
        WorkingCode.AddLine("New log", 1)

        Assert.Contains("Over the limit", File.ReadAllText(Path.ChangeExtension(ProgramFixture.LogFile, ".lo_")))
        Assert.StartsWith("<![LOG[New log]LOG]!>", oProgram.Log())
        Assert.Single(File.ReadAllLines(ProgramFixture.LogFile))
    End Sub
End Class

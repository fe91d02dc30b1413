''' <summary>
''' Runs WorkingCode.Main against different registry states and checks what happens. The checks
''' cover which modal forms appear, how many products are counted, whether a key is sent to the SOAP
''' service, and what is logged or written back to the registry. Start wraps Main in a ModalCloser
''' so that any dialog Main opens is closed and its text returned.
''' </summary>
<Collection("Program")>
Public Class StartTests
    Private ReadOnly oProgram As ProgramFixture

    Public Sub New(oFixture As ProgramFixture)
        oProgram = oFixture
        oProgram.Reset()
    End Sub

    Private Function Start() As List(Of String)
        Using oCloser As New ModalCloser()
            ' Main returns only once the modal forms it opens are closed, which the closer's timer
            ' does.
            WorkingCode.Main()
            Return oCloser.Shown
        End Using
    End Function

    <Fact>
    Public Sub StartWithNoProductKeyLogsIntroAndShowsImportForm()
        Dim lShown = Start()

        ' With no stored key, only the import form opens, and it is recorded by its window title.
        Assert.Equal({"Ralrato License Information"}, lShown)
        Assert.Contains("<![LOG[Ralrato Licensing Input]LOG]!>", oProgram.Log())
        Assert.Contains("<![LOG[Version: 1.0.0.0]LOG]!>", oProgram.Log())
    End Sub

    <Fact>
    Public Sub StartWithOneProductKeySendsItAndWritesNoOtherKeyOnRefusal()
        oProgram.PutKey("Ralrato Reporting", "ONE-KEY")

        ' With one product key, the refusal shows no dialog.
        Assert.Empty(Start())

        Assert.Equal(1, WorkingCode.giNumProductsInstalled)
        Assert.Contains("ONE-KEY", oProgram.KeysReceived("ONE-KEY"))
        Assert.Contains("Sending LK to WebService", oProgram.Log())
        Assert.DoesNotContain("Error in CheckProductsInstalled", oProgram.Log())
        ' A refused key must not be copied to the other product's subkey.
        Assert.Null(Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting"))
    End Sub

    <Fact>
    Public Sub StartWithBothProductKeysSendsNothing()
        oProgram.PutKey("Ralrato Reporting", "BOTH-KEY")
        oProgram.PutKey("Warranty Information Reporting", "BOTH-KEY")

        Assert.Empty(Start())

        Assert.Equal(2, WorkingCode.giNumProductsInstalled)
        Assert.DoesNotContain("Sending LK to WebService", oProgram.Log())
        ' With no expected key, KeysReceived returns without waiting.
        Assert.DoesNotContain("BOTH-KEY", oProgram.KeysReceived())
    End Sub

    <Fact>
    Public Sub WrittenKeyIsStoredUnderItsProductAndCountedAtStart()
        WorkingCode.msLK = "WRITTEN-KEY"
        WorkingCode.msCompany = "Example Co"

        WorkingCode.WriteLKInfoToReg("Warranty Information Reporting")

        Using rkKey = Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting")
            Assert.Equal("WRITTEN-KEY", rkKey.GetValue("LicenseKey"))
            Assert.Equal("Example Co", rkKey.GetValue("CompanyName"))
            ' WriteLKInfoToReg stores fixed Version and RingCode values alongside the key and
            ' company.
            Assert.Equal("0.0.0.0", rkKey.GetValue("Version"))
            Assert.Equal("Slow", rkKey.GetValue("RingCode"))
        End Using
        Assert.Empty(Start())
        Assert.Equal(1, WorkingCode.giNumProductsInstalled)
        ' The counted product lands at index 1 of gsProducts, not index 0.
        Assert.Equal("Warranty Information Reporting", WorkingCode.gsProducts(1))
    End Sub
End Class

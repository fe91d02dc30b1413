''' <summary>
''' Drives the main form's Import button with a license file and checks what the user sees and what
''' is recorded: the dialogs shown, WorkingCode's company and key fields, the keys the SOAP service
''' received and the log. Import writes the file path into the key box and clicks the button while
''' ModalCloser dismisses and records each modal dialog.
''' </summary>
<Collection("Program")>
Public Class ImportTests
    Private Const Invalid As String = "The License Key selected is invalid. Would you like to select another key?"
    Private ReadOnly oProgram As ProgramFixture

    Public Sub New(oFixture As ProgramFixture)
        oProgram = oFixture
        ' xUnit builds a new instance for every test, so this reset clears the registry, the log,
        ' the fields and the form before each one.
        oProgram.Reset()
    End Sub

    ' Chooses sFile as Browse would, then clicks Import.
    Private Function Import(sFile As String) As List(Of String)
        Dim oForm = Global.LicenseInput.My.MyProject.Forms.frmMain
        oForm.txtKey.Text = sFile
        oForm.Show()
        Using oCloser As New ModalCloser()
            oForm.btnImport.PerformClick()
            ' Takes the quit message that Application.Exit leaves, so that it ends no later dialog.
            Application.DoEvents()
            Return oCloser.Shown
        End Using
    End Function

    Private Function LicenseFile(sText As String) As String
        Dim sFile As String = Path.GetTempFileName()
        File.WriteAllText(sFile, sText)
        Return sFile
    End Function

    <Fact>
    Public Sub ImportSendsTheFilesKeyAndShowsTheRefusal()
        Dim lShown = Import(LicenseFile("Company: Example Co" & vbCrLf & "LicenseKey: IMPORT-KEY" & vbCrLf))

        Assert.Equal("Example Co", WorkingCode.msCompany)
        Assert.Equal("IMPORT-KEY", WorkingCode.msLK)
        Assert.Contains("IMPORT-KEY", oProgram.KeysReceived("IMPORT-KEY"))
        Dim sRefusal As String = lShown.First()
        Assert.Contains("IMPORT-KEY", sRefusal)
        ' The refusal prompt must appear verbatim in the log, so the log line and the first dialog
        ' have to match exactly.
        Assert.Contains("<![LOG[Product returned: " & sRefusal & "]LOG]!>", oProgram.Log())
        ' A refused key must leave no product key in the registry.
        Assert.Null(Registry.LocalMachine.OpenSubKey("Software\Ralrato"))
    End Sub

    <Fact>
    Public Sub ImportOfAFileWithoutLicenseKeyAsksForAnother()
        Assert.Equal({Invalid}, Import(LicenseFile("Company: Example Co" & vbCrLf & "Key: ABC" & vbCrLf)))
        Assert.DoesNotContain("Sending LK to WebService", oProgram.Log())
    End Sub

    <Fact>
    Public Sub ImportWithNoFileChosenLogsAndAsksForAnother()
        Assert.Equal({Invalid}, Import(""))
        Assert.Contains("<![LOG[License Key File is incorrect]LOG]!>", oProgram.Log())
    End Sub
End Class

' Shared by every test: the ESInfo stand-in from stubs/, run as its own process, and the state
' that WorkingCode, the registry and the log keep between tests.
<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class

Public Class ProgramFixture
    Implements IDisposable

    ' FindTempDirectory finds no "\" in a Linux temp path, so the log lands in the root folder.
    Public Const LogFile As String = "/\ESLKInput.log"
    Private ReadOnly oStub As Process
    Private ReadOnly oKeys As New List(Of String)

    Public Sub New()
        Global.LicenseInput.My.MySettings.Default("LicenseInput_ES_Info_ESInfo") = "http://localhost:8731/RalratoInfo/ESInfo.svc"
        oStub = Process.Start(New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ESInfo.exe")) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Dim oListening As New Threading.ManualResetEventSlim()
        AddHandler oStub.OutputDataReceived,
            Sub(sender, e)
                If e.Data Is Nothing Then Return
                If e.Data.StartsWith("ProductCheck LK: ") Then SyncLock oKeys : oKeys.Add(e.Data.Substring(17)) : End SyncLock
                oListening.Set()
            End Sub
        oStub.BeginOutputReadLine()
        Assert.True(oListening.Wait(30000), "The ESInfo stand-in did not start")
        WorkingCode.GetLogFilePath()
    End Sub

    ' The keys the stand-in has been sent, waiting a little for the one a test expects.
    Public Function KeysReceived(Optional sExpected As String = Nothing) As List(Of String)
        Dim dtUntil As Date = Now.AddSeconds(5)
        Do
            SyncLock oKeys
                If sExpected Is Nothing OrElse oKeys.Contains(sExpected) OrElse Now > dtUntil Then Return New List(Of String)(oKeys)
            End SyncLock
            Threading.Thread.Sleep(50)
        Loop
    End Function

    ' No product keys, no log, WorkingCode's fields as at start and a new Import form.
    Public Sub Reset()
        Registry.LocalMachine.DeleteSubKeyTree("Software\Ralrato", False)
        File.Delete(LogFile)
        File.Delete(Path.ChangeExtension(LogFile, ".lo_"))
        WorkingCode.giNumProductsInstalled = 0
        WorkingCode.gsProducts = New String(2) {}
        WorkingCode.msLK = Nothing
        WorkingCode.msCompany = Nothing
        Global.LicenseInput.My.MyProject.Forms.frmMain = Nothing
    End Sub

    Public Sub PutKey(sProduct As String, sKey As String)
        Using rkKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Ralrato\" & sProduct)
            rkKey.SetValue("LicenseKey", sKey)
            rkKey.SetValue("CompanyName", "Example Co")
        End Using
    End Sub

    Public Function Log() As String
        Return If(File.Exists(LogFile), File.ReadAllText(LogFile), "")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        oStub.Kill()
    End Sub
End Class

' Closes every modal form, topmost first, and records what each showed: a message box's prompt,
' else the form's title.
Public Class ModalCloser
    Implements IDisposable

    Public ReadOnly Shown As New List(Of String)
    Private WithEvents oTimer As New Timer With {.Interval = 300}

    Public Sub New()
        oTimer.Start()
    End Sub

    Private Sub oTimer_Tick(sender As Object, e As EventArgs) Handles oTimer.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).Reverse().ToList()
            ' Mono's message box keeps its prompt in this field.
            Dim oPrompt = oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Shown.Add(If(oPrompt Is Nothing, oForm.Text, CStr(oPrompt.GetValue(oForm))))
            oForm.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oTimer.Dispose()
    End Sub
End Class

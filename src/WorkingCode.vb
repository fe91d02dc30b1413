' Records a license key in the local machine registry for up to two products, and logs each step
' to a file in the temp folder. Main sets the log path first, since every AddLine call writes to
' msLogFileName, and then scans the registry. The module fields msLK, msCompany, gsProducts and
' giNumProductsInstalled carry what the scan finds to later steps. With no product key found it
' shows frmMain, whose file path ReadLicenseFile reads. With exactly one, it asks the web service
' which product the key fits and may copy the key under the other product.
Imports System.IO
Imports Microsoft.Win32

Module WorkingCode
    Private msVersion As String = My.Application.Info.Version.ToString
    Private msLogFileName As String
    Public gsProducts(2) As String
    Public msLK As String
    Public msCompany As String
    ''' <summary>
    ''' Only RegKeyExists increases this count and nothing resets it, so a second call to that
    ''' function would count products twice.
    ''' </summary>
    Public giNumProductsInstalled As Integer = 0

    <STAThread()> _
    Public Sub Main()
        ' AddLine opens msLogFileName, so logging before this call would fail on an empty path.
        GetLogFilePath()
        AddIntroToLogFile()
        If Not RegKeyExists() Then
            frmMain.ShowDialog()
        Else
            ' When both products are found nothing further happens; only the single-product case
            ' is checked against the service.
            If giNumProductsInstalled = 1 Then
                CheckProductsInstalled()
            End If
        End If
    End Sub

    Private Function RegKeyExists() As Boolean
        Dim sProds(2) As String
        Dim rkKey As RegistryKey
        Dim bGotAProduct As Boolean = False
        sProds(0) = "Ralrato Reporting"
        sProds(1) = "Warranty Information Reporting"
        For i = 0 To 1
            Try
                ' For a missing key OpenSubKey returns Nothing and the next line throws, so the
                ' empty Catch is what skips a product that is not installed. When both products
                ' are present, msLK and msCompany end up holding the second product's values.
                rkKey = Registry.LocalMachine.OpenSubKey("Software\Ralrato\" & sProds(i), False)
                msLK = CStr(rkKey.GetValue("LicenseKey"))
                msCompany = CStr(rkKey.GetValue("CompanyName"))
                ' The slot index follows sProds, so gsProducts(0) stays empty when only the second
                ' product is installed. Slot 2 is never filled here.
                gsProducts(i) = sProds(i)
                giNumProductsInstalled += 1
                bGotAProduct = True
            Catch ex As Exception

            End Try
        Next
        If bGotAProduct Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub CheckProductsInstalled()
        Dim oCompany As New ES_Info.CompanyInput
        Dim oClient As New ES_Info.BasicHttpBinding_IESInfo
        Dim sProductReturned As String
        Try
            oCompany.LK = msLK
            AddLine("Sending LK to WebService", 1)
            ' This is a blocking call. A network or service failure goes to the Catch below and is
            ' logged as type 3, with the registry left unchanged.
            sProductReturned = oClient.ProductCheck(oCompany)
            ' Any other reply, including Nothing, leaves the registry as it is.
            If sProductReturned = "EAM" Then
                'The LK they have in the registry is NOT for the product they have it in, so lets enter the LK wherever the 2nd hasn't put it
                If gsProducts(0) = "Ralrato Reporting" Then
                    WriteLKInfoToReg("Warranty Information Reporting")
                Else
                    WriteLKInfoToReg("Ralrato Reporting")
                End If
            End If
        Catch ex As Exception
            AddLine("Error in CheckProductsInstalled: " & ex.Message, 3)
        End Try

    End Sub
    Public Sub WriteLKInfoToReg(ByVal sProduct As String)
        Dim rkKey As RegistryKey
        AddLine("Writing LK to the registry for: " & sProduct, 1)

        Try
            ' CreateSubKey creates both the Ralrato and product levels if they are missing. This
            ' needs write access to HKLM, and a failure is only logged.
            rkKey = Registry.LocalMachine.OpenSubKey("Software", True)
            rkKey.CreateSubKey("Ralrato\" & sProduct)
            rkKey.Close()

            ' The key is reopened for writing because the key returned by CreateSubKey is not
            ' kept.
            rkKey = Registry.LocalMachine.OpenSubKey("Software\Ralrato\" & sProduct, True)

            'Write in the values
            rkKey.SetValue("LicenseKey", msLK)
            rkKey.SetValue("CompanyName", msCompany)
            ' Version and RingCode get fixed values here rather than being copied from the
            ' existing product's key.
            rkKey.SetValue("Version", "0.0.0.0")
            rkKey.SetValue("RingCode", "Slow")
            rkKey.Close()
        Catch ex As Exception
            AddLine("Error in Write LK to the Registry: " & ex.Message, 3)
        End Try
    End Sub

    Public Function ReadLicenseFile() As Boolean
        Dim sHold As String
        Dim iKey As Integer
        Dim iColon As Integer
        ReadLicenseFile = False
        Try
            ' The path is whatever is in frmMain.txtKey. A missing or unreadable file throws, gets
            ' logged, and the function returns False.
            sHold = My.Computer.FileSystem.ReadAllText(frmMain.txtKey.Text)

            ' Find the Key
            iKey = sHold.IndexOf("LicenseKey")
            ' The label must not be at position 0. For "Company: Example Co" + CrLf + "LicenseKey:
            ' ABC", iKey is 21, msCompany becomes "Example Co" and msLK becomes "ABC".
            If iKey > 0 Then
                Dim sKeyText As String = sHold.Substring(iKey)
                iColon = sKeyText.IndexOf(":")
                ' Everything after the first colon that follows the label, trimmed, becomes the
                ' key, including any later lines in the file.
                msLK = sKeyText.Substring(iColon + 1).Trim

                ' Get Company
                sHold = sHold.Substring(0, iKey - 1)
                iColon = sHold.IndexOf(":")
                sHold = sHold.Substring(iColon + 1)
                msCompany = sHold.Trim
                ReadLicenseFile = True
            End If
        Catch ex As Exception
            AddLine("License Key File is incorrect", 3)
            ReadLicenseFile = False
        End Try
    End Function
#Region "Logfile"
    Public Sub GetLogFilePath()
        FindTempDirectory()
    End Sub

    Public Sub AddIntroToLogFile()
        AddLine("::::::::::::::::::::::::::::::::::", 1)
        AddLine("Ralrato Licensing Input", 1)
        AddLine("Version: " & msVersion, 1)
        AddLine("Ralrato Inc.", 1)
        AddLine(" ", 1)
        AddLine("Date: " & CStr(DateTime.Now), 1)
        AddLine(" ", 1)
        AddLine("::::::::::::::::::::::::::::::::::", 1)
    End Sub

    Private Sub CheckForDirectoryAccess()
        Try
            Dim fsFile As FileStream = New FileStream(msLogFileName, FileMode.OpenOrCreate, FileAccess.Write)
            fsFile.Close()
        Catch mExc As Exception
            FindTempDirectory()
            AddLine(" ", 1)
            AddLine("Current User does not have permissions to Local SMS Path.", 1)
        End Try
    End Sub

    Private Sub FindTempDirectory()
        Dim sTemp As String
        Dim sHolder As String

        ' GetTempFileName creates a new empty file on each call, and only its folder is used here.
        sTemp = My.Computer.FileSystem.GetTempFileName()
        Dim iCount As Integer = sTemp.Length
        Dim ipos As Integer
        sHolder = ""
        ' The loop walks backward to the last backslash, counting the characters it passes. For
        ' "C:\T\a.tmp", iCount stops at 4 and ipos at 6, and Remove(4, 6) leaves "C:\T".
        While sHolder <> "\" And iCount <> 1
            iCount = iCount - 1
            sHolder = sTemp.Substring(iCount, 1)
            ipos += 1
        End While
        Dim sTempPath As String = sTemp.Remove(iCount, ipos)

        msLogFileName = sTempPath & "\ESLKInput.log"
    End Sub

    Public Sub AddLine(ByVal Line As String, ByVal Type As Integer)
        'Type: 1-Info, 2-Warning, 3-Error

        Dim lFStream As New FileStream(msLogFileName, FileMode.OpenOrCreate, FileAccess.Write)
        Dim lWStream As New StreamWriter(lFStream)
        ' Seeking to the end makes each call append. The file is opened and closed for every line,
        ' so no handle stays open between calls.
        lWStream.BaseStream.Seek(0, SeekOrigin.End)

        Dim sComponent As String
        Dim sThread As String
        Dim sFile As String
        Dim iLogSize As Integer
        ' The component is the assembly name, thread is always "0" and context is always empty, so
        ' these fields do not vary between entries.
        sComponent = My.Application.Info.AssemblyName
        sThread = "0"
        sFile = My.Application.Info.DirectoryPath
        iLogSize = 2000000

        ' Right("0" & n, 2) pads each time part to two digits, so 5 becomes "05" and 14 stays
        ' "14". Milliseconds are always ".000" and the zone suffix is fixed text, not read from
        ' the machine.
        lWStream.WriteLine("<![LOG[" & Line & "]LOG]!><time=" & ControlChars.Quote & Right("0" & Hour(Now), 2) & ":" & Right("0" & Minute(Now), 2) & ":" & Right("0" & Second(Now), 2) & ".000+240" & ControlChars.Quote & " date=" & ControlChars.Quote & LogDate(CStr(Today)) & ControlChars.Quote & " component=" & ControlChars.Quote & sComponent & ControlChars.Quote & " context=" & ControlChars.Quote & "" & ControlChars.Quote & " type=" & ControlChars.Quote & Type & ControlChars.Quote & " thread=" & ControlChars.Quote & sThread & ControlChars.Quote & " file=" & ControlChars.Quote & sFile & ControlChars.Quote & ">")
        ' The writer is closed before the size check so that FileInfo sees the flushed length.
        lWStream.Close()

        'Check File's Size:
        CheckLogfile(iLogSize)
    End Sub

    Private Sub CheckLogfile(ByVal logsize As Long)
        Dim sNewFileName As String = msLogFileName
        Dim fiInfo As FileInfo
        Dim lSize As Long

        fiInfo = New FileInfo(msLogFileName)
        lSize = fiInfo.Length

        ' Past 2,000,000 bytes the log is rotated. Any old "ESLKInput.lo_" is deleted
        ' (FileInfo.Delete does nothing if it is absent), the current log is moved there, and the
        ' next AddLine starts a new file through OpenOrCreate. Only one older log is kept.
        If lSize > logsize Then
            'Rename to *.lo_
            sNewFileName = sNewFileName.Remove(sNewFileName.Length - 1) & "_"

            Dim fInfo As FileInfo = New FileInfo(sNewFileName)
            fInfo.Delete()

            Dim fRename As FileInfo = New FileInfo(msLogFileName)
            fRename.MoveTo(sNewFileName)
        End If
    End Sub


    'Parse the Date out correctly.
    Private Function LogDate(ByVal sDate As String) As String

        Dim sDay As String
        Dim sMonth As String
        Dim sYear As String


        ' The date string passes through CDate using the current culture, and each part is taken
        ' as an unpadded number. The seventh day of the third month gives "3-7-" followed by the
        ' four-digit year.
        sDay = CStr(DateAndTime.Day(CDate(sDate)))
        sMonth = CStr(Month(CDate(sDate)))
        sYear = CStr(Year(CDate(sDate)))

        LogDate = sMonth & "-" & sDay & "-" & sYear
    End Function
#End Region

End Module

Imports System.Net
Imports LicenseInput.ES_Info

Public Class frmMain

    ''' <summary>
    ''' Copies the chosen path into txtKey only when the user confirms with OK and the file exists,
    ''' so cancelling leaves the text box unchanged.
    ''' </summary>
    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim sFile As String
        Dim fDialog As New OpenFileDialog()

        fDialog.Title = "Select the Ralrato .lic file the contains the License Key."
        fDialog.Filter = "(*.lic)|*.lic"

        'If the fDialog is not chosen, that will mean that the user selected Cancel
        If fDialog.ShowDialog() = DialogResult.OK Then
            sFile = fDialog.FileName
            If My.Computer.FileSystem.FileExists(sFile) Then
                txtKey.Text = sFile
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the license file, asks the web service which product the key belongs to, then writes
    ''' key information under one or both product names.
    ''' </summary>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim sProductReturned As String = ""
        Dim input As CompanyInput = New CompanyInput()
        Dim client As BasicHttpBinding_IESInfo = New BasicHttpBinding_IESInfo()

        Try
            ' Sets TLS 1.2 for outgoing connections before the service call, so the call uses it.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            AddLine("Reading License File", 1)
            If ReadLicenseFile() Then
                input.LK = msLK
                AddLine("Sending LK to WebService", 1)
                sProductReturned = client.ProductCheck(input)
                AddLine("Product returned: " & sProductReturned, 1)
                ' "EAM" writes both product names, "WIR" and "ER" each write one, and any other
                ' reply is only shown to the user.
                If sProductReturned = "EAM" Then
                    WriteLKInfoToReg("Ralrato Reporting")
                    WriteLKInfoToReg("Warranty Information Reporting")
                ElseIf sProductReturned = "WIR" Then
                    WriteLKInfoToReg("Warranty Information Reporting")
                ElseIf sProductReturned = "ER" Then
                    WriteLKInfoToReg("Ralrato Reporting")
                Else
                    MsgBox(sProductReturned)
                End If

                ' Reached after every branch above, including the one that only shows the reply.
                MsgBox("License Key has been imported successfully")
                AddLine("License Key has been imported successfully", 1)
                Application.Exit()
            Else
                ' No closes the application; Yes returns to the form so another file can be
                ' chosen.
                If MsgBox("The License Key selected is invalid. Would you like to select another key?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Application.Exit()
                End If
            End If

        Catch ex As Exception
            ' Any exception, such as a failed service call, is logged, and the form stays open.
            AddLine("Error in importing the License Key: " & ex.Message, 3)
        End Try

    End Sub
End Class

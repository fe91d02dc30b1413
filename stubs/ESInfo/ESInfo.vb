' Stand-in for the ESInfo licence server, for running and testing on this machine only.
' It listens on http://localhost:8731/RalratoInfo/ and answers every SOAP 1.1 ProductCheck call
' with a refusal that names the key it read from the request's LK element. Being a licence
' server's stand-in it never returns a product code, whatever it is sent.
Imports System.IO
Imports System.Net

Module ESInfo
    Private ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly Tempuri As XNamespace = "http://tempuri.org/"

    Sub Main()
        Dim oListener As New HttpListener()
        oListener.Prefixes.Add("http://localhost:8731/RalratoInfo/")
        oListener.Start()
        Console.WriteLine("ESInfo stand-in listening on http://localhost:8731/RalratoInfo/")
        Do
            Dim oContext As HttpListenerContext = oListener.GetContext()
            Dim oRequest As XDocument
            Using oReader As New StreamReader(oContext.Request.InputStream)
                oRequest = XDocument.Parse(oReader.ReadToEnd())
            End Using
            Dim sLK As String = oRequest.Descendants().Where(Function(x) x.Name.LocalName = "LK").Select(Function(x) x.Value).FirstOrDefault()
            Console.WriteLine("ProductCheck LK: " & sLK)

            Dim oAnswer As New XDocument(New XElement(Soap + "Envelope", New XElement(Soap + "Body",
                New XElement(Tempuri + "ProductCheckResponse",
                    New XElement(Tempuri + "ProductCheckResult", "The License Key " & sLK & " was refused by the license server.")))))
            Dim bBody As Byte() = Text.Encoding.UTF8.GetBytes(oAnswer.ToString(SaveOptions.DisableFormatting))
            oContext.Response.ContentType = "text/xml; charset=utf-8"
            oContext.Response.ContentLength64 = bBody.Length
            oContext.Response.OutputStream.Write(bBody, 0, bBody.Length)
            oContext.Response.Close()
        Loop
    End Sub
End Module

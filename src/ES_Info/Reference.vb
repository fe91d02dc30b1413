Namespace ES_Info
    ''' <summary>
    ''' The client of the ESInfo SOAP service. Its address is the WebServiceUrl setting
    ''' LicenseInput_ES_Info_ESInfo.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IESInfo", [Namespace]:="http://tempuri.org/")> _
    Partial Public Class BasicHttpBinding_IESInfo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The URL is read from settings only here, so a settings change made after a client is
        ''' constructed does not reach that client.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.LicenseInput.My.MySettings.Default.LicenseInput_ES_Info_ESInfo
        End Sub

        ''' <summary>
        ''' Document/literal wrapped style: the input is serialized inside a ProductCheck request
        ''' element, and the reply's ProductCheckResult child becomes the return value. IsNullable
        ''' means a Nothing input is sent as a nil element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/ProductCheck", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ProductCheck(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> ByVal input As CompanyInput) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> String
            ' Invoke serializes the arguments, posts the SOAP request and returns the deserialized
            ' output parts. The one String result is at index 0.
            Dim results() As Object = Me.Invoke("ProductCheck", New Object() {input})
            Return CType(results(0), String)
        End Function
    End Class
End Namespace

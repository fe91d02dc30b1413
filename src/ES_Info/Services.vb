' Defines the XML-serialized data types exchanged with a web service, and the result wrappers for
' its asynchronous calls. ESInput, CompanyInput and VersionInfo carry license, company, product
' and version strings to the service. ES_ReturnInfo and ESOutput hold what comes back. Each
' CompletedEventArgs class receives an object array from the finished call, keeps it, and exposes
' its first element as a typed Result. Reading Result first rethrows any stored error or
' cancellation. The delegates give the handler signatures for those completions, and no state is
' shared between the types.
Namespace ES_Info
    ''' <summary>
    ''' ESInput carries five string elements. Because each is marked IsNullable, XmlSerializer
    ''' writes a property left as Nothing as an element flagged xsi:nil rather than leaving the
    ''' element out, so the receiver always sees all five.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")> _
    Public Class ESInput

        ''' <summary>
        ''' The backing fields keep values exactly as assigned, with no trimming, validation or
        ''' defaults. An empty string therefore serializes as an empty element, while Nothing
        ''' serializes as a nil element.
        ''' </summary>
        Private companyNameField As String

        Private lkField As String

        Private productField As String

        Private ringCodeField As String

        Private versionField As String

        ''' <summary>
        ''' No ElementName is given, so the XML element takes the property name, and renaming a
        ''' property changes the element name the service receives.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property CompanyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set(ByVal value As String)
                Me.companyNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property LK() As String
            Get
                Return Me.lkField
            End Get
            Set(ByVal value As String)
                Me.lkField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Product() As String
            Get
                Return Me.productField
            End Get
            Set(ByVal value As String)
                Me.productField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property RingCode() As String
            Get
                Return Me.ringCodeField
            End Get
            Set(ByVal value As String)
                Me.ringCodeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set(ByVal value As String)
                Me.versionField = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' CompanyInput is ESInput without RingCode and Version. WorkingCode sets only LK before
    ''' calling ProductCheck, so CompanyName and Product go out as nil elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")> _
    Public Class CompanyInput

        Private companyNameField As String

        Private lkField As String

        Private productField As String

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property CompanyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set(ByVal value As String)
                Me.companyNameField = value
            End Set
        End Property

        ''' <summary>
        ''' In WorkingCode this is filled from msLK, the key string read from the registry.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property LK() As String
            Get
                Return Me.lkField
            End Get
            Set(ByVal value As String)
                Me.lkField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Product() As String
            Get
                Return Me.productField
            End Get
            Set(ByVal value As String)
                Me.productField = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' ES_ReturnInfo is the Result type of both the version-text and renewal-text completions, so
    ''' either reply is read through these four fields. Any field the reply marks nil comes back as
    ''' Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")> _
    Public Class ES_ReturnInfo

        Private descriptionField As String

        Private textField As String

        Private titleField As String

        Private uRLField As String

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Text() As String
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String)
                Me.textField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set(ByVal value As String)
                Me.titleField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property URL() As String
            Get
                Return Me.uRLField
            End Get
            Set(ByVal value As String)
                Me.uRLField = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' VersionInfo repeats the Product, RingCode and Version trio found in ESInput, but the two
    ''' classes are unrelated types, so values must be copied field by field between them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")> _
    Public Class VersionInfo

        Private productField As String

        Private ringCodeField As String

        Private versionField As String

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Product() As String
            Get
                Return Me.productField
            End Get
            Set(ByVal value As String)
                Me.productField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property RingCode() As String
            Get
                Return Me.ringCodeField
            End Get
            Set(ByVal value As String)
                Me.ringCodeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set(ByVal value As String)
                Me.versionField = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' ESOutput keeps LKExpiry and LKType as plain strings, so any date or category parsing is left
    ''' to whoever reads them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")> _
    Public Class ESOutput

        Private lKExpiryField As String

        Private lKTypeField As String

        ''' <summary>
        ''' A Boolean defaults to False, so on its own this field cannot tell an explicit false from
        ''' a value the service never sent.
        ''' </summary>
        Private popUpRequiredField As Boolean

        ''' <summary>
        ''' This flag records whether PopUpRequired was present in the XML, which separates "not
        ''' sent" from False.
        ''' </summary>
        Private popUpRequiredFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property LKExpiry() As String
            Get
                Return Me.lKExpiryField
            End Get
            Set(ByVal value As String)
                Me.lKExpiryField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property LKType() As String
            Get
                Return Me.lKTypeField
            End Get
            Set(ByVal value As String)
                Me.lKTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' PopUpRequired has no IsNullable setting because a Boolean cannot be nil. XmlSerializer
        ''' writes it only when PopUpRequiredSpecified is True, and sets that flag to True when it
        ''' reads the element.
        ''' </summary>
        Public Property PopUpRequired() As Boolean
            Get
                Return Me.popUpRequiredField
            End Get
            Set(ByVal value As Boolean)
                Me.popUpRequiredField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. Code that builds an ESOutput must set it
        ''' to True alongside PopUpRequired, or the value is dropped on serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property PopUpRequiredSpecified() As Boolean
            Get
                Return Me.popUpRequiredFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.popUpRequiredFieldSpecified = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Each completed-args class pairs the call's results array with the error, cancellation flag
    ''' and user state that the base class stores.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class CheckInformationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Only element 0 of this array is ever read, so it must hold an object of the type that
        ''' Result casts to.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly can create the arguments. It
        ''' keeps a reference to the caller's array rather than copying it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, _
                ByVal exception As System.Exception, _
                ByVal cancelled As Boolean, _
                ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ESOutput
            Get
                ' RaiseExceptionIfNecessary throws InvalidOperationException after a cancellation,
                ' or a TargetInvocationException wrapping the stored error after a failure.
                ' Reading Result never returns a half-finished value.
                Me.RaiseExceptionIfNecessary()
                ' CType throws InvalidCastException if element 0 is some other type, while a
                ' Nothing element comes back as Nothing.
                Return CType(Me.results(0), ESOutput)
            End Get
        End Property
    End Class
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetVersionTextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, _
                ByVal exception As System.Exception, _
                ByVal cancelled As Boolean, _
                ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same pattern as CheckInformation, but the payload is an ES_ReturnInfo.
        ''' </summary>
        Public ReadOnly Property Result() As ES_ReturnInfo
            Get
                Me.RaiseExceptionIfNecessary()
                ' Nothing in element 0 yields Nothing, so handlers should check before reading
                ' Title or Text.
                Return CType(Me.results(0), ES_ReturnInfo)
            End Get
        End Property
    End Class
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetRenewalTextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, _
                ByVal exception As System.Exception, _
                ByVal cancelled As Boolean, _
                ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Shares ES_ReturnInfo with the version-text result, so one handler body can read either
        ''' reply.
        ''' </summary>
        Public ReadOnly Property Result() As ES_ReturnInfo
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), ES_ReturnInfo)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' ProductCheck's result is a bare string rather than a data type, and WorkingCode compares
    ''' that string directly against a product code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ProductCheckCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, _
                ByVal exception As System.Exception, _
                ByVal cancelled As Boolean, _
                ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                ' A Nothing element converts to Nothing, not to an empty string.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each delegate is the handler signature for one Completed event. The sender is typed Object,
    ''' so a handler must cast it to reach the client that raised the event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")> _
    Public Delegate Sub CheckInformationCompletedEventHandler(ByVal sender As Object, ByVal e As CheckInformationCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")> _
    Public Delegate Sub GetRenewalTextCompletedEventHandler(ByVal sender As Object, ByVal e As GetRenewalTextCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")> _
    Public Delegate Sub GetVersionTextCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionTextCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")> _
    Public Delegate Sub ProductCheckCompletedEventHandler(ByVal sender As Object, ByVal e As ProductCheckCompletedEventArgs)
End Namespace

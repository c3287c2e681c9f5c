' Wraps a remote SOAP service in a client class built on SoapHttpClientProtocol, along with a
' serializable FileInfo payload class and a set of AsyncCompletedEventArgs subclasses. Each of the
' four Service functions packs its arguments into an object array and passes it to Invoke under
' the operation name. It then casts the first element of the returned array to its declared type.
' GetArchiveFileInfo returns a FileInfo whose single LocationName string the XML serializer fills
' in. Each event-args class stores a results array and exposes its first element through Result,
' which first rethrows any stored error or cancellation.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization



Namespace digiCentral.WebSite
    
    '''<summary>
    '''SOAP client for the archive web service (Data/Service.asmx). The caller sets Url, Timeout and
    '''Proxy before each call.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="digiCentral.Website")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            ' No service address is set here, so Url keeps whatever the base class starts with
            ' until the caller assigns one before calling an operation.
            MyBase.New
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/GetArchiveFile", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetArchiveFile(ByVal accountID As String, ByVal username As String, ByVal password As String, ByVal lastID As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Invoke binds array elements to the method's parameters by position, so this order
            ' must match the signature. The Wrapped parameter style sends them as children of a
            ' GetArchiveFile element in the digiCentral.Website namespace.
            Dim results() As Object = Me.Invoke("GetArchiveFile", New Object() {accountID, username, password, lastID})
            ' The response element is declared base64Binary, so the serializer decodes the text
            ' into bytes before this point. The cast is a reference conversion, so an absent value
            ' comes through as Nothing rather than throwing.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/GetArchiveFileInfo", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetArchiveFileInfo(ByVal accountID As String, ByVal username As String, ByVal password As String, ByVal lastID As Integer) As FileInfo
            ' lastID travels as an XML integer alongside the three credential strings. Everything
            ' is positional, exactly as in GetArchiveFile.
            Dim results() As Object = Me.Invoke("GetArchiveFileInfo", New Object() {accountID, username, password, lastID})
            ' FileInfo here resolves to the class declared in this namespace, not
            ' System.IO.FileInfo, because System.IO is not imported in this file.
            Return CType(results(0),FileInfo)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/GetArchiveMaxID", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetArchiveMaxID(ByVal accountID As String, ByVal username As String, ByVal password As String) As Integer
            ' This operation sends only the three credential strings, with no lastID.
            Dim results() As Object = Me.Invoke("GetArchiveMaxID", New Object() {accountID, username, password})
            ' The boxed integer is unboxed here. A Nothing result would convert to 0 under VB
            ' conversion rules, not raise an error.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("digiCentral.Website/TestConnection", RequestNamespace:="digiCentral.Website", ResponseNamespace:="digiCentral.Website", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TestConnection(ByVal accountID As String, ByVal username As String, ByVal password As String) As Boolean
            ' Takes the same three credential arguments as GetArchiveMaxID and sends them in the
            ' same order.
            Dim results() As Object = Me.Invoke("TestConnection", New Object() {accountID, username, password})
            ' As with the integer case, a Nothing result would convert to False rather than throw.
            Return CType(results(0),Boolean)
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="digiCentral.Website")>  _
    Public Class FileInfo
        
        ''' <summary>
        ''' Holds the value the XML serializer reads and writes through the public LocationName
        ''' property. The property is the part that maps to an element in the digiCentral.Website
        ''' namespace.
        ''' </summary>
        Private locationNameField As String
        
        '''<remarks/>
        Public Property LocationName() As String
            Get
                Return Me.locationNameField
            End Get
            Set
                ' Stores any string, including Nothing, without checks. The serializer relies on
                ' this setter being public to populate the object.
                Me.locationNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConvertTimeFromUtcCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The output values of the finished call, with the operation's return value in slot 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend keeps construction inside this assembly. The exception, cancelled flag and user
        ''' state go to the base class, which Result consults before touching the array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Date
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed, or an
                ' InvalidOperationException when it was cancelled. Result therefore never reads
                ' the array for an unsuccessful call.
                Me.RaiseExceptionIfNecessary
                ' Unboxes slot 0 as a Date. A Nothing entry would yield the default Date value
                ' instead of an error.
                Return CType(Me.results(0),Date)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetArchiveFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Array of the call's output values, with the returned bytes expected at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps a reference to the caller's array rather than a copy, so later changes to that
            ' array would show through Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Error and cancellation checks run on every read of Result, not just the first.
                Me.RaiseExceptionIfNecessary
                ' Reference cast to Byte(). A Nothing entry returns Nothing, so callers should
                ' handle a missing payload.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetArchiveFileInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 is expected to hold a FileInfo instance from this namespace.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As FileInfo
            Get
                ' Same guard as the other Result properties: a stored failure surfaces here as an
                ' exception.
                Me.RaiseExceptionIfNecessary
                ' A wrong object type in slot 0 would raise InvalidCastException at this cast.
                Return CType(Me.results(0),FileInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetArchiveMaxIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a boxed Integer.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Must run before the unboxing below, since a failed call may leave results unset.
                Me.RaiseExceptionIfNecessary
                ' Unboxes to Integer. Nothing becomes 0, which callers cannot tell apart from a
                ' genuine zero.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetNotificationTextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Shaped like GetArchiveFileCompletedEventArgs: one byte array expected in slot 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is shared, not copied, just as in the other event-args classes.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' A cancelled call raises InvalidOperationException here before any data is read.
                Me.RaiseExceptionIfNecessary
                ' Returns the byte array as stored, with no decoding step.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSMSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 is expected to hold a byte array.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference passed by the code that raises the completion.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Rethrows the stored exception, wrapped, when the call failed.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 is returned as Nothing.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CompleteSMSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 is expected to hold a boxed Boolean.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array as is.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Ensures a failed or cancelled call is never read as False.
                Me.RaiseExceptionIfNecessary
                ' Nothing would convert to False under VB conversion rules.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TestConnectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The results array whose first element is the Boolean returned by the call.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Same ownership as the other classes: the array reference is held, not cloned.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' The failure check comes first because a failed call may leave no usable array.
                Me.RaiseExceptionIfNecessary
                ' Unboxes slot 0 to Boolean, turning Nothing into False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace

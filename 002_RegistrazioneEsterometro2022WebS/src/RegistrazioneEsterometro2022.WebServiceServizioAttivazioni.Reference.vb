Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Handler signature for VerificaLicenzaCompleted, raised when an asynchronous VerificaLicenza
''' call finishes; e carries the outcome.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
Public Delegate Sub VerificaLicenzaCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaLicenzaCompletedEventArgs)

''' <summary>
''' SOAP client of the activation service; the caller sets its Url.
''' </summary>
<WebServiceBindingAttribute(Name:="ServizioAttivazioniSoap", [Namespace]:="http://tempuri.org/")>  _
Partial Public Class ServizioAttivazioni
    Inherits SoapHttpClientProtocol

    ''' <summary>
    ''' Callback handed to InvokeAsync; it is created on the first asynchronous call and reused by
    ''' every later one.
    ''' </summary>
    Private VerificaLicenzaOperationCompleted As System.Threading.SendOrPostCallback

    ''' <summary>
    ''' Raised after each asynchronous VerificaLicenza request completes, fails or is cancelled.
    ''' </summary>
    Public Event VerificaLicenzaCompleted As VerificaLicenzaCompletedEventHandler

    <SoapDocumentMethodAttribute("http://tempuri.org/VerificaLicenza", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
    Public Function VerificaLicenza(ByVal Licenza As String) As Boolean
        ' Invoke sends Licenza as the only request parameter and returns the deserialized response
        ' parts; a SOAP fault surfaces here as an exception.
        Dim results() As Object = Me.Invoke("VerificaLicenza", New Object() {Licenza})
        ' Element 0 holds the service's Boolean return value.
        Return CType(results(0), Boolean)
    End Function

    Public Overloads Sub VerificaLicenzaAsync(ByVal Licenza As String)
        ' Passes no user state, so a handler cannot tell calls made through this overload apart.
        Me.VerificaLicenzaAsync(Licenza, Nothing)
    End Sub

    Public Overloads Sub VerificaLicenzaAsync(ByVal Licenza As String, ByVal userState As Object)
        If (Me.VerificaLicenzaOperationCompleted Is Nothing) Then
            Me.VerificaLicenzaOperationCompleted = AddressOf Me.OnVerificaLicenzaOperationCompleted
        End If
        ' Returns at once; completion reaches OnVerificaLicenzaOperationCompleted, with userState
        ' passed through unchanged.
        Me.InvokeAsync("VerificaLicenza", New Object() {Licenza}, Me.VerificaLicenzaOperationCompleted, userState)
    End Sub

    Private Sub OnVerificaLicenzaOperationCompleted(ByVal arg As Object)
        Dim invokeArgs As InvokeCompletedEventArgs = CType(arg, InvokeCompletedEventArgs)
        ' Copies results, error, cancellation flag and user state into the typed args that
        ' handlers receive.
        RaiseEvent VerificaLicenzaCompleted(Me, New VerificaLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
    End Sub
End Class

''' <summary>
''' The outcome of an asynchronous VerificaLicenza call: Result raises the call's error if it had one.
''' </summary>
Partial Public Class VerificaLicenzaCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Raw response parts, meaningful only when the call neither failed nor was cancelled.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As Boolean
        Get
            ' Throws if the call failed or was cancelled, so results(0) is read only after a
            ' successful reply.
            Me.RaiseExceptionIfNecessary()
            ' Same unpacking as the synchronous call: the first part is the Boolean answer.
            Return CType(Me.results(0), Boolean)
        End Get
    End Property
End Class

' Calls a remote WCF service through a ClientBase channel, offering three operations
' (authentifierUtilisateurProximite, restituerContexteApCV, detruireContexteApCV), each in a
' synchronous and a task-returning form. Every operation has two overloads. One takes a whole
' request message and hands it to the channel. The other takes Security, ContexteLPS, MessageID
' and the body separately, packs them into a new request message and routes it through the
' ServiceAUTH interface to the first. The synchronous part-wise overloads also copy the reply's
' MessageID back into the caller's variable. The constructors only choose how ClientBase finds the
' endpoint and binding.
Option Strict On
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.ServiceModel


Namespace ServiceAUTH_APCV
    
    ''' <summary>
    ''' Channel creation, opening and closing come from ClientBase. No operation method here catches
    ''' anything, so faults and timeouts raised by the channel reach the caller as thrown.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ServiceAUTHClient
        Inherits System.ServiceModel.ClientBase(Of Teleservices.ServiceAUTH_APCV.ServiceAUTH)
        Implements Teleservices.ServiceAUTH_APCV.ServiceAUTH
        
        ''' <summary>
        ''' Reads the endpoint for the ServiceAUTH contract from application configuration.
        ''' ClientBase fails at construction if it cannot pick a single matching endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the configured endpoint whose name equals endpointConfigurationName, and uses
        ''' its binding and address as configured.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the same named configuration, but remoteAddress replaces the configured address
        ''' while binding and behaviors still come from configuration. The string must be a valid
        ''' absolute URI for EndpointAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Takes a ready EndpointAddress instead of a string, so any identity or headers set on
        ''' that address are kept.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration: binding and address are given in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function authentifierUtilisateurProximite(ByVal request As Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteRequest) As Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteResponse Implements Teleservices.ServiceAUTH_APCV.ServiceAUTH.authentifierUtilisateurProximite
            ' Sends the prebuilt request as-is through the channel held by ClientBase; the
            ' synchronous part-wise overload below ends up here.
            Return MyBase.Channel.authentifierUtilisateurProximite(request)
        End Function
        
        ''' <summary>
        ''' Packs Security, ContexteLPS, MessageID and the request body into one request message,
        ''' and returns only the body of the reply. MessageID is ByRef: if a caller passes value A
        ''' and the response carries B, the caller's variable holds B afterwards, or Nothing if the
        ''' response carries none.
        ''' </summary>
        Public Function authentifierUtilisateurProximite(ByVal Security As Teleservices.ServiceAUTH_APCV.SecurityHeaderType, ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV.ContexteLPS, ByRef MessageID As Teleservices.ServiceAUTH_APCV.AttributedURIType, ByVal AuthentifierUtilisateurProximiteReq As Teleservices.ServiceAUTH_APCV.AuthentifierUtilisateurProximiteReqType) As Teleservices.ServiceAUTH_APCV.AuthentifierUtilisateurProximiteRepType
            Dim inValue As Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteRequest = New Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.AuthentifierUtilisateurProximiteReq = AuthentifierUtilisateurProximiteReq
            ' The cast calls the interface member, which this class maps to the request-typed
            ' overload above.
            Dim retVal As Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteResponse = CType(Me,Teleservices.ServiceAUTH_APCV.ServiceAUTH).authentifierUtilisateurProximite(inValue)
            ' Runs only after the call returns; if the channel throws, the caller's MessageID
            ' keeps the value it passed in.
            MessageID = retVal.MessageID
            Return retVal.AuthentifierUtilisateurProximiteRep
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function authentifierUtilisateurProximiteAsync(ByVal request As Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteRequest) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteResponse) Implements Teleservices.ServiceAUTH_APCV.ServiceAUTH.authentifierUtilisateurProximiteAsync
            Return MyBase.Channel.authentifierUtilisateurProximiteAsync(request)
        End Function
        
        ''' <summary>
        ''' Unlike the synchronous form, MessageID is ByVal and the whole response message is
        ''' returned, because the reply does not exist yet when the task is handed back. Read
        ''' MessageID and the body from the completed task's result.
        ''' </summary>
        Public Function authentifierUtilisateurProximiteAsync(ByVal Security As Teleservices.ServiceAUTH_APCV.SecurityHeaderType, ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV.ContexteLPS, ByVal MessageID As Teleservices.ServiceAUTH_APCV.AttributedURIType, ByVal AuthentifierUtilisateurProximiteReq As Teleservices.ServiceAUTH_APCV.AuthentifierUtilisateurProximiteReqType) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteResponse)
            Dim inValue As Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteRequest = New Teleservices.ServiceAUTH_APCV.authentifierUtilisateurProximiteRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.AuthentifierUtilisateurProximiteReq = AuthentifierUtilisateurProximiteReq
            ' No await: the channel's task is returned directly, so faults surface when the caller
            ' awaits it or reads Result.
            Return CType(Me,Teleservices.ServiceAUTH_APCV.ServiceAUTH).authentifierUtilisateurProximiteAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function restituerContexteApCV(ByVal request As Teleservices.ServiceAUTH_APCV.restituerContexteApCVRequest) As Teleservices.ServiceAUTH_APCV.restituerContexteApCVResponse Implements Teleservices.ServiceAUTH_APCV.ServiceAUTH.restituerContexteApCV
            Return MyBase.Channel.restituerContexteApCV(request)
        End Function
        
        ''' <summary>
        ''' Uses the same packing as the authentication call: the caller's MessageID is replaced by
        ''' the reply's, and only the RestituerContexteApCVRep body is returned.
        ''' </summary>
        Public Function restituerContexteApCV(ByVal Security As Teleservices.ServiceAUTH_APCV.SecurityHeaderType, ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV.ContexteLPS, ByRef MessageID As Teleservices.ServiceAUTH_APCV.AttributedURIType, ByVal RestituerContexteApCVReq As Teleservices.ServiceAUTH_APCV.RestituerContexteApCVReqType) As Teleservices.ServiceAUTH_APCV.RestituerContexteApCVRepType
            Dim inValue As Teleservices.ServiceAUTH_APCV.restituerContexteApCVRequest = New Teleservices.ServiceAUTH_APCV.restituerContexteApCVRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.RestituerContexteApCVReq = RestituerContexteApCVReq
            Dim retVal As Teleservices.ServiceAUTH_APCV.restituerContexteApCVResponse = CType(Me,Teleservices.ServiceAUTH_APCV.ServiceAUTH).restituerContexteApCV(inValue)
            MessageID = retVal.MessageID
            Return retVal.RestituerContexteApCVRep
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function restituerContexteApCVAsync(ByVal request As Teleservices.ServiceAUTH_APCV.restituerContexteApCVRequest) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV.restituerContexteApCVResponse) Implements Teleservices.ServiceAUTH_APCV.ServiceAUTH.restituerContexteApCVAsync
            ' Returns the channel's task itself; no continuation runs in this class.
            Return MyBase.Channel.restituerContexteApCVAsync(request)
        End Function
        
        ''' <summary>
        ''' MessageID is only sent here; the reply's MessageID is on the response message the task
        ''' yields.
        ''' </summary>
        Public Function restituerContexteApCVAsync(ByVal Security As Teleservices.ServiceAUTH_APCV.SecurityHeaderType, ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV.ContexteLPS, ByVal MessageID As Teleservices.ServiceAUTH_APCV.AttributedURIType, ByVal RestituerContexteApCVReq As Teleservices.ServiceAUTH_APCV.RestituerContexteApCVReqType) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV.restituerContexteApCVResponse)
            Dim inValue As Teleservices.ServiceAUTH_APCV.restituerContexteApCVRequest = New Teleservices.ServiceAUTH_APCV.restituerContexteApCVRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.RestituerContexteApCVReq = RestituerContexteApCVReq
            Return CType(Me,Teleservices.ServiceAUTH_APCV.ServiceAUTH).restituerContexteApCVAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function detruireContexteApCV(ByVal request As Teleservices.ServiceAUTH_APCV.detruireContexteApCVRequest) As Teleservices.ServiceAUTH_APCV.detruireContexteApCVResponse Implements Teleservices.ServiceAUTH_APCV.ServiceAUTH.detruireContexteApCV
            Return MyBase.Channel.detruireContexteApCV(request)
        End Function
        
        ''' <summary>
        ''' Follows the same pattern for detruireContexteApCV: packs the parts into a request,
        ''' overwrites the caller's MessageID with the reply's, and returns the
        ''' DetruireContexteApCVRep body.
        ''' </summary>
        Public Function detruireContexteApCV(ByVal Security As Teleservices.ServiceAUTH_APCV.SecurityHeaderType, ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV.ContexteLPS, ByRef MessageID As Teleservices.ServiceAUTH_APCV.AttributedURIType, ByVal DetruireContexteApCVReq As Teleservices.ServiceAUTH_APCV.DetruireContexteApCVReqType) As Teleservices.ServiceAUTH_APCV.DetruireContexteApCVRepType
            Dim inValue As Teleservices.ServiceAUTH_APCV.detruireContexteApCVRequest = New Teleservices.ServiceAUTH_APCV.detruireContexteApCVRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.DetruireContexteApCVReq = DetruireContexteApCVReq
            Dim retVal As Teleservices.ServiceAUTH_APCV.detruireContexteApCVResponse = CType(Me,Teleservices.ServiceAUTH_APCV.ServiceAUTH).detruireContexteApCV(inValue)
            MessageID = retVal.MessageID
            Return retVal.DetruireContexteApCVRep
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function detruireContexteApCVAsync(ByVal request As Teleservices.ServiceAUTH_APCV.detruireContexteApCVRequest) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV.detruireContexteApCVResponse) Implements Teleservices.ServiceAUTH_APCV.ServiceAUTH.detruireContexteApCVAsync
            ' Hands the whole request message to the channel and returns its task unchanged.
            Return MyBase.Channel.detruireContexteApCVAsync(request)
        End Function
        
        ''' <summary>
        ''' Builds the request the same way as the synchronous overload, but the caller gets the
        ''' full response message, including its MessageID, from the task.
        ''' </summary>
        Public Function detruireContexteApCVAsync(ByVal Security As Teleservices.ServiceAUTH_APCV.SecurityHeaderType, ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV.ContexteLPS, ByVal MessageID As Teleservices.ServiceAUTH_APCV.AttributedURIType, ByVal DetruireContexteApCVReq As Teleservices.ServiceAUTH_APCV.DetruireContexteApCVReqType) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV.detruireContexteApCVResponse)
            Dim inValue As Teleservices.ServiceAUTH_APCV.detruireContexteApCVRequest = New Teleservices.ServiceAUTH_APCV.detruireContexteApCVRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.DetruireContexteApCVReq = DetruireContexteApCVReq
            ' Every request field is filled before dispatch. A Nothing argument is passed on as
            ' Nothing in the request rather than rejected here.
            Return CType(Me,Teleservices.ServiceAUTH_APCV.ServiceAUTH).detruireContexteApCVAsync(inValue)
        End Function
    End Class
End Namespace

Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Xml
Imports Teleservices
Imports Xunit

<Collection("carte CPS")>
Public Class ServiceCommonTests

    ' The fault as the service's SOAP 1.2 reply carries it, read back as WCF reads it.
    Private Function faute(detail As String) As FaultException
        Dim xml = "<e:Envelope xmlns:e=""http://www.w3.org/2003/05/soap-envelope""><e:Body><e:Fault>" &
                  "<e:Code><e:Value>e:Sender</e:Value><e:Subcode><e:Value xmlns:s=""urn:siram"">s:ERR_CPS</e:Value></e:Subcode></e:Code>" &
                  "<e:Reason><e:Text xml:lang=""fr"">refus</e:Text></e:Reason>" & detail & "</e:Fault></e:Body></e:Envelope>"
        Dim reponse = Message.CreateMessage(XmlReader.Create(New StringReader(xml)), Integer.MaxValue, MessageVersion.Soap12)
        Return New FaultException(MessageFault.CreateFault(reponse, Integer.MaxValue))
    End Function

    ' Every teleservice reports a SOAP fault to the user and its log through GetMessageFault: the
    ' error code is the fault's sub-code, and each detail entry is shown as "code)" then its text.
    <Fact>
    Public Sub FaultWithDetailGivesCodeAndEachDetail()
        Dim code As String = ""
        Dim message = ServiceCommon.GetMessageFault(faute("<e:Detail><erreur xmlns=""urn:siram"" code=""E12"">Carte absente</erreur></e:Detail>"), code)
        Assert.Equal("ERR_CPS", code)
        Assert.StartsWith("erreur lors de l'appel : (ERR_CPS, ", message)
        Assert.Contains("E12)" & Environment.NewLine & Environment.NewLine & "Carte absente", message)
    End Sub

    ' Without detail the message carries the fault's name and reason.
    <Fact>
    Public Sub FaultWithoutDetailGivesHeaderAndReason()
        Dim code As String = ""
        Dim message = ServiceCommon.GetMessageFault(faute(""), code)
        Assert.Equal("ERR_CPS", code)
        Assert.Contains("CODE NAME        : Sender", message)
        Assert.Contains("reason = refus", message)
    End Sub

    ' A fault may carry several detail entries of one name: each is shown.
    <Fact>
    Public Sub FaultWithTwoDetailsOfOneNameGivesBoth()
        Dim code As String = ""
        Dim message = ServiceCommon.GetMessageFault(faute("<e:Detail><erreur xmlns=""urn:siram"" code=""E12"">Carte absente</erreur><erreur xmlns=""urn:siram"" code=""E13"">Carte illisible</erreur></e:Detail>"), code)
        Assert.Contains("E12)" & Environment.NewLine & Environment.NewLine & "Carte absente", message)
        Assert.Contains("E13)" & Environment.NewLine & Environment.NewLine & "Carte illisible", message)
    End Sub
End Class

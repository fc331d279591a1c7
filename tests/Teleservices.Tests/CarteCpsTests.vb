Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports Teleservices
Imports TLSi_AssertionLibrary
Imports Xunit

' The CPS card of stubs/native/cartes (its PIN 1234) in the reader "CPS", read as the start reads it
' once its PIN is typed (fcodepin): ServiceCommon.lireCartePS_CodePin reads the card through the SSV
' library (LordeRia.CDC120), then opens the card's signature session through its PKCS#11 module.
<Collection("carte CPS")>
Public Class CarteCpsTests
    Implements IDisposable

    Private ReadOnly racine As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly dossier As String = Path.Combine(Path.GetTempPath(), "transcam-cps-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        While Not File.Exists(Path.Combine(racine, "TransCAM.sln"))
            racine = Path.GetDirectoryName(racine.TrimEnd("/"c))
        End While
        ' The instance folder, where the assertions are kept (TLSI).
        Directory.CreateDirectory(Path.Combine(dossier, "TLSI"))
        ' The SSV library's folder (fisisv32.ini's repdll), from the checkout's root.
        File.WriteAllLines(Path.Combine(dossier, "fisisv32.ini"), {"[Options]", "repdll=" & Path.Combine(racine, "stubs/native/bin/1.40.14")})
        structures_publiques_generales.fisisv32ini = Path.Combine(dossier, "fisisv32.ini")
        CommonServices.cheminInstanceApplication = dossier
        ' A new assertion factory, as at the program's first card read (another test's stays cached).
        CommonServices.factory = Nothing
        ServiceCommon.G_resCPS = "CPS"
        ServiceCommon.G_resVitale = "Log_SV"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dossier, True)
        ' The folder that AssertionPS makes as "<instance>\TLSI\", where Mono does not map the backslashes.
        If Directory.Exists(dossier & "\TLSI\") Then Directory.Delete(dossier & "\TLSI\", True)
    End Sub

    ' The right PIN makes the card active, which the care sheet's save checks (getCPS_Status), and the
    ' teleservices' assertion then comes out signed by the card's key, with the card's certificate.
    <Fact>
    Public Sub TheRightPinActivatesTheCardWhichSignsTheAssertion()
        Assert.True(ServiceCommon.lireCartePS_CodePin("1234"))
        Assert.Equal(AssertionFactory.CPS_Status.CPS_ACTIVE, ServiceCommon.getCPS_Status())

        AssertionFactory.tempsGenerationAdrUTC = Date.UtcNow
        Dim doc As New XmlDocument With {.PreserveWhitespace = True}
        doc.LoadXml(CommonServices.factory.AssertionPS.ToString(Linq.SaveOptions.DisableFormatting))
        Dim signature As New SignedXml(doc)
        signature.LoadXml(CType(doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)(0), XmlElement))
        Dim certificat = signature.KeyInfo.OfType(Of KeyInfoX509Data)().Single().Certificates(0)
        Assert.Equal(New X509Certificate2(Path.Combine(racine, "stubs/native/cartes/cps-certificat.pem")).Thumbprint, CType(certificat, X509Certificate).GetCertHashString())
        Assert.True(signature.CheckSignature(CType(certificat, X509Certificate2), True))
        Assert.Equal("CPS", doc.GetElementsByTagName("AuthnContextClassRef", "urn:oasis:names:tc:SAML:2.0:assertion")(0).InnerText)
    End Sub

    ' A wrong PIN is refused with the library's message (closed here as the holder closes it), and
    ' the card is not made active: the care sheet's save will ask the PIN again.
    <Fact>
    Public Sub AWrongPinIsRefusedAndTheCardIsNotActivated()
        Dim messages = 0
        Using minuterie As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler minuterie.Tick, Sub()
                                           For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                                               messages += 1
                                               f.Close()
                                           Next
                                       End Sub
            minuterie.Start()
            Assert.False(ServiceCommon.lireCartePS_CodePin("0000"))
        End Using
        Assert.True(messages > 0)
        Assert.NotEqual(AssertionFactory.CPS_Status.CPS_ACTIVE, ServiceCommon.getCPS_Status())
    End Sub
End Class

Imports System.Reflection
Imports Xunit

Public Class FormResourcesTests
    ''' <summary>
    ''' The built forms whose designer reads icons, images, image lists or texts from the form's .resx:
    ''' each one is created (InitializeComponent runs every resources.GetObject) and must not miss one.
    ''' </summary>
    <Fact>
    Public Sub FormsWithDesignerResourcesAreCreated()
        Dim formes = {"TransCAM.CCAMdetailChamp, TransCAM", "TransCAM.CCAMnouveauRegroupement, TransCAM",
                      "TransCAM.FormCreateActeCCAM, TransCAM",
                      "TransCAM.frmDifferencesAdr, TransCAM", "TransCAM.FrmNouveauPatientAdr, TransCAM",
                      "TransCAM.prolongationAssistanceAdresse, TransCAM",
                      "TransCAM_Library.ChoixRegion, TransCAM_Library", "TransCAM_Library.frmChoixCaisse, TransCAM_Library",
                      "TransCAM_Library.frmPJScor, TransCAM_Library",
                      "Teleservices.FrmMail, Teleservices", "Teleservices.rechercheAnnuaire, Teleservices",
                      "Teleservices.fcodepin2, Teleservices"}
        For Each nom In formes
            Dim ctor = Type.GetType(nom, True).GetConstructors(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)(0)
            Dim args = ctor.GetParameters().Select(Function(p) If(p.ParameterType.IsValueType, Activator.CreateInstance(p.ParameterType), Nothing)).ToArray()
            CType(ctor.Invoke(args), IDisposable).Dispose()
        Next
    End Sub
End Class

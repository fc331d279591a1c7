Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

Public Class FormResourcesTests
    ''' <summary>
    ''' Every form of the three VB parts is created (InitializeComponent runs every resources.GetObject
    ''' of its .resx) and disposed; none may miss a resource or find one of another type.
    ''' </summary>
    <Fact>
    Public Sub EveryFormIsCreated()
        ' Not created, and neither reads a resource: destinataireMsSante reads the current patient through
        ' the teleservices' parent interface, which only the library's initialisation sets
        ' (teleservices_librairie); ResultINS needs a found identity (a birth date, an INS history).
        ' Formsoin's constructor shows frmMain's default instance, whose Load initialises the library (reads
        ' the ini, opens the bases, may end the program): the start test opens the care sheet in a real run.
        Dim horsTest = {"Teleservices.destinataireMsSante", "Teleservices.ResultINS", "TransCAM.Formsoin"}
        ' What the start sets before any screen opens: the settings file that the library's tableau des
        ' tiers payants reads its colours from (its name without a command line), the QR code reader
        ' that frmLectQrCode writes to (the care sheet creates it).
        TransCAM_Library.structures_publiques_librairie.tcecini = "tcsoin.ini"
        LordeRia.LectQrCode.lectQrCode_Instance = New LordeRia.LectQrCode
        Dim fautes As New List(Of String)
        For Each asm In {"TransCAM", "TransCAM_Library", "Teleservices"}.Select(AddressOf Assembly.Load)
            For Each t In asm.GetTypes().Where(Function(x) GetType(Form).IsAssignableFrom(x) AndAlso Not x.IsAbstract AndAlso Not horsTest.Contains(x.FullName))
                Dim ctor = t.GetConstructors(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)(0)
                Try
                    CType(ctor.Invoke(ctor.GetParameters().Select(Function(p) Defaut(p.ParameterType)).ToArray()), IDisposable).Dispose()
                Catch ex As TargetInvocationException
                    fautes.Add(t.FullName & ": " & ex.InnerException.ToString())
                End Try
            Next
        Next
        Assert.True(fautes.Count = 0, String.Join(vbLf, fautes))
    End Sub

    ''' <summary>
    ''' Each image that My.Resources names (004 and 002) is in the part's Resources.resx, embedded under the
    ''' name its ResourceManager asks for: the menus, the toolbar and the care sheet show them.
    ''' </summary>
    <Fact>
    Public Sub MyResourcesHoldEveryImageTheyName()
        For Each nom In {"TransCAM.My.Resources.Resources, TransCAM", "Teleservices.My.Resources.Resources, Teleservices"}
            For Each prop In Type.GetType(nom, True).GetProperties(BindingFlags.Static Or BindingFlags.NonPublic).Where(Function(p) p.PropertyType Is GetType(Drawing.Bitmap))
                Assert.True(prop.GetValue(Nothing) IsNot Nothing, nom & ": " & prop.Name)
            Next
        Next
    End Sub

    ''' <summary>An argument as a caller with nothing to pass gives it: empty text, zero, Nothing.</summary>
    Private Shared Function Defaut(type As Type) As Object
        If type Is GetType(String) Then Return ""
        Return If(type.IsValueType, Activator.CreateInstance(type), Nothing)
    End Function
End Class

Imports System.Reflection
Imports Xunit

Public Class UneCopieTests
    ''' <summary>
    ''' The type names still compiled in two parts, each to become one copy (issue 22). This list only
    ''' shrinks: a name made one leaves it.
    ''' </summary>
    Private Shared ReadOnly encoreEnDouble As String() = {
        "accesAdr", "AdrService", "Mutuelles", "Requete", "Resultat", "trfsexml", "vbcartevitale"}

    ''' <summary>
    ''' Each class is compiled once: no top-level type name stands in two of the four parts (the names
    ''' above excepted, until they are one; each of them must still stand twice, else it leaves the list).
    ''' </summary>
    <Fact>
    Public Sub EachClassIsCompiledOnce()
        Dim parts = {"TransCAM", "TransCAM_Library", "Teleservices", "DMPLibrary"}
        Dim noms = parts.SelectMany(Function(p) TypesDe(Assembly.Load(p)).
            Where(Function(t) Not t.IsNested AndAlso Not t.Name.StartsWith("<") AndAlso Not EstDeMy(t)).
            Select(Function(t) New With {.Nom = t.Name, .Part = p})).
            GroupBy(Function(x) x.Nom, StringComparer.OrdinalIgnoreCase).
            Where(Function(g) g.Select(Function(x) x.Part).Distinct().Count() > 1).
            ToDictionary(Function(g) g.Key, Function(g) String.Join(",", g.Select(Function(x) x.Part).Distinct()), StringComparer.OrdinalIgnoreCase)
        Dim enTrop = noms.Keys.Where(Function(n) Not encoreEnDouble.Contains(n, StringComparer.OrdinalIgnoreCase)).Select(Function(n) n & " (" & noms(n) & ")")
        Dim faits = encoreEnDouble.Where(Function(n) Not noms.ContainsKey(n))
        Assert.True(Not enTrop.Any(), "compiled in two parts: " & String.Join(", ", enTrop))
        Assert.True(Not faits.Any(), "compiled once now, to leave the list: " & String.Join(", ", faits))
    End Sub

    Private Shared Function TypesDe(asm As Assembly) As IEnumerable(Of Type)
        Try
            Return asm.GetTypes()
        Catch ex As ReflectionTypeLoadException
            Return ex.Types.Where(Function(t) t IsNot Nothing)
        End Try
    End Function

    ''' <summary>What the compiler makes in each part's My namespace (MyApplication, Resources…).</summary>
    Private Shared Function EstDeMy(t As Type) As Boolean
        Return t.Namespace IsNot Nothing AndAlso (t.Namespace = "My" OrElse t.Namespace.EndsWith(".My") OrElse t.Namespace.Contains(".My."))
    End Function
End Class

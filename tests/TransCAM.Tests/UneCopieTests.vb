Imports System.Reflection
Imports Xunit

Public Class UneCopieTests
    ''' <summary>
    ''' Each class is compiled once: no top-level type stands in two of the four parts under
    ''' one simple name, whatever its namespace (001's TransCAM_Library.StreamUtil and 003's
    ''' DMPLibrary.Tools.StreamUtil would be one class twice), but for the two names that two services'
    ''' different messages share: Requete and Resultat (001's AMC directory, fr.annuaireamc.ws, and
    ''' 002's INSi, ServiceIDIR and ServiceICIR).
    ''' </summary>
    <Fact>
    Public Sub EachClassIsCompiledOnce()
        Dim parts = {"TransCAM", "TransCAM_Library", "Teleservices", "DMPLibrary"}
        Dim deuxClasses = {"Requete", "Resultat"}
        Dim enDouble = parts.SelectMany(Function(p) TypesDe(Assembly.Load(p)).
            Where(Function(t) Not t.IsNested AndAlso Not t.Name.StartsWith("<") AndAlso Not EstDeMy(t)).
            Select(Function(t) New With {.Nom = t.Name, .Part = p})).
            Where(Function(x) Not deuxClasses.Contains(x.Nom)).
            GroupBy(Function(x) x.Nom, StringComparer.OrdinalIgnoreCase).
            Where(Function(g) g.Select(Function(x) x.Part).Distinct().Count() > 1).
            Select(Function(g) g.Key & " (" & String.Join(",", g.Select(Function(x) x.Part).Distinct()) & ")")
        Assert.True(Not enDouble.Any(), "compiled in two parts: " & String.Join(", ", enDouble))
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

' Public entry layer that forwards each diagnostic check to mDiagnostic and returns its Boolean
' result unchanged, and stores the diagnostic file path and progress-text callback on mDiagnostic.
Imports System.Reflection

Public Module interface_entree_debug
    ''' <summary>
    ''' Callback signature for receiving progress messages as one string.
    ''' </summary>
    Public Delegate Sub texteProgressionCallbackMethode(ByVal texte As String)
    Public Function DiagLecteur() As Boolean
        Return mDiagnostic.DiagLecteur
    End Function
    Public Function DiagPOP(ByRef codeps As String, ByRef cleps As String) As Boolean
        Return mDiagnostic.DiagPOP(codeps, cleps)
    End Function
    Public Function DiagSMTP(ByRef codeps As String, ByRef cleps As String) As Boolean
        Return mDiagnostic.DiagSMTP(codeps, cleps)
    End Function
    Public Function DiagDisque() As Boolean
        Return mDiagnostic.DiagDisque
    End Function
    Sub setFichierDiagnostic(ByVal cheminFichier As String)
        mDiagnostic.DiagFichier = cheminFichier
    End Sub
    ''' <summary>
    ''' Stores the delegate on mDiagnostic; passing Nothing simply stores Nothing.
    ''' </summary>
    Sub setTexteProgressionMethode(ByVal methodeTexteProgression As texteProgressionCallbackMethode)
        mDiagnostic.texteProgressionMethode = methodeTexteProgression
    End Sub
End Module

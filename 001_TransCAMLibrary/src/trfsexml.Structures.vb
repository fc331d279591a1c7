' Declares two value types for the trfsexml module: lignexml, which pairs a few scalar fields with
' many unsized arrays, and prestaxml, a flat record whose two Char array fields carry fixed
' lengths for marshalling.
Option Strict Off
Option Explicit On
Partial Module trfsexml

    ''' <summary>
    ''' Being a Structure, assigning a lignexml copies its scalar fields, but the array fields are
    ''' references, so both copies share the same arrays.
    ''' </summary>
    Structure lignexml
        Dim datesaisie As String
        Dim prestasaisie As String
        Dim appasaisi As Integer
        Dim ald As String
        Dim ferie As Boolean
        Dim nuit As Boolean
        Dim codeentente As String
        Dim dateentente As String
        ''' <summary>
        ''' Every array here is Nothing in a new instance and must be ReDim'd before indexing.
        ''' </summary>
        Dim prestfac() As Short
        Dim detail() As String
        Dim prix() As Double
        Dim qd() As String
        Dim cp() As String
        Dim qte() As Double
        Dim pu() As Double
        Dim tauxr() As Double
        Dim just() As String
        Dim rmo() As Boolean
        Dim ep() As String
        Dim datep() As String
        Dim acte() As String
        Dim eccam() As String
        Dim actccam() As String
        Dim ptccam() As String
        Dim assccam() As String
        Dim reccam() As String
        Dim scccam() As String
        Dim modCCAM() As String
        Dim formule() As String
    End Structure

    Structure prestaxml
        Dim presta_Renamed As String
        Dim complementp As String
        Dim quantite As Single
        Dim coefficient As Single
        Dim prixunitaire As Double
        Dim qualifdep As String
        Dim naturemajo As String
        Dim montantpaye As Double
        Dim codjustif As Short
        Dim denombrement As Integer
        Dim rmo As String
        ''' <summary>
        ''' Fixed at 1 char for marshalling, yet still Nothing until allocated.
        ''' </summary>
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public ep() As Char
        ''' <summary>
        ''' Same rule, fixed at 10 chars.
        ''' </summary>
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public datep() As Char
        Dim diviseur As Single
        Dim actedetail As String
        Dim detaildent As String
    End Structure

End Module

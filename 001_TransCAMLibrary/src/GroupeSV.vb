' Holds a numbered record type and an ordered list of string fields, and converts them to and from
' a flat text buffer. In that buffer a six-digit type comes first, each field is preceded by
' FIELD_SEPAR, and one more separator closes it. Fields are appended, removed or resized through
' methods that keep m_FieldsCount as the true count, while m_Fields may hold spare slots. Every
' check goes through ErreurGrave, which shows a message and throws, so nothing after a failed
' check runs. Two debug routines print the fields to a file or to a message box.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Class GroupeSV

    'Cette classe remplace le type de données std SSVBloc et ses fonctions utilitaires GetChamp, SetChamp,
    'Create, SaveToEmplacementPrevu, SaveToNextEmplacementPrevu

    'Constantes de classe
    Private Const FIELD_SEPAR As String = "<#F>"

    'Variables de classe
    Private m_Type As Integer   ' le Type
    ''' <summary>
    ''' Can be longer than m_FieldsCount: it has one slot when the group is empty and two after
    ''' resizing to zero, so only indices below the count hold fields.
    ''' </summary>
    Private m_Fields() As String ' en zero relatif
    Private m_FieldsCount As Integer ' en zero relatif

    ' ----Méthodes liées à l'intialisation de la classe----
    Private Sub Class_Initialize_Renamed()
        m_Type = 0

        'initialement on a un Type à 0 sans aucun champ
        SupprimerChamps()

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ' -----Propriétés-----
    Public Property NombreDeChamps() As Integer
        Get
            NombreDeChamps = m_FieldsCount
        End Get
        Set(ByVal Value As Integer)
            Dim i As Integer

            ' ErreurGrave throws, so a negative value never reaches the ReDim below.
            If Value < 0 Then
                Dim tmp As String = "Tentative de définition d'un nombre de champ inférieur à zéro"
                ErreurGrave(tmp)
            End If

            If Value = 0 Then
                ReDim m_Fields(1)
            Else
                ' Preserve keeps the existing fields. Shrinking drops the tail, and the loop below
                ' then does nothing. Growing from 2 to 4 keeps slots 0 and 1, and the loop blanks
                ' slots 2 and 3.
                ReDim Preserve m_Fields(Value - 1)
            End If
            For i = m_FieldsCount To Value - 1
                m_Fields(i) = ""
            Next i
            m_FieldsCount = Value
        End Set
    End Property

    Public Property TypeDeGroupe() As Integer
        Get
            TypeDeGroupe = m_Type
        End Get
        Set(ByVal Value As Integer)
            m_Type = Value
        End Set
    End Property

    Default Public Property Champ(ByVal index_base0 As Integer) As String
        Get
            ' Checked against the count rather than the array length, because slots past the count
            ' hold no field.
            If index_base0 > (m_FieldsCount - 1) Then
                Dim tmp As String = "Tentative de lecture d'un champ non défini dans le groupe : " & m_Type & " Champ num :  " & index_base0 & ", nombre de champs : " & m_FieldsCount
                ErreurGrave(tmp)
            End If
            Champ = m_Fields(index_base0)
        End Get
        Set(ByVal Value As String)
            If index_base0 > (m_FieldsCount - 1) Then
                Dim tmp As String = "Tentative de mise à jour d'un champ non défini dans le groupe : " & m_Type & " Champ num :  " & index_base0 & ", nombre de champs : " & m_FieldsCount
                ErreurGrave(tmp)
            End If
            m_Fields(index_base0) = Value
        End Set
    End Property
    ''' <summary>
    ''' The versions of the rule bases read back as a group after FISISV_SRT_LireVersion (the BRM of
    ''' the SRT, its first field) and after the STS version (the BRS, its first two fields).
    ''' </summary>
    Public ReadOnly Property InfoBRM1() As String
        Get
            Return Champ(0)
        End Get
    End Property
    Public ReadOnly Property InfoBRS1() As String
        Get
            Return Champ(0)
        End Get
    End Property
    Public ReadOnly Property InfoBRS2() As String
        Get
            Return Champ(1)
        End Get
    End Property
    Public Property Buffer() As String
        Get
            Dim i As Short

            If m_Type = 0 Then
                Dim tmp As String = "Tentative de lecture du buffer avec un type de structure non défini"
                ErreurGrave(tmp)
            End If

            ' Type 12 with fields A and B gives 000012<#F>A<#F>B<#F>, and type 0 never gets here
            ' because of the check above.
            Buffer = VB6.Format(m_Type, "000000")
            For i = 0 To m_FieldsCount - 1
                Buffer = Buffer & FIELD_SEPAR & m_Fields(i)
            Next i
            Buffer = Buffer & FIELD_SEPAR
        End Get
        Set(ByVal Value As String)
            Dim tmpbloc As SSVBloc
            Dim i As Integer

            'Décodage du buffer et affectation dans le groupe local
            tmpbloc = SSVBuffer2Bloc(Trim(Value))

            ' The decoded block replaces the current content: the count is reset and the array is
            ' cut to one slot before AjouterChamp appends each decoded field at m_FieldsCount.
            m_Type = tmpbloc.Type
            m_FieldsCount = 0
            ReDim m_Fields(0)

            For i = 0 To tmpbloc.FieldsCount - 1
                AjouterChamp(tmpbloc.Fields(i))
            Next i
        End Set
    End Property
    Public ReadOnly Property Taillebuffer() As String
        Get
            Dim i As Short

            Taillebuffer = 0

            ' Adds up the same pieces as Buffer without building the string, so the example there
            ' gives 6 + 5 + 5 + 4 = 20. The running total is kept in the String result, and each +
            ' adds numerically because its other operand is a number.
            Taillebuffer = Len(VB6.Format(m_Type, "000000"))
            For i = 0 To m_FieldsCount - 1
                Taillebuffer = Taillebuffer + Len(FIELD_SEPAR & m_Fields(i))
            Next i

            'Champ de clôture
            Taillebuffer = Taillebuffer + Len(FIELD_SEPAR)
        End Get
    End Property

    ' ----Fonctions-----

    Public Sub AjouterChamp(ByRef valeur As String)
        'Redim la variable de stockage
        ReDim Preserve m_Fields(m_FieldsCount)

        'Affectation de la nouvelle valeur
        m_Fields(m_FieldsCount) = valeur
        ' Incremented after the store, so each new field sits at the old count; a third field
        ' lands at index 2.
        m_FieldsCount = m_FieldsCount + 1
    End Sub
    ''' <summary>
    ''' Removes one field by shifting the later ones left, so removing index 1 from A, B, C leaves
    ''' A, C with a count of 2.
    ''' </summary>
    Public Sub SupprimerChamp(ByRef index_base0 As Integer)
        Dim i As Integer
        If index_base0 > (m_FieldsCount - 1) Then
            Dim tmp As String = "Tentative de suppression d'un champ non défini"
            ErreurGrave(tmp)
        End If

        'Décalage des champs
        For i = index_base0 To m_FieldsCount - 2
            m_Fields(i) = m_Fields(i + 1)
        Next i

        'Décrémente le nombre de champ
        m_FieldsCount = m_FieldsCount - 1

        ' An empty group keeps a two-slot array, as NombreDeChamps does when set to zero.
        If m_FieldsCount = 0 Then
            ReDim m_Fields(1)
        Else
            'Redimensionne le tableau de champ
            ReDim Preserve m_Fields(m_FieldsCount - 1)
        End If

    End Sub
    ''' <summary>
    ''' Appends the label with the type, then each field with its 1-based position and bracketed
    ''' length, using file number 69, which is opened and closed here. When numeroGlobalPremierChamp
    ''' is above zero, it advances once per field even if the global number is not printed. Because
    ''' it is ByRef, the caller can number several groups in one continuous run.
    ''' </summary>
    Public Sub ExporterPourDebug(ByRef pLib As String, ByRef pFile As String, Optional ByRef numeroGlobalPremierChamp As Integer = 0)
        'Export dans le fichier spécifié
        Dim i As Integer

        FileOpen(69, pFile, OpenMode.Append)
        PrintLine(69, pLib & m_Type)
        For i = 0 To m_FieldsCount - 1
            If (numeroGlobalPremierChamp > 0) Then
                ' The global number is printed only when export_pasdenum in FORCAGE_DEBUG reads 0,
                ' and the call passes 1 as its default.
                If GetPrivateProfileint("FORCAGE_DEBUG", "export_pasdenum", 1, tcecini) = 0 Then
                    PrintLine(69, vbTab & VB6.Format(i + 1, "000") & " / " & VB6.Format(numeroGlobalPremierChamp, "00000") & " > " & m_Fields(i) & " [" & Len(m_Fields(i)) & "]")
                Else
                    PrintLine(69, vbTab & VB6.Format(i + 1, "000") & " > " & m_Fields(i) & " [" & Len(m_Fields(i)) & "]")
                End If
                numeroGlobalPremierChamp = numeroGlobalPremierChamp + 1
            Else
                PrintLine(69, vbTab & VB6.Format(i + 1, "000") & " > " & m_Fields(i) & " [" & Len(m_Fields(i)) & "]")
            End If
        Next i
        FileClose(69)
    End Sub

    Public Function AfficherPourDebug(Optional ByRef message As String = "", Optional ByRef Boutons As Short = 0, Optional ByRef titre As String = "", Optional ByRef numeroGlobalPremierChamp As Integer = 0) As Short
        Dim i, j As Integer
        Dim temp, temp2 As String
        Dim tronque As String
        Dim car As String

        temp = message & " [" & m_Type & "]" & vbCrLf & vbCrLf
        For i = 0 To m_FieldsCount - 1
            ' Fields longer than 300 characters show their first and last 150 characters, while
            ' the bracketed length still reports the full length.
            If Len(m_Fields(i)) > 300 Then
                tronque = Left(m_Fields(i), 150) & ".../..." & Right(m_Fields(i), 150)
            Else
                tronque = m_Fields(i)
            End If

            'Remplacement des caractères spéciaux : les 0 deviennent des _
            temp2 = ""
            For j = 1 To Len(tronque)
                car = Mid(tronque, j, 1)
                If Asc(car) = 0 Then
                    temp2 = temp2 + "_"
                Else
                    temp2 = temp2 + car
                End If
            Next j

            If numeroGlobalPremierChamp > 0 Then
                temp = temp & VB6.Format(i + 1, "000") & " / " & VB6.Format(numeroGlobalPremierChamp, "00000") & " > " & temp2 & " [" & Len(m_Fields(i)) & "]" & vbCrLf
                numeroGlobalPremierChamp = numeroGlobalPremierChamp + 1
            Else
                temp = temp & VB6.Format(i + 1, "000") & " > " & temp2 & " [" & Len(m_Fields(i)) & "]" & vbCrLf
            End If
        Next i

        ' 64 is the information-icon style. The returned Short is the MsgBox result for the button
        ' pressed.
        If Boutons = 0 Then Boutons = 64
        If Len(titre) = 0 Then titre = "Affichage d'un GroupeSV"

        AfficherPourDebug = MsgBox(temp, Boutons, titre)
    End Function

    ''' <summary>
    ''' Shows the error first and then throws. Every check in the class relies on this throw to stop
    ''' the calling code.
    ''' </summary>
    Private Sub ErreurGrave(ByRef msg As String)
        MsgBox("Erreur rencontrée dans la classe GroupeSV : " & vbNewLine & msg, MsgBoxStyle.Critical, "Erreur dans GroupeSV")
        Throw New Exception("Erreur rencontrée dans la classe GroupeSV : " & vbNewLine & msg)
    End Sub

    Public Sub SupprimerChamps()
        m_FieldsCount = 0
        ' Leaves one unused slot, so the count alone marks the group as empty.
        ReDim m_Fields(0)
    End Sub
End Class

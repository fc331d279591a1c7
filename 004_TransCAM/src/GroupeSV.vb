Option Compare Text
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class GroupeSV

    '*********************************************************
    'Constantes
    Const FIELD_SEPAR As String = "<#F>"


    '*********************************************************
    'Variables membres de la classe
    Private m_Type As Integer 'Type du GroupeSV
    Private m_Fields() As String 'Tableau contenant les données du GroupeSV eux-mêmes
    Private m_FieldsCount As Integer 'Compteur des données dans le GroupeSV


    '*********************************************************
    'Initialisation de la classe
    Private Sub Class_Initialize_Renamed()
        m_Type = 0
        SupprimerChamps()
    End Sub

    Sub New()
        Class_Initialize_Renamed()
    End Sub

    '*********************************************************
    'Propriétés de la classe


    'Nombre de données dans le GroupeSV
    Public Property NombreDeChamps() As Integer
        Get
            NombreDeChamps = m_FieldsCount
        End Get
        Set(ByVal Value As Integer)
            Dim i As Integer

            If Value < 0 Then
                ' ErreurGrave shows the message and then ends the whole process, so it never
                ' returns to the caller.
                ErreurGrave("Tentative de définition d'un nombre de champ inférieur à zéro")
                End
            End If
            ' At zero the array keeps a few empty slots while the count is 0. Growing fills the
            ' new slots with "", and shrinking drops the last fields.
            If Value = 0 Then
                ReDim m_Fields(1)
            Else
                ReDim Preserve m_Fields(Value - 1)
            End If

            For i = m_FieldsCount To Value - 1
                m_Fields(i) = ""
            Next i

            m_FieldsCount = Value
        End Set
    End Property

    'Type du GroupeSV
    Public Property TypeDeGroupe() As Integer
        Get
            TypeDeGroupe = m_Type
        End Get
        Set(ByVal Value As Integer)
            m_Type = Value
        End Set
    End Property


    'Accesseur à une donnée du GroupeSV
    'Ecriture :
    'G.Champ(2) = "7000000000"  '-->  ici, le champ à l'index 2 est écrit
    'Lecture :
    'Variable$ = G.Champ(5)  '-->  ici, la variable contient la valeur du CONTENU
    'du Champ 5 du GroupeSV. Donc, on accède directement au contenu du Champ 5 sans
    'se préocupper de la façon dont il est structuré en sous-éléments.
    Default Public Property Champ(ByVal index_base0 As Integer) As String
        Get
            If index_base0 > m_FieldsCount - 1 Then
                ErreurGrave("Tentative de lecture d'un champ non défini")
                End
            End If
            Champ = m_Fields(index_base0)
        End Get
        Set(ByVal Value As String)
            If index_base0 > m_FieldsCount - 1 Then
                ErreurGrave("Tentative de mise à jour d'un champ non défini")
                End
            End If
            m_Fields(index_base0) = Value
        End Set
    End Property


    'Tampon du GroupeSV (utilise par la suite dans les fichiers et le presse-papier)
    'Lecture :
    'Variable$ = G.Buffer  '-->  ici, la variable contient le buffer du GroupeSV
    'Ecriture :
    'G.Buffer = Variable$  '-->  ici, cela provoque l'analyse du buffer contenu dans
    'Variable$ et se traduit par l'attribution des différentes parties du buffer
    'dans les différents champs, dans les bons ordres d'apparition.
    Public Property Buffer() As String
        Get
            Dim Tampon As String
            Dim Scan As Short

            ' Type 0 means no type has been set yet, which is the state right after construction.
            If m_Type = 0 Then
                ErreurGrave("Tentative de lecture du buffer avec un type de structure non défini")
                End
            End If

            ' The type is written as six zero-padded digits, so type 12 with fields "A" and "B"
            ' gives "000012<#F>A<#F>B<#F>". A separator always closes the buffer, even with no
            ' fields.
            Tampon = VB6.Format(m_Type, "000000")
            For Scan = 0 To m_FieldsCount - 1
                Tampon = Tampon & FIELD_SEPAR & m_Fields(Scan)
            Next Scan

            Tampon = Tampon & FIELD_SEPAR
            Buffer = Tampon
        End Get
        Set(ByVal Value As String)
            Dim Bloc As InterfaceSSV.SSVBloc
            Dim Scan As Integer

            ' The value is trimmed before parsing. The type and every field are then replaced by
            ' what the bloc holds, and nothing of the previous content is kept.
            Bloc = InterfaceSSV.SSVBuffer2Bloc(Trim(Value))

            m_Type = Bloc.Type
            m_FieldsCount = 0
            ReDim m_Fields(0)
            ' Fields are added one by one so that m_FieldsCount ends equal to Bloc.FieldsCount.
            For Scan = 0 To Bloc.FieldsCount - 1
                AjouterChamp(Bloc.Fields(Scan))
            Next Scan
        End Set
    End Property

    Public ReadOnly Property Taillebuffer() As String
        Get
            Dim Tampon As String
            Dim Scan As Short

            Tampon = 0
            ' This returns the length the Buffer getter would produce, summed as numbers despite
            ' the String type. For the example above it is 6 + 5 + 5 + 4 = 20. Unlike Buffer, type
            ' 0 is not rejected here.
            Tampon = Len(VB6.Format(m_Type, "000000"))
            For Scan = 0 To m_FieldsCount - 1
                Tampon = Tampon + Len(FIELD_SEPAR & m_Fields(Scan))
            Next Scan
            Tampon = Tampon + Len(FIELD_SEPAR)
            Taillebuffer = Tampon
        End Get
    End Property


    '*********************************************************
    'Méthodes de la classe


    'Ajouter un champ à un GroupeSV. Attention, cette fonction force la création
    'du champ à la fin du GroupeSV. Il est inévitable derrière de faire la diférence
    'entre la valeur "" (rien) et une erreur (champ non défini).
    Public Sub AjouterChamp(ByRef valeur As String)
        ' The array always has at least m_FieldsCount slots, so this grows it to exactly one more.
        ReDim Preserve m_Fields(m_FieldsCount)
        m_Fields(m_FieldsCount) = valeur
        m_FieldsCount = m_FieldsCount + 1
    End Sub


    'Supprimer un champ du GroupeSV. Attention, comme le tableau est une seule et même
    'structure, toutes les indexes vont être décalées en conséquence.
    Public Sub SupprimerChamp(ByRef index_base0 As Integer)
        Dim Scan As Integer

        If index_base0 > m_FieldsCount - 1 Then
            ErreurGrave("Tentative de suppression d'un champ non défini")
            End
        End If

        ' Every field after the removed one moves down one index, so indexes held by callers
        ' shift.
        For Scan = index_base0 To m_FieldsCount - 2
            m_Fields(Scan) = m_Fields(Scan + 1)
        Next

        m_FieldsCount = m_FieldsCount - 1

        If m_FieldsCount = 0 Then
            ReDim m_Fields(1)
        Else
            ReDim Preserve m_Fields(m_FieldsCount - 1)
        End If
    End Sub


    'Exporter le groupeSV en déboggage dans un fichier texte
    Public Sub ExporterPourDebug(ByRef pLib As String, ByRef pFile As String, Optional ByRef numeroGlobalPremierChamp As Integer = 0)

        Dim tc As Integer

        ' File number 69 is fixed, and lines are appended to whatever the file already holds.
        FileOpen(69, pFile, OpenMode.Append)
        PrintLine(69, pLib & Me.m_Type)
        For tc = 0 To m_FieldsCount - 1
            If (numeroGlobalPremierChamp) > 0 Then
                ' The global number is written only when the ini key reads 0. With the key absent
                ' it defaults to 1 and the number is left out.
                If declare32.GetPrivateProfileint("FORCAGE_DEBUG", "export_pasdenum", 1, donfds.tcecini) = 0 Then
                    PrintLine(69, vbTab & VB6.Format(tc + 1, "000") & " / " & VB6.Format(numeroGlobalPremierChamp, "00000") & " > " & Me.m_Fields(tc) & " [" & Len(Me.m_Fields(tc)) & "]")
                Else
                    PrintLine(69, vbTab & VB6.Format(tc + 1, "000") & " > " & Me.m_Fields(tc) & " [" & Len(Me.m_Fields(tc)) & "]")
                End If

                ' numeroGlobalPremierChamp is ByRef and keeps counting, so the caller gets the
                ' next number to pass for a following group.
                numeroGlobalPremierChamp = numeroGlobalPremierChamp + 1
            Else
                PrintLine(69, vbTab & VB6.Format(tc + 1, "000") & " > " & Me.m_Fields(tc) & " [" & Len(Me.m_Fields(tc)) & "]")
            End If
        Next tc
        FileClose(69)
    End Sub

    'Afficher le GroupeSV, pour débogage
    Public Function AfficherPourDebug(Optional ByRef message As String = "", Optional ByRef Boutons As Short = 0, Optional ByRef titre As String = "", Optional ByRef numeroGlobalPremierChamp As Integer = 0) As Short
        Dim Scan As Integer
        Dim TamponCompletAffichage As String
        Dim TamponChamp As String
        Dim TamponAfficheNum As String

        Dim courrant As Integer
        Dim MonCarAffichage As String
        Dim iasc As Integer

        TamponCompletAffichage = message & " [" & Me.m_Type & "]" & vbCrLf & vbCrLf

        For Scan = 0 To m_FieldsCount - 1
            'D'abord, le champ qu'on envisage va être tronqué à 300 caractères :
            If Len(m_Fields(Scan)) > 300 Then
                TamponChamp = Left(m_Fields(Scan), 150) & ".../..." & Right(m_Fields(Scan), 150)
            Else
                TamponChamp = m_Fields(Scan)
            End If

            TamponAfficheNum = ""
            'on va ajouter chaque caractère à ce tampon
            For courrant = 1 To Len(TamponChamp)
                'récupérer le code ascii du caractère courant
                MonCarAffichage = Mid(TamponChamp, courrant, 1)
                iasc = Asc(MonCarAffichage)
                'tester ce code ascii et remplacer le caractère 0 par "_"
                If (iasc = 0) Then
                    'comme c'est 0, on remplace par "_"
                    TamponAfficheNum = TamponAfficheNum & "_"
                Else
                    'C'est un caractère imprimable, on le met tel quel (normal)
                    TamponAfficheNum = TamponAfficheNum & MonCarAffichage
                End If
            Next courrant


            If (numeroGlobalPremierChamp) > 0 Then
                TamponCompletAffichage = TamponCompletAffichage & VB6.Format(Scan + 1, "000") & " / " & VB6.Format(numeroGlobalPremierChamp, "00000") & " > " & TamponAfficheNum & " [" & Len(Me.m_Fields(Scan)) & "]" & vbCrLf
                numeroGlobalPremierChamp = numeroGlobalPremierChamp + 1
            Else
                TamponCompletAffichage = TamponCompletAffichage & VB6.Format(Scan + 1, "000") & " > " & TamponAfficheNum & " [" & Len(Me.m_Fields(Scan)) & "]" & vbCrLf
            End If
        Next Scan

        ' Boutons and titre are ByRef, so these defaults are also written back to the caller's
        ' variables.
        If Boutons = 0 Then
            Boutons = vbInformation
        End If
        If Len(titre) = 0 Then
            titre = "Affichage d'un GroupeSV"
        End If
        ' The return value is the button the user clicked.
        AfficherPourDebug = MsgBox(TamponCompletAffichage, Boutons, titre)
    End Function


    'Affichage d'une erreur grave dans la classe GroupeSV.
    Private Sub ErreurGrave(ByRef msg As String)

        MsgBox("Erreur rencontrée dans la classe GroupeSV : " & vbCrLf & msg, MsgBoxStyle.Critical, "Erreur dans GroupeSV")
        End
    End Sub


    'Efface tous les champs d'un GroupeSV
    Public Sub SupprimerChamps()
        ' One empty slot is kept, so AjouterChamp can extend the array from here.
        m_FieldsCount = 0
        ReDim m_Fields(0)
    End Sub


End Class

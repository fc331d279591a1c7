' Writes patient-record entries into a DAO database and reads back when a patient's file last
' changed. Entries cover consultations, ordonnances, courrier/cro/correspondance file links,
' "objinfo" rows in objet, confreres, medtraitant rows and specialites. Most creators open a
' recordset, call AddNew, fill columns, call Update and return the new identifier, taken as the
' table maximum plus one or from BaseUtil. The file-based helpers first put a file into the target
' folder, then call CreerLienFichier to index it and optionally creerobjetinfoconsult to attach it
' to a consultation, advancing the caller's object counter by reference. The datemaj values
' written here are what DernièreModificationDossier later compares. Option Compare Text makes
' string = comparisons in this file case-insensitive.
Option Compare Text

Imports FisiBase
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Declares no fields; each method works only on the database and arguments passed to it.
''' </summary>
Public Class TLB_IxraNix

    ''' <summary>
    ''' créera la consultation f-s+f-s dans la base pour un patient et une date
    ''' </summary>
    Function CreerConsultation(db As DAO.Database, identpatient As Integer, dateconsult As Date, consultant As String, motif As String, texte As String, Optional rtf As String = "") As Integer

        ' The function result is set explicitly by the Return at the end; this zero only matters
        ' if an exception leaves the function early.
        CreerConsultation = 0


        ' The new identifier is the current maximum plus one. For example, a maximum of 41 gives
        ' 42, and an empty table (Null max) gives 1.
        Dim derrconsult As Integer = 0
        Dim rh As DAO.Recordset = db.OpenRecordset("select max(identconsultation) as max from consultation")
        If rh.EOF Then
            derrconsult = 1
        ElseIf IsDBNull(rh.Fields("max").Value) Then
            derrconsult = 1
        Else
            derrconsult = rh.Fields("max").Value + 1
        End If
        rh.Close()
        rh = Nothing
        ' This query serves only as an updatable recordset for AddNew; no existing row is read
        ' from it.
        rh = db.OpenRecordset("select * from consultation where identconsultation = 0")
        rh.AddNew()
        rh.Fields("identconsultation").Value = derrconsult
        rh.Fields("identifiant").Value = identpatient
        rh.Fields("texte").Value = texte
        ' rtf defaults to "", so the column is written as "" unless the caller explicitly passes
        ' Nothing, in which case it is left untouched.
        If Not IsNothing(rtf) Then
            rh.Fields("rtf").Value = rtf
        End If
        rh.Fields("date").Value = dateconsult
        rh.Fields("consultant").Value = consultant
        rh.Fields("motif").Value = motif

        ' datemaj takes the consultation date rather than the current time, and
        ' DernièreModificationDossier relies on it.
        rh.Fields("datemaj").Value = dateconsult

        rh.Update()
        rh.Close()
        rh = Nothing

        Return derrconsult


    End Function

    ''' <summary>
    ''' Adds a row to courrier, cro or correspondance depending on typ and returns the identifier
    ''' given to that row. The row's nom is cut to 250 characters. Dates are written only when
    ''' datefic is a valid date; the default Nothing passes the DBNull test but fails IsDate, so no
    ''' date column is written.
    ''' </summary>
    Function CreerLienFichier(ByVal typ As eCreerLienFichier, db As DAO.Database, idpatient As Integer, nom As String, nomfichier As String, Optional datefic As Object = Nothing) As Integer
        Dim myutil As New TLB_Outils
        ' on crée le lien pour le fichier de consult directe
        Dim tsel As String = ""
        Dim tid As String = ""
        ' The table name and its identifier column are chosen together, since the SQL and every
        ' Fields(tid) below depend on the pair.
        Select Case typ
            Case eCreerLienFichier.CreerCourrier
                tsel = "courrier"
                tid = "identcourrier"
            Case eCreerLienFichier.CreerCRO
                tsel = "cro"
                tid = "identcro"
            Case eCreerLienFichier.CreerCorrespondance
                tsel = "correspondance"
                tid = "identcorrespondance"
            Case Else
                CreerLienFichier = 0
        End Select
        Dim rh As DAO.Recordset = db.OpenRecordset("select * from " & tsel & " where " & tid & " = 0")
        rh.AddNew()
        ' Identifier is one above the value BaseUtil.RécupererIdentMax returns for the chosen
        ' table and column.
        rh.Fields(tid).Value = BaseUtil.RécupererIdentMax(db, tsel, tid, True) + 1
        rh.Fields("nom").Value = Microsoft.VisualBasic.Left(nom, 250)
        rh.Fields("nomfichier").Value = nomfichier
        rh.Fields("identifiant").Value = idpatient
        If Not IsDBNull(datefic) Then
            If IsDate(datefic) Then
                ' pas pour un courrier : on a une date de rdv future et sinon on a la date de rédaction pour les autres
                If Not LCase(tsel) = "correspondance" Then
                    rh.Fields("date").Value = datefic
                End If
                'le datecre sur la correspondance de fis est la date de création par correspondant sinon on met la date courante création
                rh.Fields("datemaj").Value = datefic
            End If
        End If
        ' Read before Update, so the caller gets the identifier assigned above.
        CreerLienFichier = rh.Fields(tid).Value
        rh.Update()
        rh.Close()
        rh = Nothing
    End Function
    ''' <summary>
    ''' The numeric values select the target table in CreerLienFichier: 1 is courrier, 2 is cro, 3
    ''' is correspondance.
    ''' </summary>
    Enum eCreerLienFichier
        CreerCourrier = 1
        CreerCRO = 2
        CreerCorrespondance = 3
    End Enum

    ''' <summary>
    ''' Same pattern as CreerConsultation, applied to the Ordonnance table. The maximum is read
    ''' through a snapshot and the new row is added through a dynaset. Both date and datemaj receive
    ''' dateconsult.
    ''' </summary>
    Function CreerOrdonnance(db As DAO.Database, identpatient As Integer, dateconsult As Date, consultant As String, texte As String, Optional rtf As String = "", Optional texte2 As String = "") As Integer

        CreerOrdonnance = 0

        ' Example: with Ordonnance holding identifiers up to 9, the new row gets 10. An empty
        ' table gives 1.
        Dim identord As Integer = 0
        Dim rh As DAO.Recordset = db.OpenRecordset("select max(identOrdonnance) as max from Ordonnance", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rh.EOF Then
            identord = 1
        ElseIf IsDBNull(rh.Fields("max").Value) Then
            identord = 1
        Else
            identord = rh.Fields("max").Value + 1
        End If
        rh.Close()
        rh = Nothing
        rh = db.OpenRecordset("select * from Ordonnance where identOrdonnance = 0", DAO.RecordsetTypeEnum.dbOpenDynaset)
        rh.AddNew()
        rh.Fields("identOrdonnance").Value = identord
        rh.Fields("identifiant").Value = identpatient
        rh.Fields("texte").Value = texte
        If Not IsNothing(rtf) Then
            rh.Fields("rtf").Value = rtf
        End If
        ' As with rtf, texte2 is written as "" by default and skipped only when the caller passes
        ' Nothing.
        If Not IsNothing(texte2) Then
            rh.Fields("texte2").Value = texte2
        End If
        rh.Fields("date").Value = dateconsult
        rh.Fields("datemaj").Value = dateconsult
        rh.Fields("consultant").Value = consultant

        rh.Update()
        rh.Close()
        rh = Nothing

        Return identord


    End Function

    ''' <summary>
    ''' Appends an "objinfo" row to objet, attached to consultation identconsult, with the
    ''' identifier identobj chosen by the caller. The function assigns no result, so it returns the
    ''' Integer default of 0.
    ''' </summary>
    Function creerobjetinfoconsult(ByRef db As DAO.Database, identpatient As Integer, dateconsult As Date, nom As String, chemin As String, identconsult As Integer, identobj As Integer) As Integer
        ' dbAppendOnly opens the recordset for adding only, so existing objet rows are not loaded.
        Dim rh As DAO.Recordset = db.OpenRecordset("select * from objet", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
        rh.AddNew()
        rh.Fields("identobjet").Value = identobj
        rh.Fields("typeobjet").Value = "objinfo"
        rh.Fields("attachobjet").Value = "consultation"
        rh.Fields("identattach").Value = identconsult
        rh.Fields("identpatient").Value = identpatient
        rh.Fields("nomfichier").Value = nom
        rh.Fields("dateobjet").Value = dateconsult
        rh.Fields("chemin").Value = chemin
        rh.Fields("datemaj").Value = dateconsult
        rh.Update()
        rh.Close()

    End Function

    ''' <summary>
    ''' Copies a scanned file into chemin, indexes it as a correspondance and optionally attaches an
    ''' info object. chemin is concatenated directly with the file name, so it must end with a path
    ''' separator. An empty ficentree does nothing.
    ''' </summary>
    Function Creercorrespondancelienfichier(ByRef db As DAO.Database, identpatient As Integer, dateconsult As Date, consultant As String, nom As String, identc As Integer, ficentree As String, chemin As String, avecobjinfo As Boolean, Optional ByRef identconsult As Integer = Nothing, Optional ByRef identobj As Integer = Nothing) As Integer
        ' on vient de récupérer le courrier en PDF scanné : faut faire la copie, l'indexation et éventuellement l'objet info
        If Not ficentree = "" Then
            ' Extension is the text after the last dot. For example, "C:\scan\lettre.pdf" has
            ' length 18 and its last dot at 15, so Right takes 3 characters: "pdf". A name without
            ' a dot yields the whole string.
            Dim exten As String = Microsoft.VisualBasic.Right(ficentree, (Microsoft.VisualBasic.Len(ficentree) - InStrRev(ficentree, ".", , CompareMethod.Text)))
            ' On regarde si c'est un fichier local (D:) ou réseau \\ , c'est pas un fichier PDF mais un ID de Doccle
            If UCase(Microsoft.VisualBasic.Left(ficentree, 2)) = "D:" Or Microsoft.VisualBasic.Left(ficentree, 2) = "\\" Then
                ' On ne fait rien avec un ID de Doccle collé manuellement
            Else
                Dim identcor As Integer
                ' Dir returns "" when the file does not exist, which selects the placeholder
                ' branch below.
                If Dir(ficentree) <> "" Then
                    ' Target name is "co" plus identc padded to six digits plus the extension. For
                    ' example, identc 123 and "pdf" give "co000123.pdf".
                    FileSystem.FileCopy(ficentree, chemin & "co" & VB6.Format(identc, "000000") & "." & exten)
                    identcor = CreerLienFichier(eCreerLienFichier.CreerCorrespondance, db, identpatient, nom & " " & VB6.Format(dateconsult, "dd/mm/yyyy"), chemin & "co" & VB6.Format(identc, "000000") & "." & exten, dateconsult)
                    If avecobjinfo Then
                        ' identobj is ByRef, so the caller's counter advances by one for each
                        ' object created and the next call gets a fresh identifier.
                        identobj += 1
                        identcor = creerobjetinfoconsult(db, identpatient, dateconsult, "cor" & VB6.Format(identcor, "#####0"), chemin, identconsult, identobj)
                    End If
                Else
                    ' pas de fichier correspondant, peut-être le gestionnaire de correspondance du bio est off
                    identcor = CreerLienFichier(eCreerLienFichier.CreerCorrespondance, db, identpatient, nom & " " & VB6.Format(dateconsult, "dd/mm/yyyy"), chemin & "conontrouve.txt", dateconsult)
                    ' The correspondance row is still created, pointing at "conontrouve.txt" in
                    ' chemin, so the entry appears in the patient's file even without the scan.
                    If avecobjinfo Then
                        identobj += 1
                        identcor = creerobjetinfoconsult(db, identpatient, dateconsult, "cor" & VB6.Format(identcor, "#####0"), chemin, identconsult, identobj)
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes rtf text to chemin plus "co" plus six-digit identc plus ".rtf", indexes it as a
    ''' correspondance and optionally attaches an info object. chemin must end with a separator.
    ''' </summary>
    Function Creercorrespondancedepuisrtf(ByRef db As DAO.Database, identpatient As Integer, dateconsult As Date, consultant As String, nom As String, rtf As String, identc As Integer, chemin As String, avecobjinfo As Boolean, Optional ByRef identconsult As Integer = Nothing, Optional ByRef identobj As Integer = Nothing) As Integer
        ' on créee une correspondance dans ixranix depuis une lettre rtf

        FileSystem.FileOpen(1, chemin & "co" & VB6.Format(identc, "000000") & ".rtf", OpenMode.Output)
        ' OpenMode.Output replaces any existing file of that name. PrintLine adds a line ending
        ' after the text. File number 1 must not already be open elsewhere when this runs.
        FileSystem.PrintLine(1, rtf)
        FileSystem.FileClose(1)
        CreerLienFichier(eCreerLienFichier.CreerCorrespondance, db, identpatient, nom & " " & VB6.Format(dateconsult, "dd/mm/yyyy"), chemin & "co" & VB6.Format(identc, "000000") & ".rtf", dateconsult)
        If avecobjinfo Then
            identobj += 1
            ' Here the object name is built from identc, not from the identifier returned by
            ' CreerLienFichier.
            creerobjetinfoconsult(db, identpatient, dateconsult, "cor" & VB6.Format(identc, "#####0"), chemin, identconsult, identobj)
        End If

    End Function

    ''' <summary>
    ''' Same flow as Creercorrespondancedepuisrtf, but the file uses the "cr" prefix and the row
    ''' goes into courrier. nom is stored without an appended date, and both date and datemaj get
    ''' dateconsult.
    ''' </summary>
    Function Creercourrierdepuisrtf(ByRef db As DAO.Database, identpatient As Integer, dateconsult As Date, consultant As String, nom As String, rtf As String, identc As Integer, chemin As String, avecobjinfo As Boolean, Optional ByRef identconsult As Integer = Nothing, Optional ByRef identobj As Integer = Nothing) As Integer
        ' on créee un courrier dans ixranix depuis une lettre rtf
        ' utilisé pour un courrier (par exemple lettre d'annulation de RDV
        FileSystem.FileOpen(1, chemin & "cr" & VB6.Format(identc, "000000") & ".rtf", OpenMode.Output)
        FileSystem.PrintLine(1, rtf)
        FileSystem.FileClose(1)
        CreerLienFichier(eCreerLienFichier.CreerCourrier, db, identpatient, nom, chemin & "cr" & VB6.Format(identc, "000000") & ".rtf", dateconsult)
        If avecobjinfo Then
            identobj += 1
            creerobjetinfoconsult(db, identpatient, dateconsult, "cou" & VB6.Format(identc, "#####0"), chemin, identconsult, identobj)
        End If
    End Function

    ''' <summary>
    ''' Returns 780 when the recherchetype table can be opened and 770 otherwise. On Error Resume
    ''' Next turns a failed open into the lower value instead of an exception.
    ''' </summary>
    Function VersionBaseIxraNix(ByRef d As DAO.Database) As Integer
        ' Preset so the function still returns 770 when the OpenRecordset below fails.
        VersionBaseIxraNix = 770
        Static rs As DAO.Recordset
        On Error Resume Next
        rs = d.OpenRecordset("select * from recherchetype")
        If Err.Number = 0 Then VersionBaseIxraNix = 780
        rs.Close()
        rs = Nothing
    End Function

    Function DernièreModificationDossier(ByRef db As DAO.Database, idpat As Integer) As Date
        ' Starting floor of 1 January 1900. A date at or before it never replaces the result, and
        ' the floor is also what is returned for a base older than 780 or an unknown patient.
        DernièreModificationDossier = "01/01/1900"
        If Not Me.VersionBaseIxraNix(db) >= 780 Then Exit Function

        Dim rh As DAO.Recordset = Nothing
        Dim datecourante As Date
        ' idpat is an Integer, so the concatenated SQL receives only a number.
        rh = db.OpenRecordset("select datemaj, datecre from patient where identifiant = " & idpat)
        If rh.EOF Then
            rh.Close()
            rh = Nothing
            Exit Function
        End If
        ' DateZeroSiNull maps Null to the OLE zero date, 30 December 1899, which is earlier than
        ' the floor. A missing date therefore never becomes the result.
        datecourante = DateZeroSiNull(rh.Fields("datecre"))
        If datecourante > DernièreModificationDossier Then
            DernièreModificationDossier = datecourante
        End If
        datecourante = DateZeroSiNull(rh.Fields("datemaj"))
        If datecourante > DernièreModificationDossier Then
            DernièreModificationDossier = datecourante
        End If
        rh.Close()
        rh = Nothing

        ' la base me semble constituée pour tout patient d'une création dans la table patient et d'autre pour la dernière
        ' saisie de soins.

        rh = db.OpenRecordset("select max(datemaj) as maxdate from consultation where identifiant = " & idpat)
        If Not rh.EOF Then
            ' si pas de soins pour ce patient pas de current
            datecourante = DateZeroSiNull(rh.Fields("maxdate"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
        End If
        rh.Close()
        rh = Nothing
        rh = db.OpenRecordset("select max(datemaj) as maxdate from courrier where identifiant = " & idpat)
        If Not rh.EOF Then
            ' si pas de soins pour ce patient pas de current
            datecourante = DateZeroSiNull(rh.Fields("maxdate"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
        End If
        rh.Close()
        rh = Nothing
        rh = db.OpenRecordset("select max(datemaj) as maxdate from cro where identifiant = " & idpat)
        If Not rh.EOF Then
            ' si pas de soins pour ce patient pas de current
            datecourante = DateZeroSiNull(rh.Fields("maxdate"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
        End If
        rh.Close()
        rh = Nothing
        rh = db.OpenRecordset("select max(datemaj) as maxdate from correspondance where identifiant = " & idpat)
        If Not rh.EOF Then
            ' si pas de soins pour ce patient pas de current
            datecourante = DateZeroSiNull(rh.Fields("maxdate"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
        End If
        rh.Close()
        rh = Nothing
        ' objet links patients through identpatient and is dated by dateobjet, unlike the other
        ' tables, which use identifiant and datemaj.
        rh = db.OpenRecordset("select max(dateobjet) as maxdate from objet where identpatient = " & idpat)
        If Not rh.EOF Then
            ' si pas de soins pour ce patient pas de current
            datecourante = DateZeroSiNull(rh.Fields("maxdate"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
        End If
        rh.Close()
        rh = Nothing
        rh = db.OpenRecordset("select max(datemaj) as maxdate from ordonnance where identifiant = " & idpat)
        If Not rh.EOF Then
            ' si pas de soins pour ce patient pas de current
            datecourante = DateZeroSiNull(rh.Fields("maxdate"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
        End If
        rh.Close()
        rh = Nothing

        ' Both the prescription and result dates take part. For example, if a result is newer than
        ' every other date found, that result date is returned.
        rh = db.OpenRecordset("select max(date_presc) as maxdate1, max(date_result) as maxdate2 from bioexamen where id_patient = " & idpat)
        If Not rh.EOF Then
            ' si pas de soins pour ce patient pas de current
            datecourante = DateZeroSiNull(rh.Fields("maxdate1"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
            datecourante = DateZeroSiNull(rh.Fields("maxdate2"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
        End If
        rh.Close()
        rh = Nothing

        ' cette requête fonctionnera si on a stocké l'identifiant patient de Videmo, toujours si on n'intègre pas les nouveaux patients dans ixranix.
        rh = db.OpenRecordset("select max(date_presc) as maxdate1, max(date_result) as maxdate2 from bioexamen where id_patient = " & idpat)
        If Not rh.EOF Then
            ' si pas de soins pour ce patient pas de current
            datecourante = DateZeroSiNull(rh.Fields("maxdate1"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
            datecourante = DateZeroSiNull(rh.Fields("maxdate2"))
            If datecourante > DernièreModificationDossier Then
                DernièreModificationDossier = datecourante
            End If
        End If
        rh.Close()
        rh = Nothing
    End Function

    ''' <summary>
    ''' entree is a DAO Field passed late-bound, so .value is resolved at run time.
    ''' </summary>
    Private Function DateZeroSiNull(entree As Object) As Date
        ' Retourne la date zéro si la valeur du champ est null, sinon sa valeur
        Return If(IsDBNull(entree.value), Date.FromOADate(0), CDate(entree.value))
    End Function

    ''' <summary>
    ''' A nonzero identifiant is stored as given. Zero means the identifier is one above the value
    ''' BaseUtil.RécupererIdentMax returns for confrere.
    ''' </summary>
    Function CreerConfrere(ByRef db As DAO.Database, identifiant As Integer, titre As String, nom As String, prenom As String, adresse As String, cp As String, ville As String, telephone As String) As Integer
        Dim rh As DAO.Recordset = db.OpenRecordset("select * from confrere where identconfrere = 0")
        rh.AddNew()
        If Not identifiant = 0 Then
            rh.Fields("identconfrere").Value = identifiant
        Else
            rh.Fields("identconfrere").Value = BaseUtil.RécupererIdentMax(db, "confrere", "identconfrere", True) + 1
        End If
        rh.Fields("nom").Value = nom
        rh.Fields("prenom").Value = prenom
        rh.Fields("civilite").Value = titre
        rh.Fields("civilite").Value = titre
        rh.Fields("adresse").Value = adresse
        ' An empty cp is not written, so the column keeps whatever value the new record starts
        ' with.
        If Len(cp) > 0 Then
            rh.Fields("cp").Value = cp
        End If
        rh.Fields("ville").Value = ville
        rh.Fields("tel").Value = telephone
        ' Read before Update, so it returns the identifier chosen above.
        CreerConfrere = rh.Fields("identconfrere").Value
        rh.Update()
        rh.Close()
        rh = Nothing
    End Function

    ''' <summary>
    ''' Adds a medtraitant row linking patient identpatient (stored in identgene) to confrere
    ''' identconfrere.
    ''' </summary>
    Function CreerMedTraitant(ByRef db As DAO.Database, identpatient As Integer, identconfrere As Integer, convention As String, Optional ByRef texte As String = "", Optional ByRef color As String = "") As Integer
        Dim rh As DAO.Recordset = db.OpenRecordset("select * from medtraitant where identmedtarit = 0")
        rh.AddNew()
        rh.Fields("identgene").Value = identpatient
        rh.Fields("identconfrere").Value = identconfrere
        rh.Fields("convention").Value = convention
        ' texte and color default to "", so these Nothing branches apply only when the caller
        ' passes Nothing explicitly. color then receives a fixed numeric string.
        If IsNothing(color) Then
            rh.Fields("color").Value = "-2147483640"
        Else
            rh.Fields("color").Value = color
        End If
        If IsNothing(texte) Then
            rh.Fields("texte").Value = ""
        Else
            rh.Fields("texte").Value = texte
        End If

        ' identmedtarit is not assigned here, so the returned value is whatever the new record
        ' already holds in that column before Update.
        CreerMedTraitant = rh.Fields("identmedtarit").Value
        rh.Update()
        rh.Close()
        rh = Nothing
    End Function

    ''' <summary>
    ''' Returns the identspe of the specialite matching lib, adding a row first when none exists.
    ''' </summary>
    Function CreerSpecialite(ByRef db As DAO.Database, [lib] As String) As Integer
        ' Double quotes inside lib are doubled so the SQL literal stays intact. For example, Ortho
        ' "A" becomes "Ortho ""A""".
        Dim rh As DAO.Recordset = db.OpenRecordset("select * from specialites where specialite = " & Chr(34) & Replace([lib], Chr(34), Chr(34) & Chr(34)) & Chr(34))
        If rh.EOF Then
            rh.AddNew()
            rh.Fields("specialite").Value = [lib]
            ' identspe is not assigned here, so the value returned is the one the new record holds
            ' before Update.
            CreerSpecialite = rh.Fields("identspe").Value
            rh.Update()
        Else
            CreerSpecialite = rh.Fields("identspe").Value
        End If
        rh.Close()
        rh = Nothing
    End Function

    ''' <summary>
    ''' Returns "" for a Null field value and the value itself otherwise, converted to String by the
    ''' return type.
    ''' </summary>
    Private Function myVideSiNull(p As Object) As String
        Return If(IsDBNull(p.value), "", p.value)
    End Function
End Class

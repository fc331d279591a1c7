' Implements Teleservices_interface so the teleservices module can reach the library's shared
' state: the DAO database bdd, the interface_librairie facade, majbaseref, Strfse and
' identtableprat. Most members only forward a call, and patient records pass through
' versDonnpatass to reach the teleservices' donnpatass type. Practitioner data is read straight
' from the praticien table. appliquerLigneNGAP turns a text line of the form name(arguments) into
' a call on majbaseref. Option Compare Text makes the "=" and Select Case string comparisons here
' case-insensitive, including the function-name dispatch.
Option Compare Text

Imports System.Runtime.InteropServices
Imports Teleservices
Imports TransCAM_Library.nspaccesBD32
Imports TransCAM_Library.numpresta

Public Class Interface_teleservices_entree
    Implements Teleservices_interface

    ''' <summary>
    ''' Returns True when a TAUREMB1 row has this Codecouverture. Quotes are doubled so the value
    ''' stays inside its SQL literal. With no row, the code is still accepted when the third
    ''' character from the end is "4". For example, "AB412" gives Right = "412" and Left = "4", so
    ''' the result is True. "AB123" gives "1", so the result is False. A code shorter than three
    ''' characters is tested on its first character.
    ''' </summary>
    Public Function codeAldEtSituationConnus(codeAldEtSituation As String) As Boolean
        Dim leRecordset As DAO.Recordset
        Dim sqlstr2 As String = "select * from TAUREMB1 where Codecouverture='" & Replace(codeAldEtSituation, "'", "''") & "'"
        leRecordset = bdd.OpenRecordset(sqlstr2, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        ' EOF and BOF are both true only on an empty recordset, so this is the "no matching row"
        ' test.
        If leRecordset.EOF And leRecordset.BOF Then
            If Left(Right(codeAldEtSituation, 3), 1) <> "4" Then
                leRecordset.Close()
                Return False
            End If
        End If
        leRecordset.Close()
        Return True
    End Function

    ''' <summary>
    ''' Concatenates the billing number and its key for practitioner idps. The SQL drops rows where
    ''' either part is null, so an unknown practitioner and one without a full identifier both give
    ''' "". For example, noidentfac "1234567" and cleidentfac "8" give "12345678".
    ''' </summary>
    Public Function getIdentifiantPraticienCourant(identtableprat As Integer) As String Implements Teleservices_interface.getIdentifiantPraticienCourant
        Dim lerset As DAO.Recordset
        lerset = bdd.OpenRecordset("select noidentfac, cleidentfac from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null", DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If lerset.EOF Then
            getIdentifiantPraticienCourant = ""
        Else
            getIdentifiantPraticienCourant = lerset.Fields("noidentfac").Value & lerset.Fields("cleidentfac").Value
        End If
        lerset.Close()
        lerset = Nothing
    End Function

    ''' <summary>
    ''' The teleservices read a patient as the shared structures give it; the library's own patient
    ''' record is copied into it field by field (Nothing stays Nothing).
    ''' </summary>
    Private Function versDonnpatass(ByVal p As structures_publiques_cartevitale.donnpatass) As Global.structures_publiques_cartevitale.donnpatass
        ' Returns Nothing for a Nothing input, so callers can still test for a missing patient
        ' after the conversion.
        If p Is Nothing Then Return Nothing
        Return New Global.structures_publiques_cartevitale.donnpatass With {.identPatient = p.identPatient, .nom = p.nom, .prenom = p.prenom,
            .nomass = p.nomass, .prenomass = p.prenomass, .adresse = p.adresse, .cp = p.cp, .ville = p.ville, .datenais = p.datenais,
            .numeroimm = p.numeroimm, .qualite = p.qualite, .typident = p.typident, .datefindroits = p.datefindroits,
            .datefincentpcent = p.datefincentpcent, .libellecv = p.libellecv, .regime = p.regime, .patient_tla = p.patient_tla}
    End Function

    Public Function getInfosPatientBaseSelection(numSecu As String, dateNaissance As String, rang As String) As donnpatass Implements Teleservices_interface.getInfosPatientBaseSelection
        Return versDonnpatass(interface_librairie.getInfosPatientBaseSelection(numSecu, dateNaissance, rang))
    End Function

    ''' <summary>
    ''' Reads from the current FSE structure Strfse, so it reflects whatever invoice was last loaded
    ''' into it.
    ''' </summary>
    Public Function getPieceJustificativeAMC() As String Implements Teleservices_interface.getPieceJustificativeAMC
        Return Strfse.facfse.ident.cc.piecejustif
    End Function

    ''' <summary>
    ''' Hands out the same open DAO database that every query in this class uses.
    ''' </summary>
    Public Function getSesam32() As DAO.Database Implements Teleservices_interface.getSesam32
        Return bdd
    End Function

    Public Sub fermerApplication() Implements Teleservices_interface.fermerApplication
        interface_librairie.fermerApplication()
    End Sub

    Public Function getSerialNumber() As String Implements Teleservices_interface.getSerialNumber
        Return interface_librairie.getSerialNumber()
    End Function

    ''' <summary>
    ''' Removes spaces, upper-cases the value and regroups it as 1, 2, 2, 2, 3 and 3 characters
    ''' separated by single spaces. For example, "1234567890123" becomes "1 23 45 67 890 123".
    ''' Characters after the 13th are not copied, and "" gives "".
    ''' </summary>
    Private Function trtNIRChange(nir As String) As String Implements Teleservices_interface.trtNIRChange
        Dim sortie As String = ""

        nir = nir.Replace(" ", "")
        nir = nir.ToUpper
        sortie &= Left(nir, 1)
        If nir.Length > 1 Then
            sortie &= " "
            sortie &= Mid(nir, 2, 2)
        End If
        If nir.Length > 3 Then
            sortie &= " "
            sortie &= Mid(nir, 4, 2)
        End If
        If nir.Length > 5 Then
            sortie &= " "
            sortie &= Mid(nir, 6, 2)
        End If
        If nir.Length > 7 Then
            sortie &= " "
            sortie &= Mid(nir, 8, 3)
        End If
        If nir.Length > 10 Then
            sortie &= " "
            sortie &= Mid(nir, 11, 3)
        End If
        Return sortie
    End Function

    Public Function GetLibelleSpecialite(codespecia As Integer) As String Implements Teleservices_interface.GetLibelleSpecialite
        Return LibelleSpecialite(codespecia)
    End Function


    ''' <summary>
    ''' The text before the first "(" is the function name, and everything after it is joined back
    ''' into one string for getParametres. A blank name, or a name that matches no case, returns
    ''' True without calling anything.
    ''' </summary>
    Private Function appliquerLigneNGAP(ligne As String) As Boolean Implements Teleservices_interface.appliquerLigneNGAP
        Dim splitspar() As String = ligne.Split("(")
        Dim i As Integer

        Dim fonctionAEmuler As String = Trim(splitspar(0))

        If fonctionAEmuler.Length = 0 Then
            Return True
        Else
            Dim parametresagreger As String = ""
            ' Joining the pieces drops every "(" inside the arguments; the ")" characters are
            ' removed per parameter below.
            For i = 1 To splitspar.Count - 1
                parametresagreger &= splitspar(i)
            Next
            Dim params As String() = getParametres(parametresagreger)

            If params.Count > 0 Then
                For j As Integer = 0 To params.Count - 1
                    ' Decimal points become commas before the strings are handed to the majbaseref
                    ' methods.
                    params(j) = params(j).Replace(".", ",")
                    params(j) = params(j).Replace(")", "")
                    ' Strips the CSng and CDate wrappers that the line may carry, leaving only the
                    ' literal inside. These String.Replace calls are case-sensitive, unlike the
                    ' Select Case below.
                    params(j) = params(j).Replace("CSng", "")
                    params(j) = params(j).Replace("CDate", "")
                    params(j) = Trim(params(j))
                    params(j) = params(j).Replace(Chr(13), "")
                    params(j) = params(j).Replace(Chr(10), "")
                    params(j) = params(j).Replace(vbCrLf, "")
                Next
            End If

            fonctionAEmuler = fonctionAEmuler.Replace(vbTab, "")
            fonctionAEmuler = Trim(fonctionAEmuler)

            ' Each case indexes params directly, so a line with fewer arguments than its case
            ' reads raises an index error.
            Select Case fonctionAEmuler
                Case "supprimerPrestationSaisieActes" : majbaseref.supprimerPrestationSaisieActes(params(0))
                Case "nettoyerPrixprestation" : majbaseref.nettoyerPrixprestation(params(0), params(1))
                Case "majbase_majprestation" : majbaseref.majbase_majprestation(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8), params(9))
                Case "majbase_majsaisieactes"
                    ' The argument count picks which trailing arguments get defaults. With 10 or
                    ' more parameters, params(9) is passed through and the next argument is False.
                    ' With 9, the ninth is used and False fills the tenth. With 8, True fills the
                    ' ninth. With 7, Nothing and True fill the eighth and ninth.
                    If params.Length > 9 Then
                        majbaseref.majbase_majsaisieactes(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8), params(9), False, "", "", "")
                    ElseIf params.Length > 8 Then
                        majbaseref.majbase_majsaisieactes(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8), False, False, "", "", "")
                    ElseIf params.Length > 7 Then
                        majbaseref.majbase_majsaisieactes(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), True, False, False, "", "", "")
                    Else
                        majbaseref.majbase_majsaisieactes(params(0), params(1), params(2), params(3), params(4), params(5), params(6), Nothing, True, False, False, "", "", "")
                    End If
                Case "majbase_majprixprest" : majbaseref.majbase_majprixprest(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8), params(9), params(10), True, True, True)
                Case "majbase_majprestadiv" : majbaseref.majbase_majprestadiv(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8), params(9), params(10), params(11), params(12), params(13), params(14), params(15), params(16))
                Case "majbase_majprestaqual" : majbaseref.majbase_majprestaqual(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8), params(9), params(10), params(11), params(12), params(13), params(14), params(15), params(16), params(17), params(18), params(19), params(20), params(21), params(22))
                Case "majbase_majPrixActeListeSpecialites" : majbaseref.majbase_majPrixActeListeSpecialites(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8), params(9), params(10))
                Case "majbase_majPrixPrestListeSpecialites" : majbaseref.majbase_majprixprestListeSpecialites(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8), params(9), params(10))
                Case "majbase_majprestaassListe" : majbaseref.majbase_majprestaassListe(params(0), params(1), params(2), params(3))
                Case "majbase_majCompatibilitePrestation" : majbaseref.majbase_majCompatibilitePrestation(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7))
                Case "majbase_majT153"
                    ' params is a String array, so assigning False stores the text "False" when
                    ' the fourth argument is empty.
                    If params(3).Length = 0 Then
                        params(3) = False
                    End If
                    majbaseref.majbase_majT153(params(0), params(1), params(2), params(3), params(4), params(5))
                Case "majbase_majT21X"
                    ' A two-argument line passes False as the third argument.
                    If params.Length > 2 Then
                        majbaseref.majbase_majT21X(params(0), params(1), params(2))
                    Else
                        majbaseref.majbase_majT21X(params(0), params(1), False)
                    End If
                Case "majbase_majSaisieActesListeSpecialites"
                    ' With fewer than 8 parameters this name calls nothing, yet the function still
                    ' returns True.
                    If params.Length > 8 Then
                        majbaseref.majbase_majSaisieActesListeSpecialites(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8))
                    ElseIf params.Length > 7 Then
                        majbaseref.majbase_majSaisieActesListeSpecialites(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), True)
                    End If
                Case "majbase_majspecialite"
                    majbaseref.majbase_majspecialite(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8))
                Case "majbase_majPrestaSpecialites"
                    majbaseref.majbase_majPrestaSpecialites(params(0), params(1))
            End Select

            ' Reached for every non-blank name, whether or not a case matched.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Rebuilds listeIdentifiantsPraticiens alongside the returned list. Both are filled in the
    ''' same row order, so index i in one matches index i in the other. An empty praticien table
    ''' gives an empty list and an empty id list.
    ''' </summary>
    Public Function getListePraticiens() As List(Of structures_publiques_generales.infoPraticien) Implements Teleservices_interface.getListePraticiens
        Dim ret As New List(Of structures_publiques_generales.infoPraticien)

        listeIdentifiantsPraticiens.Clear()

        sqlstr = "select * from praticien"

        Dim lerset As DAO.Recordset
        lerset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        If Not (lerset.EOF And lerset.BOF) Then
            lerset.MoveFirst()
            Dim infosPraticien As structures_publiques_generales.infoPraticien
            Do While Not lerset.EOF
                listeIdentifiantsPraticiens.Add(lerset.Fields("IdPS").Value)
                infosPraticien = New structures_publiques_generales.infoPraticien

                infosPraticien.idPS = lerset.Fields("IdPS").Value
                infosPraticien.nomPs = lerset.Fields("nomps").Value
                infosPraticien.prenomPs = videsinull(lerset.Fields("prenomps"))
                ' nomps and the billing parts are read without videsinull, unlike the optional
                ' columns around them.
                infosPraticien.identifiantFacturationPs = lerset.Fields("noidentfac").Value & lerset.Fields("cleidentfac").Value

                infosPraticien.rppsPs = videsinull(lerset.Fields("noidentnat")) & videsinull(lerset.Fields("cleidentnat"))
                infosPraticien.specialite = videsinull(lerset.Fields("specialite"))
                infosPraticien.finess = videsinull(lerset.Fields("noidentstruc"))

                ret.Add(infosPraticien)
                lerset.MoveNext()
            Loop
        End If
        Return ret
    End Function
    ''' <summary>
    ''' idPraticien goes through CInt, so non-numeric text raises before the query runs. An unknown
    ''' id returns a placeholder with idPS -1 and empty strings instead of Nothing.
    ''' </summary>
    Public Function getInfosPraticien(idPraticien As String) As structures_publiques_generales.infoPraticien Implements Teleservices_interface.getInfosPraticien
        Dim lerset As DAO.Recordset
        lerset = bdd.OpenRecordset("select * from praticien where idps = " & CInt(idPraticien), DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If lerset.EOF Then
            lerset.Close()
            lerset = Nothing
            Return New structures_publiques_generales.infoPraticien With {.idPS = -1, .nomPs = "", .prenomPs = "", .identifiantFacturationPs = "", .rppsPs = "", .specialite = "", .finess = ""}
        Else
            Dim infosPraticien As New structures_publiques_generales.infoPraticien
            ' idPS is taken from the argument rather than the row; both are equal because of the
            ' WHERE clause.
            infosPraticien.idPS = CInt(idPraticien)
            infosPraticien.nomPs = lerset.Fields("nomps").Value
            infosPraticien.prenomPs = videsinull(lerset.Fields("prenomps"))
            infosPraticien.identifiantFacturationPs = lerset.Fields("noidentfac").Value & lerset.Fields("cleidentfac").Value
            infosPraticien.rppsPs = videsinull(lerset.Fields("noidentnat")) & videsinull(lerset.Fields("cleidentnat"))
            infosPraticien.specialite = lerset.Fields("specialite").Value
            infosPraticien.finess = videsinull(lerset.Fields("noidentstruc"))
            lerset.Close()
            lerset = Nothing
            Return infosPraticien
        End If
    End Function
    Public Function getInfosPraticienCourant() As structures_publiques_generales.infoPraticien Implements Teleservices_interface.getInfosPraticienCourant
        ' identtableprat is the shared current-practitioner id; it is converted to the String
        ' parameter and back by CInt.
        Return getInfosPraticien(identtableprat)
    End Function

    ''' <summary>
    ''' Returns -1 when the library has no current patient.
    ''' </summary>
    Public Function getIdentifiantPatientCourant() As Integer Implements Teleservices_interface.getIdentifiantPatientCourant
        Dim infospatient As donnpatass
        infospatient = interface_librairie.getInfosPatientBase
        If infospatient Is Nothing Then
            Return -1
        End If
        Return infospatient.identPatient
    End Function

    Public Function getRecordsetPatientCourant() As DAO.Recordset Implements Teleservices_interface.getRecordsetPatientCourant
        Return interface_librairie.getRecordsetPatientCourant()
    End Function

    Public Function getMessageRecu(numMess As Integer) As messageRecuCommun Implements Teleservices_interface.getMessageRecu
        Return interface_librairie.getMessageRecu(numMess)
    End Function

    Public Function getInfosPatientCourant() As donnpatass Implements Teleservices_interface.getInfosPatientCourant
        Return versDonnpatass(interface_librairie.getInfosPatientBase())
    End Function

    Public Sub ajouteLogApplication(message As String) Implements Teleservices_interface.ajouteLogApplication
        interface_librairie.ajouteLogApplication(message)
    End Sub

    Public Function getInfosPatientBaseIdent(identPatient As Integer) As donnpatass Implements Teleservices_interface.getInfosPatientBaseIdent
        Return versDonnpatass(interface_librairie.getInfosPatientBaseIdent(identPatient))
    End Function

    ''' <summary>
    ''' Forwards the message and type, but always passes "" as the title.
    ''' </summary>
    Public Sub afficherPopUp(message As String, Optional type As PopupErreurType = PopupErreurType._2, Optional titre As String = "") Implements Teleservices_interface.afficherPopUp
        interface_librairie.afficherPopUp(message, type, "")
    End Sub

    ''' <summary>
    ''' Calls MsgBox directly with the given style and returns the button result. The type and titre
    ''' arguments are not used here.
    ''' </summary>
    Public Function AfficherPopUpWithStyle(message As String, Optional type As PopupErreurType = PopupErreurType._2, Optional style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional titre As String = "") As Integer Implements Teleservices_interface.AfficherPopUpWithStyle
        Return MsgBox(message, style)
    End Function
End Class

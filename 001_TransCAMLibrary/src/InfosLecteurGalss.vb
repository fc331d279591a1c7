' Finds in galss.ini which numbered channel serves the CPS card and which the Vitale card, by
' matching the caller's identifiers, and stores them in the module fields. getCanal walks every
' CANALi section. If the protocol library name starts with PCSC, it compares the channel's
' Caracteristiques value; otherwise it compares every LAD's NomLAD under every PAD. Later matches
' overwrite earlier ones, so the last matching channel wins.
Option Strict Off
Option Explicit On

Imports LordeRia

Module InfosLecteurGalss
    ''' <summary>
    ''' Written by getCanal only on a match. For PC/SC channels the identifier is the matched
    ''' Caracteristiques text; otherwise it is the channel's index entry.
    ''' </summary>
    Public identifiantActuelVitale As String
    Public identifiantActuelCPS As String
    Public canal_cps_id As Integer
    Public canal_vitale_id As Integer

	Public Function getCanal(ByVal fisiSvIni As String, ByVal showError As Boolean, ByVal resCPS As String, ByVal resVitale As String) As Boolean

        Dim nbpads As Integer
        Dim nblads As Integer
        Dim Nbprotocoles As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim protocole_Id As Integer
        Dim nompro As String
        Dim L As Integer
        Dim zonelue As String
        Dim readcartevitale As Boolean
        Dim readcartecps As Boolean
        Dim cps_ouvert As Boolean
        Dim ResString As String
		Dim adresse As String
		Dim canal_pcsc As Boolean


		' This buffer is reused for every read, and older, longer text can remain past the new
		' value. The API returns the copied length in L, so each value is cut with Left(ResString,
		' L).
		ResString = New String(" "c, 256)

		Nbprotocoles = GetPrivateProfileint("CONFIG", "NbCanaux", 0, "galss.ini")
		If Nbprotocoles = 0 Then
			If showError Then MessageBox.Show("erreur dans le fichier Galls.ini")
			getCanal = False
			Exit Function
		End If

		readcartevitale = False
		readcartecps = False

		For i = 1 To Nbprotocoles

			nompro = "CANAL" & i
			cps_ouvert = False
			protocole_Id = GetPrivateProfileint(nompro, "Protocole", 0, "galss.ini")
			L = GetPrivateProfileString("PROTOCOLE" & protocole_Id, "NomLib", "", ResString, 255, "galss.ini")
			' The text is cut to the returned length first, then to four characters. For CANAL2
			' with Protocole=3, this reads NomLib from PROTOCOLE3; an empty or absent name is
			' never PC/SC.
			If Left(Left(ResString, L), 4) = "PCSC" Then cps_ouvert = True

			If cps_ouvert = True Then
				adresse = "Caracteristiques"
				L = GetPrivateProfileString(nompro, adresse, "", ResString, 255, "galss.ini")
				zonelue = Left(ResString, L)
				' resCPS is tested first, so if both identifiers are equal the channel counts as
				' CPS only.
				If zonelue = resCPS Then
					readcartecps = True
					canal_cps_id = i
					canal_pcsc = True
					identifiantActuelCPS = zonelue
				ElseIf zonelue = resVitale Then
					readcartevitale = True
					canal_vitale_id = i
					canal_pcsc = True
					identifiantActuelVitale = zonelue
				End If
			End If

			' NbPAD is checked for PC/SC channels too, so one with no PAD fails the call even
			' after a match.
			nbpads = GetPrivateProfileint(nompro, "NbPAD", 0, "galss.ini")
			If nbpads = 0 Then
				If showError Then MessageBox.Show("erreur dans le fichier Galls.ini")
				getCanal = False
				Exit Function
			End If

			For j = 1 To nbpads
				nblads = GetPrivateProfileint(nompro & ".PAD" & j, "NbLAD", 0, "galss.ini")
				If nblads = 0 Then
					If showError Then MessageBox.Show("erreur dans le fichier Galls.ini")
					getCanal = False
					Exit Function
				End If
				If cps_ouvert = False Then
					For k = 1 To nblads
						L = GetPrivateProfileString(nompro & ".PAD" & j & ".LAD" & k, "NomLAD", "", ResString, 255, "galss.ini")
						zonelue = Left(ResString, L)
						If zonelue = resCPS Then
							readcartecps = True
							canal_cps_id = i
							canal_pcsc = False
							L = GetPrivateProfileString(nompro, "index", "", ResString, 255, "galss.ini")
							identifiantActuelCPS = Left(ResString, L)
						ElseIf zonelue = resVitale Then
							readcartevitale = True
							canal_vitale_id = i
							canal_pcsc = False
							L = GetPrivateProfileString(nompro, "index", "", ResString, 255, "galss.ini")
							identifiantActuelVitale = Left(ResString, L)
						End If
					Next k
				End If

			Next j

		Next i

		' Once every channel is read, having found exactly one of the two cards fails the whole
		' call, unless that card's channel is PC/SC.
		If (readcartevitale = True And readcartecps = False) Or (readcartevitale = False And readcartecps = True) Then
			If canal_pcsc = False Then
				If showError Then MessageBox.Show("cAs non géré dans le fichier Galls.ini")
				getCanal = False
				Exit Function
			End If
		End If

		' Neither card found fails too; the ids are then left untouched.
		If readcartevitale = True Or readcartecps = True Then getCanal = True



    End Function

End Module

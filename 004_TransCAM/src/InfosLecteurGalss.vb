' Scans the channel configuration in galss.ini to find which channel holds the CPS reader and
' which holds the Vitale reader, and stores each channel number and identifier in the module's
' public fields. getCanal walks each CANALn section and looks up the library of that channel's
' protocol. It then matches reader names in one of two ways: from the channel's Caracteristiques
' key when that library is PCSC, or from the NomLAD of each LADk under each PADj for other
' libraries. The public fields are written only when a name matches, so callers should check the
' Boolean result before reading them.
Option Compare Text
Option Explicit On
Imports System.Windows.Forms
Imports System

Module InfosLecteurGalss

#Region "Declarations"

    ''' <summary>
    ''' Channel number (the n of CANALn) where the Vitale reader was last matched; only getCanal
    ''' writes it.
    ''' </summary>
    Public canal_vitale_id As Integer
    Public canal_cps_id As Integer
    ''' <summary>
    ''' For a PCSC channel this is the matched Caracteristiques value itself; for other channels it
    ''' is the channel's index key.
    ''' </summary>
    Public identifiantActuelVitale As String
    Public identifiantActuelCPS As String

#End Region

#Region "TEST GD"

    ''' <summary>
    ''' resCPS and resVitale are the reader names to look for. Option Compare Text makes every name
    ''' comparison, including the PCSC prefix test, ignore case. When a name matches on several
    ''' channels, the last channel scanned wins.
    ''' </summary>
    Function getCanal(ByVal fisiSvIni As String, ByVal showError As Boolean, ByVal resCPS As String, ByVal resVitale As String) As Boolean

        ' One buffer serves every INI read. Each read passes 255 as its size and returns the
        ' number of characters copied, which Left uses to cut the result, so leftovers from a
        ' longer earlier value are ignored.
        Dim s As New String(Chr(32), 256)
        Dim nbCanaux As Integer
        Dim i As Integer
        Dim monApp As String
        Dim returnString As Integer
        Dim monProt As String
        Dim monNom As String
        Dim CPSok As Boolean
        Dim VITALEok As Boolean
        Dim no_prot As Integer
        Dim nb_pad As Integer
        Dim j As Integer
        Dim monPad As String
        Dim nbLad As Integer
        Dim c As Integer
        Dim k As Integer
        Dim monLad As String
        Dim monLadNom As String
        Dim UtilCPS As Boolean
        Dim CPSpcsc As Boolean

        getCanal = False

        ' lecture du fichier galss afin de determiner le port pour le grsesam 
        nbCanaux = declare32.GetPrivateProfileint("CONFIG", "NbCanaux", 0, "galss.ini")
        ' A missing NbCanaux key reads as the default 0, so an absent or unreadable file also ends
        ' here with False.
        If nbCanaux = 0 Then
            If showError Then MessageBox.Show("erreur dans le fichier Galls.ini")
            Exit Function
        End If
        VITALEok = False
        CPSok = False
        For i = 1 To nbCanaux
            monApp = "CANAL" & i
            UtilCPS = False
            ' The channel's Protocole number selects a PROTOCOLEn section, whose NomLib decides
            ' how readers are matched on this channel.
            no_prot = declare32.GetPrivateProfileint(monApp, "Protocole", 0, "galss.ini")
            ' on choisi le canal en fonction du protocole (PCSC)
            monProt = "PROTOCOLE" & no_prot
            returnString = declare32.GetPrivateProfileString(monProt, "NomLib", "", s, 255, "galss.ini")
            monNom = Left(s, returnString)
            ' Only the first four characters of the library name are compared.
            If Left(monNom, 4) = "PCSC" Then
                UtilCPS = True
                getCanal = True
            End If
            If UtilCPS Then
                returnString = declare32.GetPrivateProfileString(monApp, "Caracteristiques", "", s, 255, "galss.ini")
                monNom = Left(s, returnString)
                ' Because of the ElseIf, a name equal to both resCPS and resVitale counts only as
                ' the CPS reader.
                If monNom = resCPS Then
                    CPSok = True
                    CPSpcsc = True
                    canal_cps_id = i
                    identifiantActuelCPS = monNom
                ElseIf monNom = resVitale Then
                    VITALEok = True
                    canal_vitale_id = i
                    identifiantActuelVitale = monNom
                End If
            End If
            ' Every channel must declare NbPAD, and every PAD must declare NbLAD, even PCSC
            ' channels whose LADs are not inspected. One missing count stops the whole scan with
            ' False, while fields already written for earlier channels keep their new values.
            nb_pad = declare32.GetPrivateProfileint(monApp, "NbPAD", 0, "galss.ini")
            If nb_pad = 0 Then
                If showError Then MessageBox.Show("erreur dans le fichier Galls.ini")
                Return False
            End If
            For j = 1 To nb_pad
                monPad = monApp + ".PAD" + CStr(j)
                nbLad = declare32.GetPrivateProfileint(monPad, "NbLAD", 0, "galss.ini")
                If nbLad = 0 Then
                    If showError Then MessageBox.Show("erreur dans le fichier Galls.ini")
                    Return False
                End If
                ' Non-PCSC channels are matched LAD by LAD, but the stored identifier comes from
                ' the channel-level index key, not from the LAD name.
                If UtilCPS = False Then
                    For k = 1 To nbLad
                        monLad = monPad + ".LAD" & k
                        returnString = declare32.GetPrivateProfileString(monLad, "NomLAD", "", s, 255, "galss.ini")
                        monLadNom = Left(s, returnString)
                        If monLadNom = resCPS Then
                            CPSok = True
                            ' CPSpcsc holds the protocol kind of the last CPS match, and the final
                            ' check below depends on it.
                            CPSpcsc = False
                            canal_cps_id = i
                            returnString = declare32.GetPrivateProfileString(monApp, "index", "", s, 255, "galss.ini")
                            identifiantActuelCPS = Left(s, returnString)
                        ElseIf monLadNom = resVitale Then
                            VITALEok = True
                            canal_vitale_id = i
                            returnString = declare32.GetPrivateProfileString(monApp, "index", "", s, 255, "galss.ini")
                            identifiantActuelVitale = Left(s, returnString)
                        End If
                    Next
                End If
            Next
        Next
        ' This runs once after all channels. A Vitale reader without a CPS reader fails. A CPS
        ' reader without a Vitale reader passes only when the CPS channel is PCSC.
        If (VITALEok = True And CPSok = False) Or (CPSok = True And VITALEok = False And CPSpcsc = False) Then
            ' N°6501:Gestion vitale 2 et CPS
            If showError Then MessageBox.Show("cAs non géré dans le fichier Galls.ini")
            Return False
        End If
        ' Fails when neither reader matched; the ids are then left untouched.
        If CPSok = False And VITALEok = False Then Return False
        ' Example: CPS matched on PCSC channel 1 and Vitale matched on a LAD of channel 2 gives
        ' True, with canal_cps_id = 1 and canal_vitale_id = 2.
        Return True
    End Function

#End Region

End Module

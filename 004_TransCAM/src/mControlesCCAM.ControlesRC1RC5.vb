' Prepares requests for the Fisisv32 engine and reads back its answers, so that act lines can be
' controlled or have their labels and values looked up. Every function follows the same order:
' open an input zone, fill gsvmotcle with a group type and its fields, push the buffer with
' CompleterZoneEntree, then run a named rule, consultation or control. Lookups then fetch result
' structures one at a time with FISISV_RecupStruct and parse each one back through gsvmotcle.
' gsvmotcle is shared module state that each function clears and overwrites, so these calls must
' not interleave. Option Compare Text makes the string comparisons below case-insensitive.
Option Compare Text
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module mControlesCCAM


   ''' <summary>
   ''' Sends one line of facfse.wprestCCAM to the C-exofacture rule and writes the returned rate and
   ''' justification code back into that line. Returns True when the rule succeeds or when nothing
   ''' was sent, and False when the rule returns a nonzero code.
   ''' </summary>
   Public Function TC4TC5_LigneWork(ByRef ligneWork As Integer, ByRef d As Date, ByRef topexofacture As String, ByRef codeconvention As String) As Boolean
      Dim i As Integer
      Dim SortieTC9 As Object
      Dim bufresultat As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(10000)
      Dim nbtota As Integer
      Dim numligneC As Integer
      Dim nbactes As Integer
      Dim nbactesfse As Integer
      Dim nbacteext As Integer
      Dim nblignehono As Integer
      Dim j As Integer
      Dim Constantechr As String

      ' The zone must be opened before any CompleterZoneEntree call, and its return code is passed
      ' to TrapSSVError.
      i = Fisisv32.FISISV_SRT_CommencerZoneEntree

      Call Fisisv32.TrapSSVError(i, -1, "")
      'Preparation de la phase

      gsvmotcle.SupprimerChamps()
      ' The header group is sent once, with CaisseExecutant formatted without leading zeros, so 7
      ' gives "7".
      gsvmotcle.TypeDeGroupe = 3400
      gsvmotcle.AjouterChamp(codeconvention)
      gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))
      i = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))

      Call Fisisv32.TrapSSVError(i, -1, "")

      ' These counters add up to the number of result structures read after the rule runs. nbtota
      ' stays 0 in this function.
      nbtota = 0
      numligneC = 0
      nbactes = 0
      nbactesfse = 0
      nbacteext = 0
      nblignehono = 0

      ' The line is sent only when benec and situec are both positive. Otherwise nbactes stays 0
      ' and the function returns True without applying the rule.
      If vbcartevitale.benec > 0 And vbcartecps.situec > 0 Then
         nbactes = nbactes + 1
         gsvmotcle.SupprimerChamps()
         gsvmotcle.TypeDeGroupe = 3450
         ' The line number is padded to four digits, so 3 gives "0003". Result groups return it in
         ' field 0, and it is then used as the index into wprestCCAM.
         gsvmotcle.AjouterChamp(VB6.Format(ligneWork, "0000"))
         gsvmotcle.AjouterChamp(VB6.Format(d, "yyyymmdd0000"))
         gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wacteCCAM)
         i = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))
         nblignehono = nblignehono + 1
         gsvmotcle.SupprimerChamps()
         gsvmotcle.TypeDeGroupe = 3421
         gsvmotcle.AjouterChamp(VB6.Format(ligneWork, "0000"))
         ' Amounts are multiplied by 100 and sent with no decimals, so 12.5 gives "1250".
         gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wbaseremb * 100, "######0"))
         gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wbaserembhorsforfait * 100, "######0"))
         gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wbaserembthAMO * 100, "######0"))


         i = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))

         gsvmotcle.SupprimerChamps()
         gsvmotcle.TypeDeGroupe = 3431
         gsvmotcle.AjouterChamp(VB6.Format(ligneWork, "0000"))

         ' For regime 10, the rate passes through enlevetauxCRPCEN before it is sent.
         ' ajoutetauxCRPCEN is applied when the rate is read back, so the stored rate keeps the
         ' same form.
         If Val(VITALE.assure.Fields(CInt(VITALE_CODE_REGIME))) = 10 Then ' CRP i.e commerçant artisan
            gsvmotcle.AjouterChamp(CStr(enlevetauxCRPCEN(facfse.wprestCCAM(ligneWork).wtauxremb, Trim(facfse.wprestCCAM(ligneWork).wregroupementCCAM))))
         Else
            gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wtauxremb, "##0"))
         End If
         gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wcodjustifccam, "0"))

         i = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))


         'Envoi de la ligne exonération de forfait caisse

         gsvmotcle.SupprimerChamps()
         gsvmotcle.TypeDeGroupe = 3441
         gsvmotcle.AjouterChamp(VB6.Format(ligneWork, "0000"))
         ' When topexofacture is blank after videsichrz and Trim, "N" is sent in its place.
         If VB.Trim(accesbd32.videsichrz(topexofacture)) = "" Then
            gsvmotcle.AjouterChamp("N")
         Else
            gsvmotcle.AjouterChamp(VB.Trim(accesbd32.videsichrz(topexofacture)))
         End If

         i = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))

      End If

      If nbactes > 0 Then

         SortieTC9 = "C-exofacture"
         i = Fisisv32.FISISV_SRT_AppliquerRegle(SortieTC9)
         Call Fisisv32.TrapSSVError(i, 0, "")

         If i = 0 Then
            ' Reads nbactes + nbtota + nblignehono + 1 structures using zero-based indices. With
            ' one line sent that is 1 + 0 + 1 + 1 = 3, so indices 0 to 2 are read.
            For j = 1 To nbactes + nbtota + nblignehono + 1

               i = Fisisv32.FISISV_RecupStruct(j - 1, bufresultat.Value, 10000)

               gsvmotcle.Buffer = bufresultat.Value
               Select Case CInt(gsvmotcle.TypeDeGroupe)
                  Case 3461
                     'provisoire
                     Constantechr = gsvmotcle.IdentifiantDuChamp(0)
                     Select Case Constantechr
                        Case "1"


                        Case "2"

                        Case "3"


                        Case "4"

                        Case Else


                     End Select
                  Case 3431
                     ' Fields 0, 1 and 2 hold the line number, rate and justification code, in the
                     ' same order they were sent. Values come back only when wdonneeforcee(0) is
                     ' False, so a forced line keeps its own data.
                     If facfse.wprestCCAM(Val(gsvmotcle.IdentifiantDuChamp(0))).wdonneeforcee(0) = False Then

                        facfse.wprestCCAM(Val(gsvmotcle.IdentifiantDuChamp(0))).wcodjustifccam = gsvmotcle.IdentifiantDuChamp(2)
                        facfse.wprestCCAM(Val(gsvmotcle.IdentifiantDuChamp(0))).wtauxremb = CShort(gsvmotcle.IdentifiantDuChamp(1))
                        If Val(VITALE.assure.Fields(CInt(VITALE_CODE_REGIME))) = 10 Then ' CRP i.e commerçant artisan
                           facfse.wprestCCAM(Val(gsvmotcle.IdentifiantDuChamp(0))).wtauxremb = ajoutetauxCRPCEN(facfse.wprestCCAM(Val(gsvmotcle.IdentifiantDuChamp(0))).wtauxremb, Trim(facfse.wprestCCAM(Val(gsvmotcle.IdentifiantDuChamp(0))).wregroupementCCAM))
                        End If
                     End If

                  Case 3531
                     ' Group 3531 is only written to the debug output, and the function still
                     ' returns True.
                     Debug.Print("ATTENTION : Traitement TC4TC5ligneWORK non effectué")
               End Select
            Next j
            TC4TC5_LigneWork = True

         Else
            ' When the rule returns a nonzero code, no line is updated.
            TC4TC5_LigneWork = False

            Exit Function

         End If

      Else
         TC4TC5_LigneWork = True
         Exit Function
      End If

      TC4TC5_LigneWork = False

      Exit Function


   End Function


   ''' <summary>
   ''' Finds the label of an activity code for CodeActe using the CCAM-2 consultation. Returns True
   ''' with libelle set on a match, and False when no structure matches. It also returns True, with
   ''' libelle untouched, when the consultation fails.
   ''' </summary>
   Public Function RC1(ByRef DateReference As Object, ByRef CodeActe As String, ByRef codeactivite As Object, ByRef libelle As Object) As Boolean
      Dim codageduparam As String
      Dim bufresultat As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1000)
      Dim i As Integer
      Dim j As Integer
      Dim az As Integer

      az = Fisisv32.FISISV_SRT_CommencerZoneEntree

      Call Fisisv32.TrapSSVError(az, -1, "")
      'Preparation de la phase

      gsvmotcle.SupprimerChamps()
      gsvmotcle.TypeDeGroupe = 3100

      gsvmotcle.AjouterChamp(CodeActe)
      az = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))

      Call Fisisv32.TrapSSVError(az, -1, "")

      codageduparam = "CCAM-2"

      az = Fisisv32.FISISV_SRT_ConsulterDonnee(codageduparam, VB6.Format(DateReference, "yyyymmdd"))
      'Lecture des structures se trouvant dans le fichier resultat

      Call Fisisv32.TrapSSVError(az, 0, "")
      If az <> 0 Then
         'pas d'autre possibilité que de sortir sur une erreur
         Return True
      End If
      ' j starts at 0 and goes up by one for each structure found, and the loop ends when
      ' RecupStruct returns 0 or less. Refilling the buffer with Chr(0) keeps the previous
      ' structure's data out of the next read.
      Do
         bufresultat.Value = New String(Chr(0), 1000)
         i = Fisisv32.FISISV_RecupStruct(j, bufresultat.Value, 1000)
         If i > 0 Then
            j = j + 1

            ' Un element a ete trouve 

            gsvmotcle.Buffer = bufresultat.Value
            ' Fields are read as code/label pairs. For example, with the fields "1", "A", "2", "B"
            ' and a codeactivite of "2", libelle becomes "B". az holds the consultation's return
            ' code before it is reused here as the loop counter.
            For az = 0 To gsvmotcle.NombreDeChamps - 1 Step 2
               'Etude du buffer resultat pour determiner la position 

               If codeactivite = gsvmotcle.IdentifiantDuChamp(az) Then
                  libelle = gsvmotcle.IdentifiantDuChamp(az + 1)

                  Return True

               End If
            Next az
         End If
      Loop While i > 0

      Return False
   End Function
   ''' <summary>
   ''' Sends the act and activity in group 3101 and runs the CCAM-4a consultation. It reads
   ''' DateReference.text late-bound, so the argument must expose a text member. It returns 0 when
   ''' the consultation fails.
   ''' </summary>
   Public Function RC2(ByRef DateReference As Object, ByRef CodeActe As String, ByRef codeactivite As String) As Short
      Dim bufresultat As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(10000)

      Dim codageduparam As String
      Dim i As Integer
      Dim codeparam As Short

      i = Fisisv32.FISISV_SRT_CommencerZoneEntree

      Call Fisisv32.TrapSSVError(i, -1, "")

      codeparam = 3101
      gsvmotcle.SupprimerChamps()
      gsvmotcle.TypeDeGroupe = codeparam
      gsvmotcle.AjouterChamp(CodeActe)
      gsvmotcle.AjouterChamp(codeactivite)
      i = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))

      Call Fisisv32.TrapSSVError(i, -1, "")

      codageduparam = "CCAM-4a"

      i = Fisisv32.FISISV_SRT_ConsulterDonnee(codageduparam, VB6.Format(DateReference.text, "yyyymmdd"))
      'Lecture des structures se trouvant dans le fichier resultat

      Call Fisisv32.TrapSSVError(i, 0, "")
      If i <> 0 Then
         Return 0
      End If

      ' Only the first result structure is read.
      i = Fisisv32.FISISV_RecupStruct(0, bufresultat.Value, 10000)
      gsvmotcle.Buffer = bufresultat.Value
      If gsvmotcle.TypeDeGroupe = 3111 Then
         ' For group 3111, the function returns field 0 minus one, so "4" gives 3. For any other
         ' group type, it returns RecupStruct's return code.
         RC2 = CInt(gsvmotcle.IdentifiantDuChamp(0))

         Return Val(CStr(RC2)) - 1
      End If
      Return CInt(i)
   End Function

   ''' <summary>
   ''' Works like RC1, but sends the act and activity in group 3101 to CCAM-6 and matches
   ''' modificateur against the even fields, returning the field that follows in libelle. It returns
   ''' True when the consultation fails as well as on a match.
   ''' </summary>
   Public Function RC3(ByRef DateReference As Object, ByRef CodeActe As String, ByRef codeactivite As String, ByRef modificateur As Object, ByRef libelle As Object) As Boolean
      Dim codageduparam As String
      Dim bufresultat As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1000)
      Dim i As Integer
      Dim j As Integer
      Dim z As Integer


      z = Fisisv32.FISISV_SRT_CommencerZoneEntree

      Call Fisisv32.TrapSSVError(z, -1, "")
      'Preparation de la phase

      gsvmotcle.SupprimerChamps()
      gsvmotcle.TypeDeGroupe = 3101
      gsvmotcle.AjouterChamp(CodeActe)
      gsvmotcle.AjouterChamp(codeactivite)


      z = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))

      Call Fisisv32.TrapSSVError(z, -1, "")

      ' Both branches send the same consultation. A Date uses a .NET-style pattern where MM means
      ' month. Any other value, such as a text box's contents, goes through VB6.Format.
      If TypeOf DateReference Is Date Then

         codageduparam = "CCAM-6"
         z = Fisisv32.FISISV_SRT_ConsulterDonnee(codageduparam, Format$(DateReference, "yyyyMMdd"))

      Else

         codageduparam = "CCAM-6"
         z = Fisisv32.FISISV_SRT_ConsulterDonnee(codageduparam, VB6.Format(DateReference, "yyyymmdd")) 'lecture directe d un date textbox
      End If

      'Lecture des structures se trouvant dans le fichier resultat

      Call Fisisv32.TrapSSVError(z, 0, "")
      If z <> 0 Then
         'pas d'autre possibilité que de sortir sur une erreur
         RC3 = True

         Exit Function

      End If
      Do
         bufresultat.Value = New String(Chr(0), 1000)
         i = Fisisv32.FISISV_RecupStruct(j, bufresultat.Value, 1000)
         If i > 0 Then
            j = j + 1

            ' Un element a ete trouve 

            gsvmotcle.Buffer = bufresultat.Value
            For z = 0 To gsvmotcle.NombreDeChamps - 1 Step 2
               'Etude du buffer resultat pour determiner la position 

               If modificateur = gsvmotcle.IdentifiantDuChamp(z) Then

                  libelle = gsvmotcle.IdentifiantDuChamp(z + 1)


                  RC3 = True
                  Exit Function

               End If
            Next z
         End If
      Loop While i > 0


      RC3 = False

      Exit Function


   End Function

   ''' <summary>
   ''' Submits the birth date and then the modifier code in group 3210 to the C-Age-1 control, at
   ''' the date read from DateReference.text. It returns True only when the control returns 0.
   ''' </summary>
   Public Function RC4(ByVal DateReference As Object, ByVal codemodificateur As String, ByVal Datenaissance As String) As Boolean
      Dim codeparam As String
      Dim bufresultat As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(10000)
      Dim i As Integer

      i = Fisisv32.FISISV_SRT_CommencerZoneEntree

      Call Fisisv32.TrapSSVError(i, -1, "")
      'Preparation de la phase

      gsvmotcle.SupprimerChamps()
      gsvmotcle.TypeDeGroupe = 3210

      gsvmotcle.AjouterChamp(Datenaissance)

      gsvmotcle.AjouterChamp(codemodificateur)
      i = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))

      Call Fisisv32.TrapSSVError(i, -1, "")

      codeparam = "C-Age-1"
      i = Fisisv32.FISISV_SRT_ControlerDonnees(codeparam, VB6.Format(DateReference.text, "yyyymmdd"))

      Call Fisisv32.TrapSSVError(i, -1, "")
      If i = 0 Then
         RC4 = True

         Exit Function

      End If
      RC4 = False

      Exit Function


   End Function
   ''' <summary>
   ''' Submits the speciality, act and activity in group 3220 to the C-Executant control. A blank
   ''' acte returns False before the engine is called.
   ''' </summary>
   Public Function RC5(ByVal DateReference As Object, ByVal specialite As String, ByVal acte As String, ByVal activite As String) As Boolean
      Dim codeparam As String
      Dim bufresultat As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(10000)
      Dim i As Integer

      If Len(Trim(acte)) = 0 Then
         RC5 = False

         Exit Function
      End If

      i = Fisisv32.FISISV_SRT_CommencerZoneEntree

      Call Fisisv32.TrapSSVError(i, -1, "")
      'Preparation de la phase

      gsvmotcle.SupprimerChamps()
      gsvmotcle.TypeDeGroupe = 3220

      gsvmotcle.AjouterChamp(specialite)
      gsvmotcle.AjouterChamp(acte)
      gsvmotcle.AjouterChamp(activite)
      i = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, CInt(gsvmotcle.Taillebuffer))

      Call Fisisv32.TrapSSVError(i, -1, "")

      ' A TextBox is read through its Text property, and a Date or any other value is passed to
      ' VB6.Format directly. The function returns True only when the control returns 0.
      If TypeOf DateReference Is Windows.Forms.TextBox Then

         codeparam = "C-Executant"
         i = Fisisv32.FISISV_SRT_ControlerDonnees(codeparam, VB6.Format(DateReference.text, "yyyymmdd"))

      ElseIf TypeOf DateReference Is Date Then

         codeparam = "C-Executant"
         i = Fisisv32.FISISV_SRT_ControlerDonnees(codeparam, VB6.Format(DateReference, "yyyymmdd"))

      Else
         codeparam = "C-Executant"
         i = Fisisv32.FISISV_SRT_ControlerDonnees(codeparam, VB6.Format(DateReference, "yyyymmdd")) 'loecture directe d un date textbox
      End If

      Call Fisisv32.TrapSSVError(i, 0, "")
      If i = 0 Then
         Return True
      End If
      Return False
   End Function
End Module

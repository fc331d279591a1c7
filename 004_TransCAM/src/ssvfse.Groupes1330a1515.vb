' Builds typed records (1330 to 1515) in the shared fsessv array, drawing on facfse.ident, the
' Formsoin controls, the Vitale data, the appareils table and FISISV version reads. Each mef_
' function asks ajouteindfsessv for the next slot in indfsessv, then sets that slot's Fields
' array, FieldsCount and Type before filling the fields. Some functions add nothing when their
' condition fails, and still return 1. Only the version reads in 1440 and 1450 can return -1.
' Option Compare Text makes string tests such as = "O" ignore case, so "o" also matches.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Imports System.ServiceModel

Partial Module ssvfse
	

    ' les ssv de piece factures 1100 a 1199

    Public Function mef_1330() As Object
        indfsessv = ajouteindfsessv(indfsessv)
        fsessv(indfsessv).Fields = New String(2) {}
        fsessv(indfsessv).FieldsCount = 3
        fsessv(indfsessv).Type = 1330

        fsessv(indfsessv).Fields(0) = ""

        ' An operator code for the payment takes priority. Without one, field 0 holds the AMC
        ' number under modegestion 1 or the contract under modegestion 2, and only when widentct
        ' is positive. Any other case leaves it empty.
        If Trim(facfse.ident.cc.operateurreglement) = "" Then
            If widentct > 0 And facfse.ident.cc.modegestion = 1 Then
                If Trim(facfse.ident.cc.numeroAMC) <> "" Then
                    fsessv(indfsessv).Fields(0) = UCase(Trim(facfse.ident.cc.numeroAMC))
                End If
            End If
            If widentct > 0 And facfse.ident.cc.modegestion = 2 Then
                fsessv(indfsessv).Fields(0) = UCase(Trim(facfse.ident.cc.contrat))
            End If
        Else
            fsessv(indfsessv).Fields(0) = Trim(facfse.ident.cc.operateurreglement)
        End If

        ' The prefix is "01", then situcps field 13 padded to two digits, then field 12 as one
        ' digit. For example, 5 and 3 give "01053".
        fsessv(indfsessv).Fields(1) = "01" & VB6.Format(situcps(situec).Fields(13), "00") & VB6.Format(situcps(situec).Fields(12), "0")

        ' A convention type that starts with Chr(0) is treated as absent, and blanks keep the
        ' field width. Otherwise the secondary criterion and the return norm are each replaced by
        ' fixed runs of spaces when empty. IIf evaluates both branches, so the cleaning functions
        ' also run on empty input, where they return "".
        If Left(facfse.ident.cc.typeconvention, 1) = Chr(0) Then
            fsessv(indfsessv).Fields(1) = fsessv(indfsessv).Fields(1) & "              "
        Else
            fsessv(indfsessv).Fields(1) = fsessv(indfsessv).Fields(1) & facfse.ident.cc.typeconvention & IIf(facfse.ident.cc.criteresecondaire = "", "         ", rmppibyx(facfse.ident.cc.criteresecondaire)) & IIf(facfse.ident.cc.normeretour = "", "   ", rmppibybl(facfse.ident.cc.normeretour))
        End If

        fsessv(indfsessv).Fields(2) = ""

        Return 1S
    End Function
    ''' <summary>
    ''' This blanks "?" and Chr(0), so the result keeps the input length: "A?B" gives "A B".
    ''' Empty input gives "".
    ''' </summary>
    Public Function rmppibybl(ByRef entree As Object) As String
        Dim c As Integer
        rmppibybl = ""
        For c = 1 To Len(entree)
            If Mid(entree, c, 1) = "?" Or Mid(entree, c, 1) = Chr(0) Then
                rmppibybl = rmppibybl & " "
            Else
                rmppibybl = rmppibybl & Mid(entree, c, 1)
            End If
        Next c
    End Function
    ''' <summary>
    ''' Keeps the input length and turns "?" into "X" and Chr(0) into a space, so "A?B" gives "AXB".
    ''' Unlike rmppibybl, unknown characters become X rather than blank.
    ''' </summary>
    Public Function rmppibyx(ByRef entree As Object) As String
        Dim c As Integer

        rmppibyx = ""
        For c = 1 To Len(entree)
            If Mid(entree, c, 1) = "?" Then
                rmppibyx = rmppibyx & "X"
            ElseIf Mid(entree, c, 1) = Chr(0) Then
                rmppibyx = rmppibyx & " "
            Else
                rmppibyx = rmppibyx & Mid(entree, c, 1)
            End If
        Next c

    End Function

    Public Function mef_1410() As Object
        indfsessv = ajouteindfsessv(indfsessv)
        fsessv(indfsessv).Fields = New String(1) {}
        fsessv(indfsessv).FieldsCount = 2
        fsessv(indfsessv).Type = 1410
        ' Not applies after the comparison, so this tests tpamo <> "O". Field 0 gets a code from 1
        ' to 5. For example, tpamo "N" and tpcomp "O" with DRE and dressfse unchecked gives 4.
        If Not facfse.ident.tpamo = "O" Then
            If Not facfse.ident.tpcomp = "O" Or Formsoin.DRE.CheckState = 1 Or Formsoin.dressfse.CheckState = 1 Then
                fsessv(indfsessv).Fields(0) = 1
            Else
                fsessv(indfsessv).Fields(0) = 4
            End If
        Else
            If Not facfse.ident.tpcomp = "O" Then
                ' When tpamo is "O" and tpcomp is not, regime 4 with Check3 ticked gives 5.
                ' Anything else gives 2.
                If Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 4 And Formsoin.Check3.CheckState = 1 Then
                    fsessv(indfsessv).Fields(0) = 5
                Else
                    fsessv(indfsessv).Fields(0) = 2
                End If
            Else
                ' When both flags are "O", regimes 4 and 7 without topcmu are the only path that
                ' can give 5. Elsewhere a zero globtotalao without CASAME gives 4, modegestion 2
                ' without coordination gives 2, and other cases give 3.
                If (Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 4 Or Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 7) And facfse.ident.topcmu = False Then
                    If globtotalao = 0 And Formsoin.CASAME.CheckState <> 1 Then
                        fsessv(indfsessv).Fields(0) = 4
                    Else
                        If Formsoin.DRE.CheckState = 1 And Not facfse.ident.tpamo = "O" Then
                            fsessv(indfsessv).Fields(0) = 1
                        ElseIf Formsoin.Check3.CheckState = 1 Then
                            fsessv(indfsessv).Fields(0) = 5
                        ElseIf facfse.ident.cc.modegestion = 2 And Not facfse.ident.tpcoordonne Then
                            fsessv(indfsessv).Fields(0) = 2
                        Else
                            fsessv(indfsessv).Fields(0) = 3
                        End If
                    End If
                Else
                    If globtotalao = 0 And Formsoin.CASAME.CheckState <> 1 Then
                        fsessv(indfsessv).Fields(0) = 4
                    Else
                        If Formsoin.DRE.CheckState = 1 And Not facfse.ident.tpamo = "O" Then
                            fsessv(indfsessv).Fields(0) = 1
                        ElseIf facfse.ident.cc.modegestion = 2 And Not facfse.ident.tpcoordonne Then
                            fsessv(indfsessv).Fields(0) = 2
                        Else
                            fsessv(indfsessv).Fields(0) = 3
                        End If
                    End If
                End If
            End If

        End If

        ' The warning shows only in agreement mode when the "messagetp" key of the "general"
        ' section in tcecini is nonzero (default 1). An amount must be due, and the code chosen
        ' above must be below 2.
        If encoursagrement = 1 And GetPrivateProfileint("general", "messagetp", 1, tcecini) And facfse.ident.mtdu > 0 And Val(fsessv(indfsessv).Fields(0)) < 2 Then
            MsgBox("Attention fse sans tiers payant !!!! ")
        End If
        If Formsoin.decavf.CheckState = 1 Then
            fsessv(indfsessv).Fields(1) = "O"
        Else
            fsessv(indfsessv).Fields(1) = ""
        End If

        Return 1S
    End Function
    Public Function mef_1420() As Object
        Dim indtp As Integer
        ' And binds tighter than Or, so the last clause reads (fsevalid not "O" And a piece type
        ' selected). When neither avecAdr nor SMGfse holds, the selected index is therefore at
        ' least 0 at field 0.
        If facfse.ident.avecAdr Or facfse.ident.SMGfse = "O" Or Not facfse.ident.fsevalid = "O" And Formsoin.Combonpj.SelectedIndex > -1 Then
            indfsessv = ajouteindfsessv(indfsessv)
            fsessv(indfsessv).Fields = New String(2) {}
            fsessv(indfsessv).FieldsCount = 3
            fsessv(indfsessv).Type = 1420

            indtp = Formsoin.Combonpj.SelectedIndex

            If facfse.ident.avecAdr Then
                ' The attached-piece path takes the nature from facfse and today's date, and
                ' leaves field 2 empty.
                fsessv(indfsessv).Fields(0) = facfse.ident.naturePieceJointeAdr.ToString
                fsessv(indfsessv).Fields(1) = VB6.Format(Date.Now, "yyyymmdd0000")
                fsessv(indfsessv).Fields(2) = ""
            Else
                If facfse.ident.SMGfse = "O" Then
                    fsessv(indfsessv).Fields(0) = "1"
                Else
                    ' SMG invoices force type "1". Otherwise the combo index becomes the type
                    ' digit, and only index 2 carries a three-digit origin in field 2.
                    fsessv(indfsessv).Fields(0) = VB6.Format(indtp, "0")
                End If
                fsessv(indfsessv).Fields(1) = VB6.Format(Formsoin.datepj.Text, "yyyymmddhhnn")

                If Formsoin.Combonpj.SelectedIndex > -1 Then
                    If indtp = 2 Then
                        fsessv(indfsessv).Fields(2) = VB6.Format(Formsoin.origpj.Text, "000")
                    Else
                        fsessv(indfsessv).Fields(2) = ""
                    End If
                Else
                    fsessv(indfsessv).Fields(2) = ""
                End If
            End If
        End If
        Return 1S
    End Function
    Public Function mef_1430() As Object
        ' Looks up the entered device. With no row, the function returns 1 and adds no record.
        sqlstr = "select * from appareils where ident=" & Trim(Str(saisiefse(indfse1).appasaisi)) & ""
        snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If snapcont.EOF And snapcont.BOF Then
            mef_1430 = 1S
            snapcont.Close()
            snapcont = Nothing
        Else
            snapcont.MoveFirst()
            apparmt.identification = videsinull(snapcont.Fields("identification"))
            ' The snapshot is closed before the record is appended, so only the identification
            ' read into apparmt carries over.
            snapcont.Close()
            snapcont = Nothing
            indfsessv = ajouteindfsessv(indfsessv)
            fsessv(indfsessv).Fields = New String(1) {}
            fsessv(indfsessv).FieldsCount = 2
            fsessv(indfsessv).Type = 1430
            ' Field 0 is noprest padded to four digits, so 7 gives "0007".
            fsessv(indfsessv).Fields(0) = VB6.Format(noprest, "0000")
            fsessv(indfsessv).Fields(1) = apparmt.identification
            mef_1430 = 1S
        End If
    End Function
    Public Function mef_1440() As Object
        indfsessv = ajouteindfsessv(indfsessv)
        fsessv(indfsessv).Fields = New String(2) {}
        fsessv(indfsessv).FieldsCount = 3
        fsessv(indfsessv).Type = 1440
        'si le forçage n'est pas a zéro : envoi d'un 1440 ou on force le type de consultation de la soumission a la SV
        If facfse.ident.nbforcageFACAMO > 0 Then
            fsessv(indfsessv).Fields(0) = determineindicateur14401()
        Else
            fsessv(indfsessv).Fields(0) = " "
        End If
        If facfse.ident.nbforcageFACAMC > 0 Then
            fsessv(indfsessv).Fields(1) = determineindicateur14402()
        Else
            fsessv(indfsessv).Fields(1) = " "
        End If

        Dim gsv As GroupeSV = New GroupeSV()

        Dim retSrt As Integer = FISISV_SRT_LireVersion()

        ' If the version read fails, the error is reported and -1 returned.
        If retSrt <> 0 Then
            Call TrapSSVError(retSrt, -1, "")
            Return -1

        Else
            ' FISISV_RecupStruct writes its result into this 32000-space buffer. Field 2 is the
            ' first value read back through GroupeSV's default indexer.
            Dim buffer = New String(" "c, 32000)
            retSrt = FISISV_RecupStruct(0, buffer, 32000)
            gsv.Buffer = buffer

            fsessv(indfsessv).Fields(2) = gsv(0)
        End If
        

        Return 1S
    End Function
    Public Function mef_1450() As Object

        Dim gsv As GroupeSV = New GroupeSV()
        Dim rc As Integer
        indfsessv = ajouteindfsessv(indfsessv)
        fsessv(indfsessv).Fields = New String(1) {}
        fsessv(indfsessv).FieldsCount = 2
        fsessv(indfsessv).Type = 1450

        ' The STS identifier and version are cached in facfse.ident. They are fetched again only
        ' when their lengths are not exactly 1 and 4, so later calls reuse the stored values.
        If Len(facfse.ident.STSidentModule) <> 1 Or Len(facfse.ident.STSversionModule) <> 4 Then
            rc = FISISV_STS_LireVersion()
            ' TrapSSVError is called with rc whether or not the read succeeded.
            Call TrapSSVError(rc, -1, "")

            If rc = 0 Then
                ' traitement de la réponse
                Dim buffer = New String(" "c, 32000)
                rc = FISISV_RecupStruct(0, buffer, 32000)
                gsv.Buffer = buffer

                fsessv(indfsessv).Fields(0) = gsv(0)
                fsessv(indfsessv).Fields(1) = gsv(1)
            Else
                MsgBox("Impossible de lire la version des STS pour la structure 1450")
                ' As in 1440, the record is already appended with empty fields when this -1 is
                ' returned.
                Return -1
            End If

            facfse.ident.STSidentModule = fsessv(indfsessv).Fields(0)
            facfse.ident.STSversionModule = fsessv(indfsessv).Fields(1)
        Else
            fsessv(indfsessv).Fields(0) = facfse.ident.STSidentModule
            fsessv(indfsessv).Fields(1) = facfse.ident.STSversionModule
        End If


        Return 1S

    End Function
    Public Function mef_1511() As Object
        ' Added only when none of matfse, acctfse or SMGfse is "O", so 1511, 1512, 1513 and 1515
        ' cover separate cases.
        If Not facfse.ident.matfse = "O" And Not facfse.ident.acctfse = "O" And Not facfse.ident.SMGfse = "O" Then
            indfsessv = ajouteindfsessv(indfsessv)
            fsessv(indfsessv).Fields = New String(1) {}
            fsessv(indfsessv).FieldsCount = 2
            fsessv(indfsessv).Type = 1511
            If facfse.ident.accfse = "O" Then
                ' A date that IsDate rejects gives an empty field rather than an error from CDate.
                If IsDate(facfse.ident.dateaccmat) Then
                    fsessv(indfsessv).Fields(0) = VB6.Format(CDate(facfse.ident.dateaccmat), "yyyymmddhhnn")
                Else
                    fsessv(indfsessv).Fields(0) = ""
                End If
            Else
                fsessv(indfsessv).Fields(0) = ""
            End If

            If Not facfse.ident.fsevalid = "O" Then

                ' An empty alsacemoselle is set to "N" in the shared variable itself, so the
                ' default also stays for later use. Field 1 is filled only for invoices not yet
                ' validated.
                If alsacemoselle = "" Then alsacemoselle = "N"

                fsessv(indfsessv).Fields(1) = alsacemoselle
            Else
                fsessv(indfsessv).Fields(1) = ""
            End If
        End If
        Return 1S
    End Function
    Public Function mef_1512() As Object
        If facfse.ident.matfse = "O" Then
            indfsessv = ajouteindfsessv(indfsessv)
            fsessv(indfsessv).Fields = New String(0) {}
            fsessv(indfsessv).FieldsCount = 1
            fsessv(indfsessv).Type = 1512
            ' Same date rule as 1511: a valid dateaccmat becomes yyyymmddhhnn, and anything else
            ' gives an empty field.
            If IsDate(facfse.ident.dateaccmat) Then
                fsessv(indfsessv).Fields(0) = VB6.Format(CDate(facfse.ident.dateaccmat), "yyyymmddhhnn")
            Else
                fsessv(indfsessv).Fields(0) = ""
            End If
        End If
        Return 1S
    End Function
    Public Function mef_1513() As Object
        ' Requiring a valid date up front means field 0 is never empty here. Without a valid date,
        ' no 1513 record is added at all.
        If facfse.ident.acctfse = "O" And IsDate(facfse.ident.dateaccmat) Then
            indfsessv = ajouteindfsessv(indfsessv)
            fsessv(indfsessv).Fields = New String(2) {}
            fsessv(indfsessv).FieldsCount = 3
            fsessv(indfsessv).Type = 1513
            fsessv(indfsessv).Fields(0) = VB6.Format(CDate(facfse.ident.dateaccmat), "yyyymmddhhnn")
            fsessv(indfsessv).Fields(1) = facfse.ident.noacc
            fsessv(indfsessv).Fields(2) = facfse.ident.cleacct
        End If
        Return 1S
    End Function
    Public Function mef_1515() As Object
        If facfse.ident.SMGfse = "O" Then
            indfsessv = ajouteindfsessv(indfsessv)
            fsessv(indfsessv).Fields = New String(1) {}
            fsessv(indfsessv).FieldsCount = 1
            fsessv(indfsessv).Type = 1515
            ' The check reads the SMGMT text box, but the value written comes from mttotsmg. It is
            ' converted to hundredths as a whole number, so 12.5 gives "1250". A non-numeric box
            ' gives an empty field.
            If IsNumeric(Formsoin.SMGMT.Text) Then
                fsessv(indfsessv).Fields(0) = VB6.Format((facfse.ident.mttotsmg * 100), "######0")
            Else
                fsessv(indfsessv).Fields(0) = ""
            End If
        End If
        Return 1S
    End Function
End Module

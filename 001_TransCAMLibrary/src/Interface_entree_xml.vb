Imports TransCAM_Library.structures_publiques_xml.retourExportXMLStr

Public Module Interface_entree_xml

    ''' <summary>
    ''' The complementary contract's modegestion for an imported invoice: 2 with DRE or dressfse, 1
    ''' otherwise, as the program's own import sets it.
    ''' </summary>
    Public Enum modes_TS
        electronique = 1
        papier = 2
    End Enum

    Public Sub chargerLigneXML(indexLigne As Integer)
        Call trfsexml.chargerLigneXML(indexLigne)
    End Sub


    ''' <summary>
    ''' charge la ligne importée  d'un fichier xml( que l'insertion soit faite ou non dans la liste d'ajout)
    ''' demande en outre la recopie des prix et de l'entente préalable
    ''' </summary>
    ''' <param name="indexLigne">la ligne à charger</param>
    ''' <param name="dans_ecran">true si on insère dans la liste d'ajout</param>
    ''' <remarks></remarks>
    Public Sub chargerLigneXML_Fin(ByVal indexLigne As Integer, ByVal dans_ecran As Boolean)
        ' saisiexml is read at indexLigne + 1, while the helpers below receive indexLigne itself;
        ' keep both offsets in step.
        With saisiexml(indexLigne + 1)
            If dans_ecran Then
                chargeprixxml(indexLigne)
                ' Prior approvals are cleared only for lines placed in the add list.
                ReDim prestaentente(0)
            End If

            chargeententexml(indexLigne)
            If .nuit Then ajoutenuitxml(indexLigne)
            'si mode ferie auto, on transforme l'ajout des données en ajout de données fériées 
            If .ferie = True Then donfds.ajoutenuitferie(indexLigne, 0)
            ' Details load for lines placed in the add list, and also for holiday lines that are
            ' not.
            If dans_ecran Or .ferie Then
                chargedetailxml(indexLigne)
            End If
        End With
    End Sub

    Public Function exportXML(parametresExportXML As structures_publiques_xml.parametresExportXMLStr) As structures_publiques_xml.retourExportXMLStr
        Return trfsexml.exportXML(parametresExportXML)
    End Function

    Public Sub inixml(ByRef txml As Timer)
        Call trfsexml.inixml(txml)
    End Sub
    '***********************************************************************
    '                               set du contrat complémentaire dans l'entrée
    '***********************************************************************
    Public Sub set_complementaire_xml(facxml As structures_publiques_xml.facturexml, en_AME As Boolean)

        Call razcontratcomp()


        ' A DRE or dressfse invoice is handled on paper, any other electronically.
        If facxml.ident.DRE Or facxml.ident.dressfse Then
            facfse.ident.cc.modegestion = modes_TS.papier
        Else
            facfse.ident.cc.modegestion = modes_TS.electronique

        End If

        Call forcecontratcompxml(benec, facxml.ident.contratcomp, facxml.ident.DateFSE)

        Call chargecontratcompxml()
        facfse.ident.contratCompXML = facxml.ident.contratcomp
        ' en_AME is set only when widentct is positive; otherwise the earlier value stays.
        If widentct > 0 Then facfse.ident.en_AME = en_AME
    End Sub
End Module

Imports TransCAM_Library
Imports Xunit

<Collection("bibliotheque")>
Public Class ErreursTransTests
    ''' <summary>
    ''' The processing-errors screen opens on the errors not yet corrected: its grid holds one row a
    ''' stored error, labelled lot/transmission lot [FSE], and the title counts them.
    ''' </summary>
    <Fact>
    Public Sub UncorrectedErrorsFillTheGrid()
        Using base As New BaseDeTest()
            accesbd32.base_envoi = accesbd32.bdd
            structures_publiques_librairie.tcecini = IO.Path.Combine(base.Dossier, "tcsoin.ini")
            structures_publiques_librairie.fisisoinini = IO.Path.Combine(base.Dossier, "transcam.ini")
            accesbd32.bdd.Execute("INSERT INTO erreurs_rsp (ersp_corrigee, ERSP_DATE_RSP, ersp_libelle, ersp_no_fse, ERSP_NO_LOT, ERSP_NO_LOT_TRANS, ERSP_NOM_FICHIER) VALUES (False, #03/05/2026#, 'NIR inconnu', 12, '001', '101', 'RSP001')")
            accesbd32.bdd.Execute("INSERT INTO erreurs_rsp (ersp_corrigee, ERSP_DATE_RSP, ersp_libelle, ersp_no_fse, ERSP_NO_LOT, ERSP_NO_LOT_TRANS, ERSP_NOM_FICHIER) VALUES (True, #03/04/2026#, 'Taux erroné', 7, '002', '102', 'RSP002')")
            Using f As New ErreursTrans()
                f.Show()
                Assert.Equal(1, f.Listeerreur.Rows.Count)
                Assert.Equal("001/101 [12]", f.Listeerreur.Rows(0).Cells(0).Value)
                Assert.Equal("NIR inconnu", f.Listeerreur.Rows(0).Cells(2).Value)
                Assert.Equal("Erreurs de traitement [1 erreur(s)]", f.Text)
            End Using
        End Using
    End Sub
End Class

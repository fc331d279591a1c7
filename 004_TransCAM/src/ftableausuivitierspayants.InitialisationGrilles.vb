' Builds the column layout of the six grids on the third-party-payment follow-up form: invoices,
' settlements, rejections, oponstuelles, unassigned items and claim reports. For each grid,
' initgrid empties the grid and adds its columns in order, named Col0, Col1 and so on. It then
' sets each column's width from a value stored under the section "tableausuivitierspayants" of the
' profile file tcecini, falling back to a built-in default. The grids share no data here; only the
' counter i and the settings file link the six blocks.
Imports TransCAM.TLSI_DROITS

Partial Friend Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Rebuilds every grid from scratch, so it can run again without stacking a second set of
    ''' columns on the first; any rows already shown are lost on each call.
    ''' </summary>
    Private Sub initgrid()
        ' i always holds the index of the column just added, because each Add appends after the
        ' Clear; the width and alignment calls that follow rely on this, so a new column needs its
        ' own increment or later settings land on the wrong column.
        Dim i As Short, j As Integer
        With Listefs
            ' Rows are cleared before the columns so the grid is fully empty before the new layout
            ' is added.
            .Rows.Clear()
            .Columns.Clear()
            j = 0
            i = 0
            ''Colonne0:
            .Columns.Add("Col" & Trim(Str(i)), "Date facture")
            i = i + 1
            ''Colonne1:
            .Columns.Add("Col" & Trim(Str(i)), "N°FSE [Lot]")
            i = i + 1
            ''Colonne2:
            .Columns.Add("Col" & Trim(Str(i)), "P.S.")
            i = i + 1
            ''Colonne3:
            .Columns.Add("Col" & Trim(Str(i)), "Nom")
            i = i + 1
            ''Colonne4:
            .Columns.Add("Col" & Trim(Str(i)), "NIR")
            i = i + 1
            ''Colonne5:
            .Columns.Add("Col" & Trim(Str(i)), "Organisme AMO")
            i = i + 1
            ''Colonne6:
            .Columns.Add("Col" & Trim(Str(i)), "Organisme COMP")
            i = i + 1
            ''Colonne7:
            .Columns.Add("Col" & Trim(Str(i)), "Mont. AMO")
            i = i + 1
            ''Colonne8:
            .Columns.Add("Col" & Trim(Str(i)), "Mont. COMP")
            i = i + 1
            ''Colonne9:
            .Columns.Add("Col" & Trim(Str(i)), "Mont. total")
            i = i + 1
            ''Colonne10:
            .Columns.Add("Col" & Trim(Str(i)), "Restant dû")
            ' Listefs widths go through Set_Colwidth, and the defaults are fractions of the grid's
            ' current width rather than fixed pixels. For a grid 1200 wide, column 0 gets 1200/12
            ' = 100 and column 2 gets 1200/7.5 = 160. The third argument is only used when no
            ' value is stored under the key "listefscolwidthn" plus the column number.
            .Set_Colwidth(0, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn0", CInt(Listefs.Width / 12), tcecini))
            .Set_Colwidth(1, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn1", CInt(Listefs.Width / 12), tcecini))
            .Set_Colwidth(2, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn2", CInt(Listefs.Width / 7.5), tcecini))
            ' CInt rounds the fractional result, so a 1200-wide grid gives 1200/8.2 = 146.34,
            ' which becomes 146 for columns 3 and 4.
            .Set_Colwidth(3, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn3", CInt(Listefs.Width / 8.2), tcecini))
            .Set_Colwidth(4, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn4", CInt(Listefs.Width / 8.2), tcecini))
            .Set_Colwidth(5, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn5", CInt(Listefs.Width / 10), tcecini))
            .Set_Colwidth(6, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn6", CInt(Listefs.Width / 10.5), tcecini))
            .Set_Colwidth(7, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn7", CInt(Listefs.Width / 15), tcecini))
            .Set_Colwidth(8, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn8", CInt(Listefs.Width / 15), tcecini))
            .Set_Colwidth(9, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn9", CInt(Listefs.Width / 15), tcecini))
            .Set_Colwidth(10, GetPrivateProfileint("tableausuivitierspayants", "listefscolwidthn10", CInt(Listefs.Width / 15), tcecini))
            ' Only the four amount columns, 7 to 10, get alignment code 1; every other Listefs
            ' column keeps the grid's default alignment.
            .Set_Colalignment(7, 1)
            .Set_Colalignment(8, 1)
            .Set_Colalignment(9, 1)
            .Set_Colalignment(10, 1)
        End With
        ' The remaining grids set widths and alignment directly on the DataGridView column
        ' objects, with fixed pixel defaults instead of fractions of the grid width.
        With Listereglements
            .Rows.Clear()
            .Columns.Clear()
            i = 0
            ''Colonne0:
            .Columns.Add("Col" & Trim(Str(i)), "Date")
            ' CStr adds no leading space, so the key for column 0 reads
            ' "listereglementscolwidthn0", and the key for column 3 reads
            ' "listereglementscolwidthn3".
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 71, tcecini)
            i = i + 1
            ''Colonne1:
            .Columns.Add("Col" & Trim(Str(i)), "MT AMO")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 73, tcecini)
            ' The four amount columns, MT AMO to MT VIR (indexes 1 to 4), are right-aligned so
            ' figures line up; the text columns after them keep the default alignment.
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne2:
            .Columns.Add("Col" & Trim(Str(i)), "MT COMP")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 80, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne3:
            .Columns.Add("Col" & Trim(Str(i)), "MT SUP")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 71, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne4:
            .Columns.Add("Col" & Trim(Str(i)), "MT VIR")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 71, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne5:
            .Columns.Add("Col" & Trim(Str(i)), "TYP")
            ' TYP, PAYEUR and LIBELLE default to a width of 20. They only get wider if a larger
            ' value is stored in the profile file.
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 20, tcecini)
            i = i + 1
            ''Colonne6:
            .Columns.Add("Col" & Trim(Str(i)), "PAYEUR")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 20, tcecini)
            i = i + 1
            ''Colonne7:
            .Columns.Add("Col" & Trim(Str(i)), "LIBELLE")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 20, tcecini)
            i = i + 1
            ''Colonne8:
            .Columns.Add("Col" & Trim(Str(i)), "REFERENCE")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
            ''Colonne9:
            .Columns.Add("Col" & Trim(Str(i)), "REF DETTE")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "listereglementscolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
        End With

        ' Rejection widths are read under keys starting with "Rejetscolwidthn", not
        ' "Listerejetscolwidthn". A stored width must use that prefix to take effect.
        With Listerejets
            .Rows.Clear()
            .Columns.Clear()
            i = 0
            ''Colonne0:
            .Columns.Add("Col" & Trim(Str(i)), "Date")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Rejetscolwidthn" & CStr(i), 71, tcecini)
            i = i + 1
            ''Colonne1:
            .Columns.Add("Col" & Trim(Str(i)), "Libellé")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Rejetscolwidthn" & CStr(i), 180, tcecini)
            i = i + 1
            ''Colonne2:
            .Columns.Add("Col" & Trim(Str(i)), "Niveau")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Rejetscolwidthn" & CStr(i), 50, tcecini)
            i = i + 1
            ''Colonne3:
            .Columns.Add("Col" & Trim(Str(i)), "Prest")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Rejetscolwidthn" & CStr(i), 50, tcecini)
            i = i + 1
            ''Colonne4:
            .Columns.Add("Col" & Trim(Str(i)), "Cor")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Rejetscolwidthn" & CStr(i), 50, tcecini)
            i = i + 1
            ''Colonne5:
            .Columns.Add("Col" & Trim(Str(i)), "Libellé")
            ' This header repeats the one on column 1, but the column name (Col5) and the settings
            ' key (n5) still differ, so the two widths are stored separately.
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Rejetscolwidthn" & CStr(i), 180, tcecini)
            i = i + 1
        End With
        ' The grid gets twelve columns, indexes 0 to 11. Emetteur, NIR, Montant and MT VIR are
        ' right-aligned; the remaining columns use the default alignment.
        With oponstuelles
            .Rows.Clear()
            .Columns.Clear()
            i = 0
            ''Colonne0:
            .Columns.Add("Col" & Trim(Str(i)), "Date")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 71, tcecini)
            i = i + 1
            ''Colonne1:
            .Columns.Add("Col" & Trim(Str(i)), "Emetteur")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne2:
            .Columns.Add("Col" & Trim(Str(i)), "NIR")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne3:
            .Columns.Add("Col" & Trim(Str(i)), "Montant")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne4:
            .Columns.Add("Col" & Trim(Str(i)), "TYP")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 20, tcecini)
            i = i + 1
            ''Colonne5:
            .Columns.Add("Col" & Trim(Str(i)), "VIR1")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
            ''Colonne6:
            .Columns.Add("Col" & Trim(Str(i)), "VIR2")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
            ''Colonne7:
            .Columns.Add("Col" & Trim(Str(i)), "MT VIR")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne8:
            .Columns.Add("Col" & Trim(Str(i)), "Période")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
            ''Colonne9:
            .Columns.Add("Col" & Trim(Str(i)), "Début")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
            ''Colonne10:
            .Columns.Add("Col" & Trim(Str(i)), "Fin")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
            ''Colonne11:
            .Columns.Add("Col" & Trim(Str(i)), "DETTE")
            ' No increment follows this last column, so i stays at 11 when the block ends; the
            ' next block resets it to 0 before use.
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "oponstuellescolwidthn" & CStr(i), 100, tcecini)
        End With
        ' The grid gets thirteen columns, indexes 0 to 12. Every column from FACTURE through Mt
        ' VIR, plus the remaining-amount column, is right-aligned.
        With Nonaffectes
            .Rows.Clear()
            .Columns.Clear()
            i = 0
            ''Colonne0:
            .Columns.Add("Col" & Trim(Str(i)), "Date")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 71, tcecini)
            i = i + 1
            ''Colonne1:
            .Columns.Add("Col" & Trim(Str(i)), "FACTURE")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne2:
            .Columns.Add("Col" & Trim(Str(i)), "PATIENT")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne3:
            .Columns.Add("Col" & Trim(Str(i)), "NIR")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne4:
            .Columns.Add("Col" & Trim(Str(i)), "EMETTEUR")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne5:
            .Columns.Add("Col" & Trim(Str(i)), "Mt AMO")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne6:
            .Columns.Add("Col" & Trim(Str(i)), "Mt COMP")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne7:
            .Columns.Add("Col" & Trim(Str(i)), "Mt SUP")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne8:
            .Columns.Add("Col" & Trim(Str(i)), "Mt VIR")
            ' Mt VIR defaults to a width of 20, while the other amount columns default to 73.
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 20, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne9:
            .Columns.Add("Col" & Trim(Str(i)), "VIR1")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
            ''Colonne10:
            .Columns.Add("Col" & Trim(Str(i)), "VIR2")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
            'Reste du:
            .Columns.Add("Col" & Trim(Str(i)), "Restant dû")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 73, tcecini)
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ' ID is the last column, at index 12, with its width key ending in "n12"; it has no
            ' alignment set.
            .Columns.Add("Col" & Trim(Str(i)), "ID")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "Nonaffectescolwidthn" & CStr(i), 100, tcecini)

        End With


        ' The claim-report grid gets six columns, indexes 0 to 5, each with its own width key
        ' ending in its index.
        With RapportsDeReclamation
            .Rows.Clear()
            .Columns.Clear()
            i = 0
            ''Colonne0:
            .Columns.Add("Col" & Trim(Str(i)), "Date Envoi")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & CStr(i), 71, tcecini)
            i = i + 1
            ''Colonne1:
            .Columns.Add("Col" & Trim(Str(i)), "Libellé")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & CStr(i), 150, tcecini)
            ' Libellé is the only right-aligned column in this grid.
            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            i = i + 1
            ''Colonne2:
            .Columns.Add("Col" & Trim(Str(i)), "Etat")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & CStr(i), 100, tcecini)
            i = i + 1
            ' Date Retour, Retour and Erreur follow at indexes 3 to 5 and keep the same one-step
            ' increment. Their widths are read from "RapportsDeReclamationcolwidthn3" to "n5".
            .Columns.Add("Col" & Trim(Str(i)), "Date Retour")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & CStr(i), 71, tcecini)
            i = i + 1
            .Columns.Add("Col" & Trim(Str(i)), "Retour")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & CStr(i), 120, tcecini)
            i = i + 1
            .Columns.Add("Col" & Trim(Str(i)), "Erreur")
            .Columns(i).Width = GetPrivateProfileint("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & CStr(i), 160, tcecini)
            i = i + 1

        End With
    End Sub
End Class

' Builds the column layout of six grids on the tier-payant follow-up form: the invoice list,
' payments, rejections, oponstuelles, Nonaffectes and claim reports. For each grid it empties rows
' and columns, then adds columns in a fixed order, named Col0, Col1 and so on, each with a French
' header. Each width comes from an integer key in the "tableausuivitierspayants" section of the
' file named by tcecini, with a built-in default. A key is a per-grid prefix plus the column
' index, so a stored width belongs to a position, not to a header. Listefs scales its defaults
' from its own width and sizes columns through Set_Colwidth, while the other five grids set
' Columns(i).Width directly and right-align most amount columns.
Imports TransCAM_Library.chargementdossierstiers
Imports TransCAM_Library.idcc
Imports System.Math
Imports System.Drawing.Printing
Imports TransCAM_Library.Lettrage


Partial Public Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Can be called again at any time. Each grid is cleared before its columns are added, so a
    ''' second call rebuilds the same layout rather than appending another set of columns. Any rows
    ''' shown before the call are lost and must be reloaded by the caller.
    ''' </summary>
    Private Sub initgrid()
        ' One counter is reused across all six grids and reset to 0 at the start of each With
        ' block. Inside a block it always equals the index of the column just added, which lets
        ' Columns(Varcol) address that column and lets the width key carry the same number.
        Dim varcol As Short = 0

        ' Listefs adds all eleven columns first and sizes them afterwards with literal indexes 0
        ' to 10. Adding, removing or reordering a header here means renumbering the Set_Colwidth
        ' and Set_Colalignment calls below by hand.
        With Listefs
            ' Rows are cleared before columns, so the grid is empty when its column set is
            ' replaced.
            .Rows.Clear()
            .Columns.Clear()
            varcol = 0
            ' Str turns a non-negative number into text with a leading space, for example Str(0)
            ' gives " 0", and Trim removes that space, so the column name becomes "Col0" rather
            ' than "Col 0".
            .Columns.Add("Col" & Trim(Str(Varcol)), "Date facture")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "N°FSE [Lot]")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "P.S.")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Nom")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "NIR")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Organisme AMO")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Organisme COMP")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Mont. AMO")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Mont. COMP")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Mont. total")
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Restant dû")
            ' The default for each Listefs column is a fraction of the grid's width at the moment
            ' initgrid runs, so the defaults change if the form is resized before the call. For
            ' example, with Listefs.Width at 920, column 0 defaults to 920 / 11.5 = 80. A stored
            ' "listefscolwidthn0" value replaces that default.
            .Set_Colwidth(0, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn0", Listefs.Width / 11.5, tcecini))
            ' Column 1, the FSE number with its lot, gets by far the largest share: with a width
            ' of 920 its default is 920 / 1.5, about 613. Together the eleven divisors add up to
            ' more than the grid's width, so the default layout is wider than the visible area.
            .Set_Colwidth(1, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn1", Listefs.Width / 1.5, tcecini))
            .Set_Colwidth(2, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn2", Listefs.Width / 18.5, tcecini))
            .Set_Colwidth(3, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn3", Listefs.Width / 6, tcecini))
            .Set_Colwidth(4, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn4", Listefs.Width / 7, tcecini))
            .Set_Colwidth(5, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn5", Listefs.Width / 9.5, tcecini))
            .Set_Colwidth(6, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn6", Listefs.Width / 10.5, tcecini))
            .Set_Colwidth(7, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn7", Listefs.Width / 10.5, tcecini))
            .Set_Colwidth(8, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn8", Listefs.Width / 19, tcecini))
            .Set_Colwidth(9, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn9", Listefs.Width / 18, tcecini))
            .Set_Colwidth(10, GetPrivateProfileInt("tableausuivitierspayants", "listefscolwidthn10", Listefs.Width / 18, tcecini))


            ' Columns 7 to 10 hold the four amounts: AMO, complementary, total and remaining due.
            ' They are the only Listefs columns passed to Set_Colalignment, each with the value 1.
            .Set_Colalignment(7, 1)
            .Set_Colalignment(8, 1)
            .Set_Colalignment(9, 1)
            .Set_Colalignment(10, 1)
        End With

        ' The payments grid has fourteen columns, indexes 0 to 13. The widths are read with keys
        ' "listereglementscolwidthn0" to "listereglementscolwidthn13". Each width is set right
        ' after its column is added, while Varcol still points at that column.
        With Listereglements
            .Rows.Clear()
            .Columns.Clear()
            varcol = 0
            ' Here Varcol is joined with &, which converts the number without the leading space
            ' that Str adds, so the key becomes "listereglementscolwidthn0" with no Trim needed.
            .Columns.Add("Col" & Trim(Str(Varcol)), "Date")
            ' A column's fixed default, 71 here, is used only when the key is missing from the
            ' settings file.
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 71, tcecini)

            varcol = varcol + 1
            ' The four amount columns, AMO, COMP, SUP and VIR at indexes 1 to 4, are right-aligned
            ' so their figures line up. The date and text columns keep the grid's default
            ' alignment.
            .Columns.Add("Col" & Trim(Str(Varcol)), "MT AMO")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "MT COMP")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 80, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "MT SUP")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 71, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "MT VIR")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 71, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            ' TYP, PAYEUR and LIBELLE default to a narrow 20, so they show little until a wider
            ' value is saved under their keys, indexes 5 to 7.
            .Columns.Add("Col" & Trim(Str(Varcol)), "TYP")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 20, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "PAYEUR")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 20, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "LIBELLE")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 20, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "REFERENCE")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "REF DETTE")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 100, tcecini)

            ' The nature and recovery code and label columns, indexes 10 to 13, all default to
            ' 100.
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "CODE NATURE")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 100, tcecini)

            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "LIBELLE NATURE")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 100, tcecini)

            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "CODE RECUP")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 100, tcecini)

            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "LIBELLE RECUP")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "listereglementscolwidthn" & Varcol, 100, tcecini)

            varcol = varcol + 1

        End With

        ' The rejections grid has six columns and reads its widths from "Rejetscolwidthn0" to
        ' "Rejetscolwidthn5". None of its columns is right-aligned.
        With Listerejets
            .Rows.Clear()
            .Columns.Clear()
            varcol = 0
            .Columns.Add("Col" & Trim(Str(Varcol)), "Date")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Rejetscolwidthn" & Varcol, 71, tcecini)
            varcol = varcol + 1
            ' Two columns share the header "Libellé", at indexes 1 and 5. Their names, Col1 and
            ' Col5, still differ, so code that looks up a column by name can tell them apart.
            .Columns.Add("Col" & Trim(Str(Varcol)), "Libellé")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Rejetscolwidthn" & Varcol, 180, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Niveau")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Rejetscolwidthn" & Varcol, 50, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Prest")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Rejetscolwidthn" & Varcol, 50, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Cor")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Rejetscolwidthn" & Varcol, 50, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Libellé")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Rejetscolwidthn" & Varcol, 180, tcecini)
            varcol = varcol + 1
        End With

        ' The oponstuelles grid has sixteen columns, indexes 0 to 15, sized from
        ' "oponstuellescolwidthn0" to "oponstuellescolwidthn15".
        With oponstuelles
            .Rows.Clear()
            .Columns.Clear()
            varcol = 0
            .Columns.Add("Col" & Trim(Str(Varcol)), "Date")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 71, tcecini)
            varcol = varcol + 1
            ' Emetteur and NIR are right-aligned in this grid, as is the Montant column, so the
            ' identifiers line up on the right like the amounts do.
            .Columns.Add("Col" & Trim(Str(Varcol)), "Emetteur")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "NIR")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Montant")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "TYP")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 20, tcecini)
            varcol = varcol + 1
            ' VIR1 and VIR2 at indexes 5 and 6 keep the default alignment and a default width of
            ' 100.
            .Columns.Add("Col" & Trim(Str(Varcol)), "VIR1")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "VIR2")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            ' MT VIR sits at index 7, between the VIR references and the period columns. Its right
            ' alignment is set on the following statement while Varcol still holds 7.
            .Columns.Add("Col" & Trim(Str(Varcol)), "MT VIR")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 73, tcecini)

            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Période")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Début")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Fin")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            ' From DETTE onward, indexes 11 to 15, the columns default to 100 and keep the default
            ' alignment.
            .Columns.Add("Col" & Trim(Str(Varcol)), "DETTE")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Code")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Libelle")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Code Recup")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Libelle Recup")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "oponstuellescolwidthn" & varcol, 100, tcecini)

        End With

        ' The Nonaffectes grid has thirteen columns, indexes 0 to 12, sized from the
        ' "Nonaffectescolwidthn" keys. Here FACTURE, PATIENT, NIR and EMETTEUR are right-aligned
        ' along with the amounts.
        With Nonaffectes
            .Rows.Clear()
            .Columns.Clear()
            varcol = 0
            .Columns.Add("Col" & Trim(Str(Varcol)), "Date")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 71, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "FACTURE")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "PATIENT")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "NIR")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "EMETTEUR")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Mt AMO")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Mt COMP")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Mt SUP")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            ' Mt VIR is right-aligned like the other amounts but defaults to only 20, much
            ' narrower than its neighbours at 73, until a width is saved for index 8.
            .Columns.Add("Col" & Trim(Str(Varcol)), "Mt VIR")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 20, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "VIR1")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "VIR2")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            ' Restant dû is at index 11, so its stored width is read from
            ' "Nonaffectescolwidthn11".
            .Columns.Add("Col" & Trim(Str(Varcol)), "Restant dû")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 73, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            ' ID is the last column, at index 12. It is added without a following increment, so
            ' Varcol ends this block at 12.
            .Columns.Add("Col" & Trim(Str(Varcol)), "ID")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "Nonaffectescolwidthn" & varcol, 100, tcecini)
        End With

        ' The claim reports grid is rebuilt the same way as the others, with its six columns sized
        ' from their own key prefix.
        With RapportsDeReclamation
            .Rows.Clear()
            .Columns.Clear()
            varcol = 0
            ' This grid has six columns, at indexes 0 to 5, so only the first six width keys of
            ' its own prefix affect it.
            .Columns.Add("Col" & Trim(Str(Varcol)), "Date Envoi")
            ' These widths are read with the "RapportsDeReclamationcolwidthn" keys, kept apart from
            ' the keys the Nonaffectes grid uses, and the defaults given here apply only while a
            ' key is absent.
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & varcol, 71, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Libellé")
            ' Libellé, at index 1, is the only right-aligned column in this grid. The dates,
            ' status, return and error columns keep the default alignment.
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & varcol, 150, tcecini)
            .Columns(Varcol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Etat")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & varcol, 100, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Date Retour")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & varcol, 71, tcecini)
            varcol = varcol + 1
            .Columns.Add("Col" & Trim(Str(Varcol)), "Retour")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & varcol, 120, tcecini)
            varcol = varcol + 1
            ' Erreur, at index 5, defaults to 160, the widest in this grid. A width stored under
            ' "RapportsDeReclamationcolwidthn5" replaces that default.
            .Columns.Add("Col" & Trim(Str(Varcol)), "Erreur")
            .Columns(Varcol).Width = GetPrivateProfileInt("tableausuivitierspayants", "RapportsDeReclamationcolwidthn" & varcol, 160, tcecini)
            varcol = varcol + 1

        End With
    End Sub

End Class

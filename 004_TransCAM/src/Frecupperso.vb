Option Strict Off
Option Explicit On

''' <summary>
''' Copies to the current practitioner (identtableprat) the saved entries (CCAM_Saisie and their
''' CCAM_SaisieLigne lines) of another practitioner chosen in the list. Opened from ListeActes.
''' </summary>
Friend Class Frecupperso
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' List1 is filled on Load with the idps values of the other practitioners who have saved
    ''' entries, and Command1 copies every entry of the selected one to identtableprat.
    ''' </summary>
    Public WithEvents List1 As New System.Windows.Forms.ListBox
    Public WithEvents Command1 As New System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Text = "Récupérer les saisies d'un autre praticien"
        ClientSize = New System.Drawing.Size(300, 230)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        List1.SetBounds(8, 8, 284, 180)
        Command1.SetBounds(212, 198, 80, 24)
        Command1.Text = "Copier"
        Controls.AddRange(New System.Windows.Forms.Control() {List1, Command1})
    End Sub

    Private Sub Frecupperso_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Leaving out identtableprat keeps the current practitioner from copying onto himself, and
        ' distinct gives one list item per practitioner however many entries he has.
        Dim qdf As DAO.QueryDef = CCAMmod.CCAM_db.CreateQueryDef("", "PARAMETERS pidps Long; select distinct idps from CCAM_Saisie where idps <> [pidps]")
        qdf.Parameters("pidps").Value = identtableprat
        Dim rs As DAO.Recordset = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
        List1.Items.Clear()
        Do Until rs.EOF
            List1.Items.Add(rs.Fields("idps").Value)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' With nothing selected, nothing is copied and the form stays open.
        If List1.SelectedIndex < 0 Then Exit Sub
        Dim qdf As DAO.QueryDef = CCAMmod.CCAM_db.CreateQueryDef("", "PARAMETERS pidps Long; select * from CCAM_Saisie where idps = [pidps]")
        qdf.Parameters("pidps").Value = List1.SelectedItem
        Dim rs As DAO.Recordset = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Do Until rs.EOF
            ' This recordset only serves to add one copy of the current source entry through
            ' AddNew.
            Dim copie As DAO.Recordset = CCAMmod.CCAM_db.OpenRecordset("select * from CCAM_Saisie where id = 0")
            copie.AddNew()
            ' The id read after AddNew is the one later stored as idsaisie in each copied line, so
            ' it must be taken from the new row and not from rs.
            Dim idCopie As Integer = copie.Fields("id").Value
            For Each f As DAO.Field In rs.Fields
                ' Every field except id is copied, so the new row keeps its own key. Then idps is
                ' overwritten to hand the copy to the current practitioner.
                If f.Name <> "id" Then copie.Fields(f.Name).Value = f.Value
            Next
            copie.Fields("idps").Value = identtableprat
            copie.Update()
            copie.Close()
            Dim ql As DAO.QueryDef = CCAMmod.CCAM_db.CreateQueryDef("", "PARAMETERS pid Long; select * from CCAM_SaisieLigne where idsaisie = [pid]")
            ' The lines are found through the source entry's id, and the copies point to the new
            ' one.
            ql.Parameters("pid").Value = rs.Fields("id").Value
            Dim lignes As DAO.Recordset = ql.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
            Dim lignesCopie As DAO.Recordset = CCAMmod.CCAM_db.OpenRecordset("select * from CCAM_SaisieLigne where id = 0")
            Do Until lignes.EOF
                lignesCopie.AddNew()
                For Each f As DAO.Field In lignes.Fields
                    If f.Name <> "id" Then lignesCopie.Fields(f.Name).Value = f.Value
                Next
                ' Re-pointing idsaisie attaches each copied line to the new entry, while the
                ' source lines stay unchanged.
                lignesCopie.Fields("idsaisie").Value = idCopie
                lignesCopie.Update()
                lignes.MoveNext()
            Loop
            lignes.Close()
            lignesCopie.Close()
            rs.MoveNext()
        Loop
        rs.Close()
        ' Nothing checks for earlier copies, so copying the same practitioner again adds a second
        ' set of entries.
        Close()
    End Sub
End Class

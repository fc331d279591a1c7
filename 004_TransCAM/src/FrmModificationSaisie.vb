Option Strict Off
Option Explicit On

''' <summary>
''' Renames a saved entry (CCAM_Saisie) of the entry list (ListeActes): indexSaisie is its id.
''' </summary>
Friend Class FrmModificationSaisie
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The id of the CCAM_Saisie row to rename. It must be set before the form is shown, because
    ''' Load reads it.
    ''' </summary>
    Public indexSaisie As Integer
    Public WithEvents tbLibelle As New System.Windows.Forms.TextBox
    Public WithEvents Command1 As New System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Text = "Modification d'une saisie"
        ClientSize = New System.Drawing.Size(360, 70)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        tbLibelle.SetBounds(8, 8, 344, 20)
        Command1.SetBounds(272, 38, 80, 24)
        Command1.Text = "OK"
        Controls.AddRange(New System.Windows.Forms.Control() {tbLibelle, Command1})
        ' Pressing Enter in the text box acts as OK.
        AcceptButton = Command1
    End Sub

    ''' <summary>
    ''' Builds a new parameterized query for each call. Load opens it as a read-only snapshot, and
    ''' the click opens it as a dynaset so the row can be edited.
    ''' </summary>
    Private Function saisie() As DAO.QueryDef
        Dim qdf As DAO.QueryDef = CCAMmod.CCAM_db.CreateQueryDef("", "PARAMETERS pid Long; select * from CCAM_Saisie where id = [pid]")
        qdf.Parameters("pid").Value = indexSaisie
        Return qdf
    End Function

    Private Sub FrmModificationSaisie_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim rs As DAO.Recordset = saisie().OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' When no row has this id, the box stays empty.
        If Not rs.EOF Then tbLibelle.Text = videsinull(rs.Fields("libelle"))
        rs.Close()
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim rs As DAO.Recordset = saisie().OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' An empty label or a missing row saves nothing, and the form still closes without a
        ' message.
        If Not rs.EOF And tbLibelle.Text <> "" Then
            rs.Edit()
            rs.Fields("libelle").Value = tbLibelle.Text
            rs.Update()
        End If
        rs.Close()
        Close()
    End Sub
End Class

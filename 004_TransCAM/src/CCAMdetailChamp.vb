Option Compare Text
Option Strict Off
Option Explicit On
Partial Friend Class CCAMdetailChamp
	Inherits System.Windows.Forms.Form
    WriteOnly Property Champ() As String
        Set(ByVal Value As String)
            'ici, à la réception, on remplace tous les chriage retour chariot (même \r seul ou \n seul)
            'par un espace, pour que ca tienne sur 1 seule ligne
            Dim produit As String = ""
            Dim i As Short
            ' The Short counter overflows on values over 32767 characters. A CR LF pair
            ' becomes one space. An empty or Nothing value leaves
            ' the title empty.
            For i = 1 To Len(Value)
                'teste que ce soit un retour chariot
                If Mid(Value, i, 2) = Chr(13) & Chr(10) Or Mid(Value, i, 1) = Chr(13) Or Mid(Value, i, 1) = Chr(10) Then
                    If Mid(Value, i, 2) = Chr(13) & Chr(10) Then i = i + 1
                    produit = produit & " "
                Else
                    produit = produit & (Mid(Value, i, 1))
                End If
            Next
            Me.Text = produit
        End Set
    End Property

    WriteOnly Property valeur() As String
        Set(ByVal Value As String)
            'ici, à la reception, on remplace chaque chr13 ou chr10 par un retour chariot chr13 chr10
            Dim produit As String = ""
            Dim i As Short
            For i = 1 To Len(Value)
                'teste que ce soit un retour chariot
                If Mid(Value, i, 1) = Chr(13) Or Mid(Value, i, 1) = Chr(10) Then
                    ' A CR LF pair, a lone CR or a lone LF each become one line break.
                    If Mid(Value, i, 2) = Chr(13) & Chr(10) Then i = i + 1
                    produit = produit & (Chr(13) & Chr(10))
                Else
                    produit = produit & (Mid(Value, i, 1))
                End If
            Next
            Me.Text1.Text = produit
        End Set
    End Property

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        'fermeture de la fenêtre
        Close()
    End Sub

    Private Sub CCAMdetailChamp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class

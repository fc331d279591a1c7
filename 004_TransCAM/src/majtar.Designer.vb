Partial Class majtar
    Inherits System.Windows.Forms.Form

    Public WithEvents Label11 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents tarifdep As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
End Class

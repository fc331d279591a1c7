Partial Class frmdetailCCAM
    Inherits System.Windows.Forms.Form

    Public WithEvents RE As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents SC As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents act As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents baseremb As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents brccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents caccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents ccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents coefficient As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents comp As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents crccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents datprest As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents denombrement As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents dentccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents ep As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents epccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents epdate As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents epdateccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents just As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents just1 As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents mod1 As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents mod2 As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents mod3 As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents mod4 As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents montant As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents mtccam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents nomenc As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
End Class

Partial Class SignFSE
    Inherits System.Windows.Forms.Form

    Public WithEvents bTLA2 As System.Windows.Forms.Button
    Public WithEvents bTLA4 As System.Windows.Forms.Button
    Public WithEvents bTLA5 As System.Windows.Forms.Button
    Public WithEvents bTLA8 As System.Windows.Forms.Button
    Public WithEvents bTLA1 As System.Windows.Forms.Button
    Public WithEvents bTLA3 As System.Windows.Forms.Button
    Public WithEvents bTLA6 As System.Windows.Forms.Button
    Public WithEvents bTrans As System.Windows.Forms.Button
    Public WithEvents btok As System.Windows.Forms.Button
    Public WithEvents bSigner As System.Windows.Forms.Button
    Public WithEvents bAuto As System.Windows.Forms.Button
    Public WithEvents bDelete As System.Windows.Forms.Button
    Public WithEvents bImpARL As System.Windows.Forms.Button
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents bEnvoi As System.Windows.Forms.Button
    Public WithEvents bRien As System.Windows.Forms.Button
    Public WithEvents bARL As System.Windows.Forms.Button
End Class

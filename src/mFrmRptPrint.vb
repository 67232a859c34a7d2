' SKELETON: to be replaced by the output work (issue 5)
Public Class mFrmRptPrint
    Inherits Form
End Class
Public Class FrmSK5999_設定
    Inherits Form
End Class

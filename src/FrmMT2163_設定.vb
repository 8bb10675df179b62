' SKELETON: declarations only, so that the build compiles. Behaviour: issue "report".
Public Class FrmMT2163_設定
    Inherits Form
End Class

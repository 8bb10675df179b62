' SKELETON: declarations only, so that the build compiles. Behaviour: issue "report".
Public Class mFrmRptPrint
    Inherits Form
End Class

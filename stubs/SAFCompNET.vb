' Stand-in for Mellaria.SAF.SAFCompNET, the SAF user-interface components: here a plain form and a
' plain button.
Namespace Global.Mellaria.SAF.SAFCompNET

    Public Class SAFIForm
        Inherits System.Windows.Forms.Form
    End Class

    Public Class SAFIButton
        Inherits System.Windows.Forms.Button
    End Class

End Namespace

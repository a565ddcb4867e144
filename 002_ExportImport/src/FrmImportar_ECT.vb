''' <summary>
''' The screen exp_Imp.vb opens for the argument ECT. Nothing else in the code names it or says how
''' it differs, so it is the import screen as it stands.
''' </summary>
Public Class FrmImportar_ECT
    Inherits FrmImportar

End Class

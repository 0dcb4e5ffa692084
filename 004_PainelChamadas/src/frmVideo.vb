''' <summary>
''' Video window opened from the debug panel (frmTesteLixo).
''' </summary>
Public Class frmVideo
    Inherits System.Windows.Forms.Form

End Class

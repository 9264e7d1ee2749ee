Namespace UpdateMSExcel
Partial Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents GuageLbl As System.Windows.Forms.Label
    Friend WithEvents Guage As System.Windows.Forms.ProgressBar

End Class
End Namespace

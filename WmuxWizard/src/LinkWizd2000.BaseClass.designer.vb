Imports WmuxWizard
Namespace Global.WmuxWizard
Partial Class LinkWizd2000
    Inherits System.Windows.Forms.Form

End Class
End Namespace

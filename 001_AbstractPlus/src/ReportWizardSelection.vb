Public Class ReportWizardSelection
    Inherits Form

End Class

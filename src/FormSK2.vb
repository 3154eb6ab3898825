''' <summary>
''' The number pad for a framed reducible number of an earlier row: it writes to FormStage.TargetLabel.
''' </summary>
Public Class FormSK2
    Inherits FormSoftwareKey

    Protected Overrides Function Target() As Label
        Return FormStage.TargetLabel
    End Function
End Class

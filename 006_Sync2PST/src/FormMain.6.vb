Partial Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Private and parameterless, so only FormMain code can create or invoke it.
    ''' </summary>
    Private Delegate Sub TrialEndDelegate()
End Class

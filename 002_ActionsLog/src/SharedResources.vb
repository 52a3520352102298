''' <summary>
''' The two shared icons FrmAddBase puts on its (off-screen) save and exit buttons. ActionsLog
''' can't take them from MC_Shared (which builds on ActionsLog), and their art is missing, so they
''' are ActionsLog's own blank placeholders.
''' </summary>
Friend Class SharedResources

    Friend Shared ReadOnly Property ICNDelete() As System.Drawing.Image
        Get
            Return My.Resources.Placeholder(32, 32)
        End Get
    End Property

    Friend Shared ReadOnly Property ICNright() As System.Drawing.Image
        Get
            Return My.Resources.Placeholder(32, 32)
        End Get
    End Property

End Class

' Stand-in for ClickOnce's System.Deployment, whose assembly has no types under Mono. It holds
' only what BraneRa calls. A program started here was never installed through ClickOnce, so it is
' never network deployed and CurrentDeployment throws, as the real one does in that case.
Namespace System.Deployment.Application

    Public Class ApplicationDeployment

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property IsNetworkDeployed As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw New InvalidOperationException("Application identity is not set: the application was not installed through ClickOnce.")
            End Get
        End Property

        Public ReadOnly Property CurrentVersion As Version
            Get
                Return Reflection.Assembly.GetEntryAssembly().GetName().Version
            End Get
        End Property
    End Class
End Namespace

Namespace WhitelistCloudService
''' <summary>
''' The agent's firewall setting: which way Firewall blocks a program. The codes are FirewallRules' directions.
''' </summary>
Public Class AgentSettings
    Public Const FirewallModeInbound As Integer = 1
    Public Const FirewallModeOutbound As Integer = 2
    Public Const FirewallModeBoth As Integer = 3

    Public Shared Property FirewallMode As Integer = FirewallModeOutbound
End Class
End Namespace

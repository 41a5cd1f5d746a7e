' Maintains Windows Firewall block rules that are keyed to executable paths, using the HNetCfg COM
' policy and rule objects. Each method builds its own policy object and walks the live rule
' collection. It matches only rules that cover all profiles with protocol value 256, which is the
' kind of rule this class creates. Rules are named with a fixed prefix plus the full path. The add
' and remove paths rebuild that name from a path, and the cleanup paths recover the path from the
' name by stripping the prefix. Errors are written to DeveloperLog, and a False result means an
' error escaped the rule loop.
Namespace WhitelistCloudService

Public Class Firewall

    ''' <summary>
    ''' Tcp and Udp carry their IP protocol numbers, and 256 is the firewall API's value for any
    ''' protocol; the members are cast with CInt when rules are compared or written.
    ''' </summary>
    Public Enum ProtocolType
        Tcp = 6
        Udp = 17
        Any = 256
    End Enum

    ''' <summary>
    ''' Returns True when a matching rule already exists, when rules were added, or when the path
    ''' has no backslash. It returns False only when an exception escapes the outer Try.
    ''' </summary>
    Public Shared Function CheckAddFirewallRule(ByVal processPath As String) As Boolean

        Try
            ' A bare name such as "app.exe" is not treated as a full path, so nothing is added and
            ' the call still reports success.
            If Not processPath.Contains("\") Then
                Return True
            End If

            Dim netFwPolicy2 As NetFwTypeLib.INetFwPolicy2 = CType(CreateObject("HNetCfg.FwPolicy2"), NetFwTypeLib.INetFwPolicy2)

            Dim firewallRuleName As String = "Whitelist agent - " & processPath

            Dim profileTypes As NetFwTypeLib.NET_FW_PROFILE_TYPE2_ = NetFwTypeLib.NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_ALL
            Dim protocolType As ProtocolType = ProtocolType.Any

            ' Any rule of either direction or action with the same path (compared
            ' case-insensitively), all profiles and protocol Any counts as already present and
            ' ends the method.
            For Each fwRule As NetFwTypeLib.INetFwRule In netFwPolicy2.Rules
                Try
                    If Not String.IsNullOrEmpty(fwRule.ApplicationName) AndAlso String.Compare(processPath, fwRule.ApplicationName, StringComparison.InvariantCultureIgnoreCase) = 0 _
                        AndAlso fwRule.Profiles = CInt(profileTypes) _
                        AndAlso fwRule.Protocol = CInt(protocolType) Then
                        Return True
                    End If
                Catch ex As Exception
                    ' An error reading one rule is logged and the scan moves on to the next rule.
                    DeveloperLog.LogError("Error in Select fwRule: " & ex.Message & " StackTrace: " & ex.StackTrace)
                End Try
            Next

            ' The inbound rule is created only for the Inbound or Both modes; other mode values
            ' add nothing but still return True.
            If (AgentSettings.FirewallMode = AgentSettings.FirewallModeInbound Or AgentSettings.FirewallMode = AgentSettings.FirewallModeBoth) Then
                Dim netFwRuleIn As NetFwTypeLib.INetFwRule = CType(CreateObject("HNetCfg.FWRule"), NetFwTypeLib.INetFwRule)
                netFwRuleIn.Direction = NetFwTypeLib.NET_FW_RULE_DIRECTION_.NET_FW_RULE_DIR_IN
                netFwRuleIn.Action = NetFwTypeLib.NET_FW_ACTION_.NET_FW_ACTION_BLOCK
                netFwRuleIn.Name = firewallRuleName
                netFwRuleIn.ApplicationName = processPath
                netFwRuleIn.Profiles = CInt(profileTypes)
                netFwRuleIn.Protocol = CInt(protocolType)
                netFwRuleIn.Enabled = True
                netFwRuleIn.InterfaceTypes = "All"

                netFwPolicy2.Rules.Add(netFwRuleIn)
            End If


            ' In Both mode this adds a second rule with the same name as the inbound rule,
            ' differing only in direction.
            If (AgentSettings.FirewallMode = AgentSettings.FirewallModeBoth Or AgentSettings.FirewallMode = AgentSettings.FirewallModeOutbound) Then
                Dim netFwRuleOut As NetFwTypeLib.INetFwRule = CType(CreateObject("HNetCfg.FWRule"), NetFwTypeLib.INetFwRule)
                netFwRuleOut.Direction = NetFwTypeLib.NET_FW_RULE_DIRECTION_.NET_FW_RULE_DIR_OUT
                netFwRuleOut.Action = NetFwTypeLib.NET_FW_ACTION_.NET_FW_ACTION_BLOCK
                netFwRuleOut.Name = firewallRuleName
                netFwRuleOut.ApplicationName = processPath
                netFwRuleOut.Profiles = CInt(profileTypes)
                netFwRuleOut.Protocol = CInt(protocolType)
                netFwRuleOut.Enabled = True
                netFwRuleOut.InterfaceTypes = "All"

                netFwPolicy2.Rules.Add(netFwRuleOut)
            End If

            Return True
        Catch ex As Exception
            DeveloperLog.LogError("Exception in CheckAddFirewallRule: " & ex.Message & " StackTrace:" & ex.StackTrace)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Returns True unless an exception escapes the outer Try, whether or not any rule was removed.
    ''' </summary>
    Public Shared Function CheckRemoveFirewallRule(ByVal processPath As String) As Boolean
        Try
            Dim netFwPolicy2 As NetFwTypeLib.INetFwPolicy2 = CType(CreateObject("HNetCfg.FwPolicy2"), NetFwTypeLib.INetFwPolicy2)

            Dim firewallRuleName As String = "Whitelist agent - " & processPath

            Dim profileTypes As NetFwTypeLib.NET_FW_PROFILE_TYPE2_ = NetFwTypeLib.NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_ALL
            Dim protocolType As ProtocolType = ProtocolType.Any

            For Each fwRule As NetFwTypeLib.INetFwRule In netFwPolicy2.Rules

                Try
                    If Not String.IsNullOrEmpty(fwRule.ApplicationName) AndAlso String.Compare(processPath, fwRule.ApplicationName, StringComparison.InvariantCultureIgnoreCase) = 0 _
                    AndAlso fwRule.Profiles = CInt(profileTypes) _
                    AndAlso fwRule.Protocol = CInt(protocolType) Then
                        ' Removal goes by the rebuilt name, not by the matched rule object, so it
                        ' targets whichever rule the policy finds under "Whitelist agent - " plus
                        ' the path.
                        netFwPolicy2.Rules.Remove(firewallRuleName)
                    End If

                Catch ex As Exception
                    DeveloperLog.LogError("Error in Select fwRule: " & ex.Message & " StackTrace: " & ex.StackTrace)
                End Try
            Next

            Return True
        Catch ex As Exception
            DeveloperLog.LogError("Exception in CheckRemoveFirewallRule: " & ex.Message & " StackTrace:" & ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Removes this class's prefixed rules whose recovered path no longer exists on disk.
    ''' </summary>
    Public Shared Function CleanupFirewallRules() As Boolean
        Try
            Dim netFwPolicy2 As NetFwTypeLib.INetFwPolicy2 = CType(CreateObject("HNetCfg.FwPolicy2"), NetFwTypeLib.INetFwPolicy2)

            Dim firewallRuleName As String = "Whitelist agent - "

            Dim profileTypes As NetFwTypeLib.NET_FW_PROFILE_TYPE2_ = NetFwTypeLib.NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_ALL
            Dim protocolType As ProtocolType = ProtocolType.Any

            For Each fwRule As NetFwTypeLib.INetFwRule In netFwPolicy2.Rules

                Try
                    ' The prefix test ignores case but Replace is case-sensitive. For example,
                    ' "Whitelist agent - C:\Tools\a.exe" becomes "C:\Tools\a.exe" for File.Exists,
                    ' while a differently cased prefix would be left in the path.
                    If fwRule.Name.ToLower.StartsWith(firewallRuleName.ToLower) _
                    AndAlso fwRule.Profiles = CInt(profileTypes) _
                    AndAlso fwRule.Protocol = CInt(protocolType) AndAlso Not IO.File.Exists(fwRule.Name.Replace(firewallRuleName, Nothing)) Then
                        ' Per-rule errors, including a null Name, are swallowed without logging,
                        ' and the loop continues.
                        netFwPolicy2.Rules.Remove(fwRule.Name)
                    End If
                Catch ex As Exception

                End Try
            Next

            Return True
        Catch ex As Exception
            DeveloperLog.LogError("Exception in CleanupFirewallRules: " & ex.Message & " StackTrace:" & ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Uses the shorter prefix "Whitelist", so it removes every all-profile, any-protocol rule
    ''' whose name starts with that word, whether or not the path still exists.
    ''' </summary>
    Public Shared Function ClearRules() As Boolean
        Try
            Dim netFwPolicy2 As NetFwTypeLib.INetFwPolicy2 = CType(CreateObject("HNetCfg.FwPolicy2"), NetFwTypeLib.INetFwPolicy2)

            Dim firewallRuleName As String = "Whitelist"

            Dim profileTypes As NetFwTypeLib.NET_FW_PROFILE_TYPE2_ = NetFwTypeLib.NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_ALL
            Dim protocolType As ProtocolType = ProtocolType.Any

            For Each fwRule As NetFwTypeLib.INetFwRule In netFwPolicy2.Rules

                Try
                    If fwRule.Name.ToLower.StartsWith(firewallRuleName.ToLower) _
                    AndAlso fwRule.Profiles = CInt(profileTypes) _
                    AndAlso fwRule.Protocol = CInt(protocolType) Then
                        ' As in the cleanup loop, a failure on one rule is ignored silently, and
                        ' the method still returns True.
                        netFwPolicy2.Rules.Remove(fwRule.Name)
                    End If
                Catch ex As Exception

                End Try
            Next

            Return True
        Catch ex As Exception
            DeveloperLog.LogError("Exception in ClearRules: " & ex.Message & " StackTrace:" & ex.StackTrace)
        End Try
        Return False
    End Function

End Class

End Namespace
